/*
 * Appends one formatted line of text to a file each time the first field of its comma-separated
 * bound value changes, and shows either the last written line or an error message inside its
 * rectangle. updateParameter stores the format string, the file name and the text anchor.
 * updateDynamic writes to the file and sets the text that drawDynamic paints.
 */
using System;
using System.IO;
using System.Drawing;
using System.Windows.Forms;
using GUIBase;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace GuiBlocks
{
	public class exportGui : gui
	{
		private string varlist;
		private string s;
		private string fstr;
		private string fname;
		int[] t = new int[21];
		
		private int tx, ty;

		private int old;
		public exportGui() : base()
		{
			sprites.init(2);
			setpoints = new float[3];
			
			values["varlist"] = 0;
			this.name = "save";
			s = "";
			old = int.MinValue;
		}


		public override moveres onMove(Point p)
		{
			return base.onMove(p);
		}


		public override void OnClick(Point p)
		{

		}

		public override void updateParameter(string item, object value)
		{
			switch (item)
			{
				case "setpoints":
				case "size":
				case "position":
					base.updateParameter(item, value);
					// Text anchor as fractions of the rectangle: X 10, Width 200 and setpoints[0]
					// 0.25 give tx = 60.
					tx = (int)Math.Round(rect.X + rect.Width * setpoints[0]);
					ty = (int)Math.Round(rect.Y + rect.Height * setpoints[1]);
					break;
				case "varlist":
					varlist = Conversions.ToString(value);
					base.updateParameter(item, value);
					break;
				case "format":
					fstr = Conversions.ToString(value);
					base.updateParameter(item, value);
					break;
				case "file":
					fname = Conversions.ToString(value);
					base.updateParameter(item, value);
					break;
				default:
					base.updateParameter(item, value);
					break;
			}
		}
		public override bool updateDynamic()
		{
			try {
				string[] line = Strings.Split(Conversions.ToString(values["varlist"]), ",");
				// The first field acts as a row key: if it matches the last written value, nothing
				// is appended.
				if (Conversions.ToDouble(line[0]) == old) return false;
				old = Conversions.ToInteger(line[0]);
				// Each field becomes one format argument, so format "{0};{2}" with varlist
				// "3,1.5,2" writes "3;2".
				s = string.Format(fstr, line);
				var sw = new StreamWriter(fname,true);
				sw.WriteLine(s);
				sw.Close();
                } catch (Exception ex) {
				s = "Problem with format";
				}
				// Also reached after an error, so the message is still reported as a change.
				return true;
		}


		public override bool drawDynamic(Graphics g)
		{
			sprites.fillRectangle(g, 0, rect);
			g.DrawString(s, myFont, new SolidBrush(sprites.colorS[1]), tx, ty);
			return false;
		}
	}
}
