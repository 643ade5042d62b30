// Example host for the GuiBlocks widgets. It stands in for the block editor the widgets were made for
// (not in the repository) and does only its part: it places each block, hands it its parameters,
// draws it on a panel, passes the mouse to it and writes what it reports back into its values.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using GUIBase;
using GuiBlocks;
using Microsoft.VisualBasic;

namespace GuiBlocksExample
{
    static class Program
    {
        [STAThread]
        static void Main(string[] args)
        {
            Application.EnableVisualStyles();
            Application.Run(new HostForm(args.Length > 0 ? args[0] : "export.txt"));
        }
    }

    class Sheet : Panel
    {
        public Sheet() { DoubleBuffered = true; }
    }

    public class HostForm : Form
    {
        // the host's variables and, for each block, which variable each of its values is linked to
        readonly Dictionary<string, object> vars = new Dictionary<string, object> { { "level", 40 }, { "sw", 0 }, { "x", 0 }, { "y", 0 } };
        readonly Dictionary<Widget, Dictionary<string, string>> links = new Dictionary<Widget, Dictionary<string, string>>();
        readonly List<gui> blocks = new List<gui>();
        readonly Sheet sheet = new Sheet { Dock = DockStyle.Fill, BackColor = Color.White };
        readonly Timer timer = new Timer { Interval = 50 };
        Bitmap staticLayer;
        gui active;
        Point down;

        public HostForm(string exportFile)
        {
            Text = "GuiBlocks example";
            ClientSize = new Size(560, 300);
            Controls.Add(sheet);
            add(new meterGUI(), "10,10", "60,220", "0.2,0.05,0.6,0.9", "DimGray,Lime,Black", new[] { "min", "0", "max", "100" }, "var", "level");
            add(new switchGUI(), "90,10", "80,80", null, "DimGray,Red,Lime", new string[0], "var", "sw");
            add(new joystickGUI(), "190,10", "150,150", "0.1,0.1,0.8,0.8,0.15,0.15", "LightGray,Blue", new[] { "min", "-100", "max", "100" }, "varx", "x", "vary", "y");
            add(new textboxGui(), "360,10", "120,40", ".1,.3,0", "LightYellow,Black", new string[0], "var", "level");
            add(new exportGui(), "90,240", "460,40", ".02,.3,0", "LightBlue,Black",
                new[] { "format", "level={0} switch={1} x={2} y={3}", "file", exportFile, "varlist", "level,sw,x,y" }, "varlist", "level,sw,x,y");
            sheet.Paint += paint;
            sheet.Resize += (s, e) => staticLayer = null;
            sheet.MouseMove += mouseMove;
            sheet.MouseDown += (s, e) => down = e.Location;
            sheet.MouseClick += (s, e) => { if (active != null) active.OnClick(e.Location); };
            timer.Tick += (s, e) => tick();
            timer.Start();
        }

        void add(gui w, string position, string size, string setpoints, string look, string[] more, params string[] link)
        {
            w.mySheet = sheet;
            w.updateParameter("position", position);
            w.updateParameter("size", size);
            if (setpoints != null) w.updateParameter("setpoints", setpoints);
            w.updateParameter("look", look);
            for (int i = 0; i < more.Length; i += 2) w.updateParameter(more[i], more[i + 1]);
            var l = new Dictionary<string, string>();
            for (int i = 0; i < link.Length; i += 2) l[link[i]] = link[i + 1];
            links[w] = l;
            w.setVarE += (var, value) => vars[l[var]] = value;
            w.enterTextE += (px, py, pm) => enterText(w, px, py);
            w.setParamE += (name, value) => { w.updateParameter(name, value); staticLayer = null; };
            blocks.Add(w);
        }

        // shows a text box where the block asks for text; Enter writes the number into the block's linked variable
        void enterText(gui w, int px, int py)
        {
            var tb = new TextBox { Left = px, Top = py, Width = Math.Max(w.rect.Right - px, 40), Text = Convert.ToString(vars[links[w]["var"]]) };
            sheet.Controls.Add(tb);
            tb.Focus();
            tb.KeyDown += (s, e) =>
            {
                if (e.KeyCode != Keys.Enter) return;
                vars[links[w]["var"]] = ((int)Conversion.Val(tb.Text)).ToString();
                sheet.Controls.Remove(tb);
            };
        }

        // copies the variables into the blocks' values and redraws what changed
        void tick()
        {
            bool changed = false;
            foreach (var w in blocks)
            {
                foreach (var l in links[w])
                    w.values[l.Key] = string.Join(",", l.Value.Split(',').Select(n => Convert.ToString(vars[n])));
                changed |= w.updateDynamic();
            }
            if (changed || staticLayer == null) sheet.Invalidate();
        }

        void paint(object sender, PaintEventArgs e)
        {
            if (staticLayer == null)
            {
                staticLayer = new Bitmap(Math.Max(sheet.Width, 1), Math.Max(sheet.Height, 1));
                using (var g = Graphics.FromImage(staticLayer))
                {
                    g.Clear(sheet.BackColor);
                    foreach (var w in blocks) w.drawStatic(g);
                }
            }
            e.Graphics.DrawImage(staticLayer, 0, 0);
            foreach (var w in blocks) w.drawDynamic(e.Graphics);
        }

        void mouseMove(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Left && active != null)
            {
                sheet.Cursor = active.onDrag(down, e.Location);
                return;
            }
            active = blocks.LastOrDefault(w => Rectangle.Inflate(w.rect, 10, 10).Contains(e.Location));
            if (active == null) { sheet.Cursor = Cursors.Default; return; }
            moveres r = active.onMove(e.Location);
            active.mode = r.mode;
            sheet.Cursor = r.curs;
        }
    }
}
