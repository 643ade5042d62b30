/*
 * Vertical bar meter: the bound var, clamped to the min..max range, sets how much of the meter
 * rectangle is filled from the bottom up. updateParameter stores the range and the meter rectangle
 * in pixels. drawDynamic paints the filled part with sprite 1 and the rest with sprite 2.
 */
using System;
using System.Drawing;
using GUIBase;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace GuiBlocks
{
	public class meterGUI : gui
	{
		private string var;
		private int mn, mx;

		private int meterx, meterw, metery, meterh;

		private int v;

		public meterGUI() : base()
		{
			values["var"] = 0;
			sprites.init(3);
			setpoints = new float[4];
			this.name = "meter";
		}

		public override void updateParameter(string item, object value)
		{
			switch (item)
			{
				case "min":
					// Val reads the leading number of the text and gives 0 when there is none.
					mn = (int)Math.Round(Conversion.Val(Conversions.ToString(value)));
					break;
				case "max":
					mx = (int)Math.Round(Conversion.Val(Conversions.ToString(value)));
					break;
				case "setpoints":
				case "size":
				case "position":
					base.updateParameter(item, value);
					meterx = (int)Math.Round(rect.X + rect.Width * setpoints[0]);
					metery = (int)Math.Round(rect.Y + rect.Height * setpoints[1]);
					meterw = (int)Math.Round(rect.Width * setpoints[2]);
					meterh = (int)Math.Round(rect.Height * setpoints[3]);
					break;
				default:
					base.updateParameter(item, value);
					break;
			}
		}

		public override bool updateDynamic()
		{
			if (Operators.ConditionalCompareObjectNotEqual(values["var"], v, false))
			{
				v = Conversions.ToInteger(values["var"]);
				return true;
			}

			return false;
		}
		public override void drawStatic(Graphics g)
		{
			sprites.fillRectangle(g, 0, rect);
			base.drawStatic(g);
		}

		public override bool drawDynamic(Graphics g)
		{
			// Filled height: min 0, max 200, v 50 and height 120 give 30, so the bar starts 90
			// pixels down.
			int vy = mx == mn ? 0 : (int)Math.Round((Math.Min(Math.Max(v, mn), mx) - mn) / (double)(mx - mn) * meterh);
			sprites.fillRectangle(g, 1, new Rectangle(meterx, metery + meterh - vy, meterw, vy));
			sprites.fillRectangle(g, 2, new Rectangle(meterx, metery, meterw, meterh - vy));
			return false;
		}

	}
}
