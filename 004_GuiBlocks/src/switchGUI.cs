/*
 * On/off toggle: clicking the inner hit area flips var between "0" and "1". drawDynamic shows one
 * of two images, or a filled sprite plus the value text when no image is loaded.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using GUIBase;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;


namespace GuiBlocks
{
	public class switchGUI : gui
	{
		private Rectangle Switch;
		private string var;

		private int v;

		public switchGUI() : base()
		{
			Switch = new Rectangle();
			values["var"] = 0;
			this.name = "switch";
			sprites.init(3);
		}

		public override moveres onMove(Point p)
		{
			// The hit area is set only in drawDynamic, so it stays empty until the first draw.
			if (Switch.Contains(p)) return new moveres(Cursors.Arrow, 1);
			return base.onMove(p);
		}
		public override void OnClick(Point p)
		{
			if (mode == 1) setVar("var", Operators.ConditionalCompareObjectNotEqual(values["var"], 0, false) ? "0" : "1");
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

		public override bool drawDynamic(Graphics g)
		{
			if (sprites.imgS[0] != null)
			{
				g.DrawImage(sprites.imgS[v == 0 ? 0 : 1], rect);
				// With images the hit area is inset 5 pixels; the sprite look uses a 15-pixel
				// inset.
				Switch.X = rect.X + 5;
				Switch.Y = rect.Y + 5;
				Switch.Width = rect.Width - 10;
				Switch.Height = rect.Height - 10;
			}
			else {
				sprites.fillRectangle(g, 0, rect);
				Switch.X = rect.X + 15;
				Switch.Y = rect.Y + 15;
				Switch.Width = rect.Width - 30;
				Switch.Height = rect.Height - 30;
				g.DrawString(values["var"].ToString(), myFont, Brushes.White, rect.X + 10, rect.Y);
				sprites.fillRectangle(g, (v == 0 ? 1 : 2), Switch);
			}

			return false;
		}
	}
}
