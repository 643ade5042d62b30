using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using GUIBase;
using GuiBlocks;
using Xunit;

namespace GuiBlocks.Tests
{
    public class BlockTests
    {
        static T place<T>(T w, string position, string size, string setpoints, string look) where T : Widget
        {
            w.updateParameter("position", position);
            w.updateParameter("size", size);
            if (setpoints != null) w.updateParameter("setpoints", setpoints);
            w.updateParameter("look", look);
            return w;
        }

        static Bitmap draw(Widget w)
        {
            var b = new Bitmap(120, 120);
            using (var g = Graphics.FromImage(b)) w.drawStatic(g);
            return b;
        }

        static void moveTo(Widget w, Point p) { w.mode = w.onMove(p).mode; }

        [Fact]
        public void MeterShowsLevelOfVarClampedToMinMax()
        {
            var m = place(new meterGUI(), "0,0", "10,100", "0,0,1,1", "Black,Lime,Red");
            m.updateParameter("min", "0");
            m.updateParameter("max", "100");
            m.values["var"] = 25;
            Assert.True(m.updateDynamic());
            var b = draw(m);
            Assert.Equal(Color.Lime.ToArgb(), b.GetPixel(5, 90).ToArgb());
            Assert.Equal(Color.Red.ToArgb(), b.GetPixel(5, 60).ToArgb());
            Assert.False(m.updateDynamic());
            m.values["var"] = 150;
            m.updateDynamic();
            Assert.Equal(Color.Lime.ToArgb(), draw(m).GetPixel(5, 2).ToArgb());
            m.values["var"] = -5;
            m.updateDynamic();
            Assert.Equal(Color.Red.ToArgb(), draw(m).GetPixel(5, 98).ToArgb());
            var unset = place(new meterGUI(), "0,0", "10,100", "0,0,1,1", "Black,Lime,Red");    // min = max = 0
            Assert.Equal(Color.Red.ToArgb(), draw(unset).GetPixel(5, 50).ToArgb());
        }

        [Fact]
        public void SwitchTogglesVarOnClickInItsArea()
        {
            var s = place(new switchGUI(), "0,0", "80,80", null, "Gray,Red,Lime");
            var set = new List<object>();
            s.setVarE += (var, value) => { Assert.Equal("var", var); set.Add(value); s.values[var] = value; };
            draw(s);
            moveTo(s, new Point(40, 40));
            s.OnClick(new Point(40, 40));
            s.OnClick(new Point(40, 40));
            moveTo(s, new Point(5, 5));
            s.OnClick(new Point(5, 5));
            Assert.Equal(new object[] { "1", "0" }, set);
        }

        [Fact]
        public void JoystickDragSetsVarxVaryClampedToMinMax()
        {
            var j = place(new joystickGUI(), "0,0", "100,100", "0,0,1,1,.1,.1", "Gray,Blue");
            j.updateParameter("min", "-10");
            j.updateParameter("max", "10");
            var set = new Dictionary<string, object>();
            j.setVarE += (var, value) => set[var] = value;
            moveTo(j, new Point(50, 50));
            Assert.Equal(900, j.mode);
            j.onDrag(new Point(50, 50), new Point(75, 50));
            Assert.Equal(5, set["varx"]);
            Assert.Equal(0, set["vary"]);
            j.onDrag(new Point(50, 50), new Point(300, -40));
            Assert.Equal(10, set["varx"]);
            Assert.Equal(-10, set["vary"]);
            var unset = place(new joystickGUI(), "0,0", "100,100", "0,0,1,1,.1,.1", "Gray,Blue");    // min = max = 0
            var b = draw(unset);      // the stick centred on the area's corner
            Assert.Equal(Color.Blue.ToArgb(), b.GetPixel(2, 2).ToArgb());
            Assert.Equal(Color.Gray.ToArgb(), b.GetPixel(7, 7).ToArgb());
        }

        [Fact]
        public void TextboxClickAsksForText()
        {
            var t = place(new textboxGui(), "0,0", "100,40", ".1,.3,0", "White,Black");
            string asked = null;
            t.enterTextE += (px, py, pm) => asked = px + "," + py + "," + pm;
            moveTo(t, new Point(12, 14));
            t.OnClick(new Point(12, 14));
            Assert.Equal("10,12,value", asked);
        }

        [Fact]
        public void ExportAppendsFormattedLineOncePerNewFirstValue()
        {
            string file = Path.GetTempFileName();
            var x = place(new exportGui(), "0,0", "100,40", ".1,.3,0", "White,Black");
            x.updateParameter("format", "{0};{1}");
            x.updateParameter("file", file);
            x.updateParameter("varlist", "a,b");
            foreach (var v in new[] { "1,2", "1,3", "2,3" })
            {
                x.values["varlist"] = v;
                x.updateDynamic();
            }
            Assert.Equal(new[] { "1;2", "2;3" }, File.ReadAllLines(file));
            x.updateParameter("format", "{0};{5}");
            x.values["varlist"] = "3,4";
            x.updateDynamic();
            Assert.Equal("Problem with format", typeof(exportGui).GetField("s", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(x));
            Assert.Equal(2, File.ReadAllLines(file).Length);
            File.Delete(file);
        }

        [Fact]
        public void UpdateParameterSetsSizePositionAndSetpoints()
        {
            var t = place(new textboxGui(), "3,4", "50,60", ".5,2", "White,Black");
            Assert.Equal(new Rectangle(3, 4, 50, 60), t.rect);
            Assert.Equal(0.5f, t.setpoints[0]);
            Assert.Equal(2f, t.setpoints[1]);
        }

        [Fact]
        public void LookTakesColourNameHexColourImageFileAndFallsBackToBlack()
        {
            string file = Path.GetTempFileName();
            using (var img = new Bitmap(4, 4)) img.Save(file, System.Drawing.Imaging.ImageFormat.Png);
            var s = new spriteC();
            s.init(4);
            s.update("", new Rectangle(0, 0, 20, 10), "Red,FF00FF00," + file + ",nonsense");
            Assert.Equal(Color.Red, s.colorS[0]);
            Assert.Equal(Color.Lime.ToArgb(), s.colorS[1].ToArgb());
            Assert.Equal(new Size(20, 10), s.imgS[2].Size);
            Assert.Null(s.imgS[0]);
            Assert.Equal(Color.Black, s.colorS[3]);
        }

        [Fact]
        public void WizardParameterClickOpensTextBoxAndEndsInSetparam()
        {
            var w = new wizardgui { mySheet = new Panel(), rect = new Rectangle(0, 0, 100, 50) };
            w.updateParameter("font", SystemFonts.DefaultFont);
            string got = null;
            w.setParamE += (name, value) => got = name + "=" + value;
            draw(w);
            moveTo(w, new Point(5, 5));
            w.OnClick(new Point(5, 5));
            var tb = Assert.IsType<TextBox>(Assert.Single(w.mySheet.Controls.Cast<Control>()));
            tb.Text = "Hello";
            w.textdone(tb, EventArgs.Empty);
            Assert.Equal("title=Hello", got);
            Assert.Empty(w.mySheet.Controls);
        }
    }
}
