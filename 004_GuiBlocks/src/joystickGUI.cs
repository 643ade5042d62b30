/*
 * Two-axis stick control: dragging inside the stick area scales the pointer position into the
 * min..max range and writes it to the varx and vary variables. The stick sprite is drawn at the
 * point those values map back to. updateParameter turns the setpoint fractions into pixel
 * rectangles, updateDynamic caches the variables, and drawDynamic draws from the cached copies.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using GUIBase;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace GuiBlocks
{
	public class joystickGUI : gui
	{
		private string varX, varY;
		private int mn;
		private int mx;
		private bool updt;
		private Rectangle stick, stickarea;
		private int vx, vy;

		public joystickGUI() : base()
		{
			values["varx"] = 0;
			values["vary"] = 0;
			sprites.init(2);
			// Entries 0 to 3 place the stick area as fractions of the control; entries 4 and 5
			// size the stick.
			setpoints = new float[6];
			this.name = "joystick";
		}

		public override void updateParameter(string item, object value)
		{
			switch (item)
			{
				case "min":
					mn = str2int(value, 0);
					break;
				case "max":
					mx = str2int(value, 0);
					break;
				case "setpoints":
				case "size":
				case "position":
					base.updateParameter(item, value);
					if (item == "setpoints")
					{
						sprites.ratioS[1].Width = setpoints[4];
						sprites.ratioS[1].Height = setpoints[5];
						sprites.update(rect);
					}
					stick.Width = (int)Math.Round(setpoints[4] * rect.Width);
					stick.Height = (int)Math.Round(setpoints[5] * rect.Height);
					stickarea.X = (int)Math.Round(rect.X + rect.Width * setpoints[0]);
					stickarea.Y = (int)Math.Round(rect.Y + rect.Height * setpoints[1]);
					stickarea.Width = (int)Math.Round(rect.Width * setpoints[2]);
					stickarea.Height = (int)Math.Round(rect.Height * setpoints[3]);
					break;
				default:
					base.updateParameter(item, value);
					break;
			}
		}

		public override bool updateDynamic()
		{
			if (Operators.ConditionalCompareObjectNotEqual(values["varx"], vx, false) || Operators.ConditionalCompareObjectNotEqual(values["vary"], vy, false))
			{
				vx = Conversions.ToInteger(values["varx"]);
				vy = Conversions.ToInteger(values["vary"]);
				return true;
			}

			return false;

		}
		public override bool drawDynamic(Graphics g)
		{

			// Clamps the value to the range, maps it into the area and centres the stick on that
			// point: min 0, max 100, vx 50, area X 20, area width 80 and stick width 10 give 20 -
			// 5 + 40 = 55. Equal limits pin the stick to the area edge.
			stick.X = (int)Math.Round(stickarea.X - stick.Width / 2 + (mx == mn ? 0 : (double)(Math.Max(Math.Min(vx, mx), mn) - mn) / (mx - mn)) * stickarea.Width);
			stick.Y = (int)Math.Round(stickarea.Y - stick.Height / 2 + (mx == mn ? 0 : (double)(Math.Max(Math.Min(vy, mx), mn) - mn) / (mx - mn)) * stickarea.Height);
			sprites.fillRectangle(g, 0, rect);
			sprites.fillRectangle(g, 1, stick);
			return false;
		}
		public override moveres onMove(Point p)
		{
			// Mode 900 marks a drag that starts on the stick area.
			if (stickarea.Contains(p)) return new moveres(Cursors.Cross, 900); else return base.onMove(p);
		}

		public override Cursor onDrag(Point start, Point current)
		{
			if (mode == 900)
			{
				updt = true;
				// Both axes share one range. Screen Y grows downward, so the top edge gives min.
				setVar("varx", Math.Min(Math.Max((int)Math.Round((current.X - stickarea.X) / (double)stickarea.Width * (mx - mn) + mn), mn), mx));
				setVar("vary", Math.Min(Math.Max((int)Math.Round((current.Y - stickarea.Y) / (double)stickarea.Height * (mx - mn) + mn), mn), mx));
				return Cursors.Cross;
			}
			else
			{
				return base.onDrag(start, current);
			}
		}
	}
}
