/*
 * Shows the bound var as an integer at an anchor point inside its rectangle; clicking that point
 * starts text entry for the value.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using GUIBase;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace GuiBlocks
{
	public class textboxGui : gui
	{
		private string var;
		private int v;

		private int tx, ty;

		public textboxGui() : base()
		{
			sprites.init(2);
			setpoints = new float[3];

			values["var"] = 0;
			this.name = "textbox";
		}


		public override moveres onMove(Point p)
		{
			// The hit area is a square one font height wide at the text anchor, so it covers only
			// the start of the text.
			Rectangle r1 = new Rectangle(tx, ty, myFont.Height, myFont.Height);
			if (r1.Contains(p)) return new moveres(Cursors.IBeam, 1);
			return base.onMove(p);
		}


		public override void OnClick(Point p)
		{
			if (mode == 1) enterText(tx,ty, "value");
		}

		public override void updateParameter(string item, object value)
		{
			switch (item)
			{
				case "setpoints":
				case "size":
				case "position":
					base.updateParameter(item, value);
					// The anchor is a fraction of the rectangle and is recomputed on every move or
					// resize.
					tx = (int)Math.Round(rect.X + rect.Width * setpoints[0]);
					ty = (int)Math.Round(rect.Y + rect.Height * setpoints[1]);
					break;
				default:
					base.updateParameter(item, value);
					break;
			}
		}
		public override bool updateDynamic()
		{
			if (Operators.ConditionalCompareObjectNotEqual(values["var"], v, false)) {
				// Cached so that drawDynamic paints without reading values again.
				v = Conversions.ToInteger(values["var"]);
				return true;
					}
				return false;
		}


		public override bool drawDynamic(Graphics g)
		{
			sprites.fillRectangle(g, 0, rect);
			g.DrawString(v.ToString(), myFont, new SolidBrush(sprites.colorS[1]), tx, ty);
			return false;
		}
	}
}
