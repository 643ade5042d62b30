/*
 * Provides the base for blocks drawn on a sheet, their sprite storage and a framed block with
 * clickable text fields. Widget keeps a rectangle, values and setpoints, applies named parameters
 * in updateParameter, and reports changes outward through events raised by small protected
 * helpers. onMove turns a pointer position into a cursor plus a mode code, and onDrag and OnClick
 * act on the mode field. spriteC turns a comma-separated look string into per-slot colours or
 * images and rescales the images to the block rectangle. wizardgui lays out its fields from
 * setpoints while drawing, hit-tests them on move and edits them through a temporary TextBox added
 * to mySheet.
 */
using System.Collections.Generic;
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Xml;
using System.Windows.Forms;
using System.Drawing;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace GUIBase
{
        /// <summary>
        /// Pairs a cursor with a mode code: onMove gives -1 for the resize corner, 0 elsewhere, and
        /// wizardgui gives 1000 plus a field index.
        /// </summary>
        public class moveres
        {
        public Cursor curs;
        public int mode;
        public moveres(Cursor _cursor, int _mode) { curs=_cursor; mode=_mode; }

        }
    public class Widget
    {
        public Rectangle rect;
        public string name, basedir;
        public int mode;
        public Dictionary<string, object> values;
        /// <summary>
        /// Filled by the "setpoints" parameter, which only writes existing slots, so the array must
        /// be allocated first; wizardgui reads it in groups of four.
        /// </summary>
        public float[] setpoints;
        public delegate void enterTextEEventHandler(int px,int py,string pm);
        private enterTextEEventHandler enterTextEEvent;
        /// <summary>
        /// The explicit add and remove keep the delegate in a private field, so the protected raise
        /// helpers below can test it for null; with no subscriber, raising does nothing.
        /// </summary>
        public event enterTextEEventHandler enterTextE
        {
            add
            {
                enterTextEEvent = (enterTextEEventHandler)System.Delegate.Combine(enterTextEEvent, value);
            }
            remove
            {
                enterTextEEvent = (enterTextEEventHandler)System.Delegate.Remove(enterTextEEvent, value);
            }
        }
        public delegate void mouseevtEventHandler(object s, MouseEventArgs e);
        private mouseevtEventHandler mouseevtEvent;
        public event mouseevtEventHandler mouseevt
        {
            add
            {
                mouseevtEvent = (mouseevtEventHandler)System.Delegate.Combine(mouseevtEvent, value);
            }
            remove
            {
                mouseevtEvent = (mouseevtEventHandler)System.Delegate.Remove(mouseevtEvent, value);
            }
        }
        public delegate void setVarEEventHandler(string var, object value);
        private setVarEEventHandler setVarEEvent;
        public event setVarEEventHandler setVarE
        {
            add
            {
                setVarEEvent = (setVarEEventHandler)System.Delegate.Combine(setVarEEvent, value);
            }
            remove
            {
                setVarEEvent = (setVarEEventHandler)System.Delegate.Remove(setVarEEvent, value);
            }
        }
        public delegate void setParamEEventHandler(string var, string value);
        private setParamEEventHandler setParamEEvent;

        public event setParamEEventHandler setParamE
        {
            add
            {
                setParamEEvent = (setParamEEventHandler)System.Delegate.Combine(setParamEEvent, value);
            }
            remove
            {
                setParamEEvent = (setParamEEventHandler)System.Delegate.Remove(setParamEEvent, value);
            }
        }
        public delegate void needControlEEventHandler();
        private needControlEEventHandler needControlEEvent;
 
        public event needControlEEventHandler needControlE
        {
            add
            {
                needControlEEvent = (needControlEEventHandler)System.Delegate.Combine(needControlEEvent, value);
            }
            remove
            {
                needControlEEvent = (needControlEEventHandler)System.Delegate.Remove(needControlEEvent, value);
            }
        }

        public Control HostControl;
        public virtual void makeControl() { }
        public virtual void rmControl() { }
        public virtual XmlElement getCode() { return null; }
        public Font myFont;
        public spriteC sprites;
        public  object myblock;
        virtual   public void init() { }
        protected Brush myBrush;
        
        public Control mySheet;
        protected void setVar(string var, object value) { if (setVarEEvent != null) setVarEEvent(var, value); }
        virtual public void clear() { }
        protected void setMouseEvent(object sender, MouseEventArgs e) { if (mouseevtEvent != null) mouseevtEvent(sender, e); }
        public void setparam(string name, string value) { if (setParamEEvent != null) setParamEEvent(name, value); }
        public void needControl() {if (needControlEEvent != null) needControlEEvent(); }
        protected void enterText(int px,int py,string pm) { if (enterTextEEvent != null) enterTextEEvent(px,py,pm); }

        /// <summary>
        /// Applies one named parameter; unknown names are ignored. For "size" with "120,40", Width
        /// becomes 120 and Height 40, then the sprites are rescaled; "position" only moves rect and
        /// leaves the sprites as they are.
        /// </summary>
        virtual public void updateParameter(string name, object value)
        {
            switch (name)
            {
                case "font":
                    myFont = (Font)value;
                    break;
                case "brush":
                    myBrush = (Brush)value;
                    break;
                case "size":
                    rect.Width = str2int(value);
                    rect.Height = str2int(value, 1);
                    sprites.update(rect);
                    break;
                case "position":
                    rect.X = str2int(value);
                    rect.Y = str2int(value, 1);
                    break;
                case "setpoints":
                    {
                        // For "1,.5,3" with a two-slot array, the ".5" entry gets a leading zero,
                        // the slots become 1 and 0.5, and "3" is dropped; slots past the given
                        // count keep their old values.
                        string[] p = Conversions.ToString(value).Split(",".ToCharArray());
                        string sp;
                        for (int i = 0, loopTo = Math.Min(p.Length, setpoints.Length) - 1; i <= loopTo; i++)
                        {
                            sp = p[i];
                            if (sp.StartsWith("."))
                                sp = "0" + sp;
                            setpoints[i] = (float)Conversion.Val(sp);
                        }
                        break;
                    }

                case "look":
                    {
                        sprites.update(basedir, rect, Conversions.ToString(value));
                        break;
                    }
            }
        }
        virtual   public void LoadConfig() { }
        public virtual void setvisible(bool b) { }
        /// <summary>
        /// By default the static pass just runs the dynamic drawing and ignores its result.
        /// </summary>
        virtual public void drawStatic(System.Drawing.Graphics g)
        {
            drawDynamic(g);

        }
        virtual public bool drawDynamic(System.Drawing.Graphics g) { return false; }
        virtual public bool updateDynamic() { return false; }

        virtual public void changeState(string s) { Debug.Print(s); }
        virtual   public void OnClick(Point p) { }
        virtual   public void showContextMenu(Control c , ref ContextMenuStrip menu, ref Point p)
        {
            menu.Show(c, p);
        }


        /// <summary>
        /// In resize mode the new size is the pointer minus the rectangle origin, sent through
        /// setparam instead of written to rect. With rect at (10,20) and the pointer at (110,70),
        /// "100,50" is raised.
        /// </summary>
        virtual   public Cursor onDrag(Point start, Point current)
        { Console.Write("dr");
            if (mode == -1)
            {
                setparam("size", string.Format("{0},{1}", current.X - rect.X, current.Y - rect.Y));
                return System.Windows.Forms.Cursors.SizeNWSE;
            }
            else
                return System.Windows.Forms.Cursors.Default;  
        }
        /// <summary>
        /// Near the bottom-right corner the resize cursor and mode -1 are returned, otherwise the
        /// hand cursor and mode 0.
        /// </summary>
        virtual   public moveres onMove(Point p)
        {
            if (IsNear(p, rect.Right, rect.Bottom))
                return new moveres(Cursors.SizeNWSE, -1);
            else
                return new moveres(Cursors.Hand, 0);

        }
        /// <summary>
        /// For index 0, Val reads the leading number and stops at the comma, so "120,40" gives 120.
        /// Other indexes split on commas and throw if the string has too few parts.
        /// </summary>
        protected int str2int(object s, int idx = 0)
        {
            if (idx == 0)
                return (int)Math.Round(Conversion.Val(Conversions.ToString(s)));
            else
                return (int)Math.Round(Conversion.Val(Conversions.ToString(s).Split(",".ToCharArray())[idx]));
        }
        /// <summary>
        /// Uses Manhattan distance under 10: the point (105,97) against the corner (100,100) gives
        /// 5+3=8, so it counts as near.
        /// </summary>
        protected Boolean IsNear(Point p, int sx, int sy)
        {
            return (Math.Abs(p.X - sx) + Math.Abs(p.Y - sy) < 10);
        }

        public virtual void activate()
        {
        }

        public virtual void deactivate()
        {
        }
    }
    /// <summary>
    /// Parallel arrays with one entry per slot; init must run before either update or
    /// fillRectangle, because all arrays start as null.
    /// </summary>
    public class spriteC
    {
        public System.Drawing.Image[] imgS;
        public System.Drawing.Image[] origImgS;
        public string[] fileS;
        public System.Drawing.Color[] colorS;
        public System.Drawing.SizeF[] ratioS;
        public void init(int num)
        {
            imgS = new System.Drawing.Image[num];
            origImgS = new System.Drawing.Image[num];
            colorS = new System.Drawing.Color[num];
            ratioS = new System.Drawing.SizeF[num];
            fileS = new System.String[num];
            for (int i = 0; i < num; i++)
            {
                colorS[i] = System.Drawing.Color.Black;
                // A ratio of 1 by 1 scales the slot image to the full rectangle.
                ratioS[i] = new System.Drawing.Size(1, 1);
            }
        }
        /// <summary>
        /// A slot with an image draws it unscaled at the top-left corner, since update has already
        /// sized it; otherwise the slot colour fills the rectangle.
        /// </summary>
        public void fillRectangle(Graphics g, int idx, System.Drawing.Rectangle r)
        {
            if (imgS[idx] != null)
                g.DrawImage(imgS[idx], r.X, r.Y);
            else
            {
                g.FillRectangle(new System.Drawing.SolidBrush(colorS[idx]), r);
            }
        }
        /// <summary>
        /// Rebuilds every scaled image from its source. An empty or negative rectangle returns
        /// early and leaves the previous images in place.
        /// </summary>
        public void update(System.Drawing.Rectangle r)
        {
            System.Drawing.Image tx;
            if (r.Width <= 0 | r.Height <= 0)
                return;
            for (int i = 0; i < origImgS.Length; i++)
            {

                if (ratioS[i].Width == 0)
                {
                    ratioS[i].Width = 1;
                    ratioS[i].Height = 1;
                }

                if (origImgS[i] != null)
                {
                    // The bitmap is the rectangle scaled by the slot ratio, at least 1 pixel each
                    // way: a 200 by 50 rectangle with ratio 0.5 by 1 gives a 100 by 50 bitmap.
                    tx = new System.Drawing.Bitmap((int)System.Math.Max((int)System.Math.Round((r.Width * ratioS[i].Width)), 1), (int)System.Math.Max((int)System.Math.Round(r.Height * ratioS[i].Height), 1));
                    System.Drawing.Graphics.FromImage(tx).DrawImage(origImgS[i], 0, 0, tx.Width + 1, tx.Height + 1);
                    imgS[i] = tx;
                }
                else
                {
                    imgS[i] = null;
                }
            }
        }
        /// <summary>
        /// Each comma-separated entry sets one slot, up to the shorter of the entry count and the
        /// slot count. A known colour name gives a colour. Otherwise the entry is tried as a file
        /// path as given, then joined directly onto basedir. Failing that, it is read as a hex ARGB
        /// number.
        /// </summary>
        public void update(string basedir, System.Drawing.Rectangle r, string l)
        {
            string[] cs = l.Split(",".ToCharArray());
            int n;
            var loopTo = System.Math.Min(cs.Length - 1, colorS.Length - 1);
            for (int i = 0; i <= loopTo; i++)
            {
                var c = Color.FromName(cs[i]);
                fileS[i] = "";
                // FromName gives an alpha of 255 only for known names, so an unknown name falls
                // through to the file and hex checks.
                if (c.A == 255)
                {
                    colorS[i] = c;
                }
                else
                {
                    if (File.Exists(cs[i]))
                        fileS[i] = cs[i];
                    else if (File.Exists(basedir + cs[i]))
                        fileS[i] = basedir + cs[i];
                    else
                    {
                        try
                        {
                            // For example, "FF00FF00" parses to a negative int whose bytes give
                            // opaque green; text that is not hex lands in the catch and the slot
                            // turns black.
                            n = int.Parse(cs[i], System.Globalization.NumberStyles.HexNumber);
                            colorS[i] = System.Drawing.Color.FromArgb(Conversions.ToInteger(n.ToString()));
                        }
                        catch (Exception e)
                        {
                            System.Diagnostics.Debug.Print("Bad look:" + cs[i]);
                            colorS[i] = Color.Black;
                        }
                    }
                }

                // Compare against "" is positive only for a non-empty path, so colour slots get a
                // null source and update(r) clears their scaled image.
                origImgS[i] = System.String.Compare(fileS[i], "") > 0 ? System.Drawing.Image.FromFile(fileS[i]) : null;
            }
            update(r);
        }
    }
    /// <summary>
    /// A white framed block whose editable text fields are placed by setpoints and edited through a
    /// popup TextBox.
    /// </summary>
    public class wizardgui:Widget
    {
        public delegate void gotText(string name, string value);
        /// <summary>
        /// These inset ClipRect in drawStatic; ClipRect's right edge then bounds the width of the
        /// popup TextBox.
        /// </summary>
        protected int XOffset =0;
        protected int YOffset=0;

        protected Rectangle ClipRect = new System.Drawing.Rectangle();
        public delegate void doClick(Point p,int f);
        /// <summary>
        /// One editable field. firsts is the first of four setpoints, read as x offset, y offset,
        /// width and name offset, or -1 for the title field.
        /// </summary>
        public class paramI
        {
            public int XOffset;
            public int YOffset;
            public int WidthValue;
            public int nameof;
            public int firsts;
            public string name;
            public string value;
            public doClick Callback;
            public Rectangle Area;
            public Widget Owner;
            public paramI(Widget par,int _s , string _nm,doClick _f)
            {
                Area = new Rectangle();
                name = _nm;Callback=_f;
                firsts = _s;
                Owner=par;
            }
        }
    List<paramI> paramL=new List<paramI>();
       public string title;
       protected paramI titleParam;
       /// <summary>
       /// The title field is created first, so it is index 0 and answers to mode 1000.
       /// </summary>
       public wizardgui() {   titleParam = createParam(-1, "", showTitleTB); }
        /// <summary>
        /// This also removes the title field, which then stops being laid out, hit-tested or
        /// clickable.
        /// </summary>
        protected void clearParams() { paramL.Clear(); }
        private void showTitleTB(Point p, int f)
        {
            showTextBox(setTitle,titleParam.Area.X, titleParam.Area.Y, title, "Set title");
        }
        void setTitle(string n,string s)
        {
            title = s;
            setparam("title", title);
        }
     gotText gotTextF;
     TextBox tb;

        /// <summary>
        /// The tname text is what gets edited, and tvalue becomes the box Name, which is passed
        /// back as the first argument of the callback. Only one box is tracked, so a second call
        /// before Leave replaces the first. The width uses ClipRect, so drawStatic must have run.
        /// </summary>
        public void showTextBox(gotText _gotTextF, int tx, int ty, string tname, string tvalue)
        {
            tb = new TextBox();gotTextF = _gotTextF;
            var _with1 = tb;
            _with1.Top = ty;
            _with1.Name = tvalue;
            _with1.Text = "";
            _with1.Left = tx;
            _with1.Width = ClipRect.Right - tx - 1;
            _with1.Text = tname;
            _with1.BackColor = System.Drawing.Color.Yellow;
            mySheet.Controls.Add(tb);
            _with1.SelectAll();
            _with1.Visible = true;
            _with1.Select();
            tb.Leave += textdone;
        }
        /// <summary>
        /// On Leave, the stored callback gets the box Name and the edited text, and the box is then
        /// unhooked and taken off the sheet.
        /// </summary>
        public void textdone(object sender, EventArgs e)
        {
            gotTextF(tb.Name, tb.Text);
            tb.Leave -= textdone;
            mySheet.Controls.Remove(tb);
        }
        /// <summary>
        /// Creation order fixes each field's index and therefore its mode number, 1000 plus its
        /// position in the list.
        /// </summary>
        virtual public paramI createParam(int firstSetPt, string name, doClick f)
        {
         paramI res=new paramI(this,firstSetPt, name, f);
            paramL.Add(res);
            return res;
        }

        /// <summary>
        /// The first field whose Area holds the point wins; Areas are only set in drawStatic, so
        /// hit-testing needs at least one draw first.
        /// </summary>
        public override moveres onMove(Point p)
        {
            int i = 1000;
            foreach (paramI a in paramL)
            {
                if (a.Area.Contains(p)){
                    return new moveres(Cursors.IBeam,i);
                }
                i++;

            };
            return  base.onMove(p);
        }

        /// <summary>
        /// Modes from 1000 up to 1000 plus the field count call that field's callback with its
        /// first setpoint index; any other mode goes to the base click.
        /// </summary>
        public override void OnClick(Point p)
        {
        if ((mode>=1000)&(mode-1000 <paramL.Count))
            {paramI a =paramL[mode-1000];
            a.Callback(p,a.firsts);
            }
        else
            base.OnClick(p);
        }

        /// <summary>
        /// Draws the frame, insets ClipRect, then lays out and paints each field. A field with an
        /// owner lacking setpoints ends the whole pass, so no later fields are drawn.
        /// </summary>
        public override void drawStatic(System.Drawing.Graphics g)
        {
            ClipRect.X = rect.X;ClipRect.Y = rect.Y;ClipRect.Width = rect.Width;ClipRect.Height = rect.Height;
            g.FillRectangle(System.Drawing.Brushes.White , ClipRect);
            g.DrawRectangle(System.Drawing.Pens.Black, ClipRect);
            ClipRect.Y = ClipRect.Y + (1 + YOffset);ClipRect.Height = ClipRect.Height - (1 + YOffset);
            ClipRect.X = ClipRect.X + (1 + XOffset);ClipRect.Width = ClipRect.Width - (1 + XOffset);
            titleParam.value=title;
            foreach (paramI a in paramL)
            {paramI p=a;
                if (p.firsts == -1) {
                    // The title sits one pixel in and stretches to the right edge, and its name is
                    // drawn one pixel to the left of the value.
                    p.XOffset = 1;p.YOffset = 1;p.WidthValue = -1;p.nameof = -1;}
                else
                {if (p.Owner.setpoints==null)return;
                    p.XOffset = (int)Math.Round((double)p.Owner.setpoints[p.firsts + 0]);
                    p.YOffset = (int)Math.Round((double)p.Owner.setpoints[p.firsts + 1]);
                    p.WidthValue = (int)Math.Round((double)p.Owner.setpoints[p.firsts + 2]);
                    p.nameof = (int)Math.Round((double)p.Owner.setpoints[p.firsts + 3]);}
                p.Area.Height=p.Owner.myFont.Height;
                p.Area.X=rect.X + p.XOffset;
                p.Area.Y=rect.Y + p.YOffset;
                // A width of -1 stretches to the right edge. For a rect at (10,10) with width 200
                // and setpoints 5,20,-1,60, the Area starts at (15,30), is 195 wide, and the name
                // is drawn at x 75.
                p.Area.Width=p.WidthValue == -1 ? rect.Right - p.Area.X : p.WidthValue;
                g.FillRectangle(System.Drawing.Brushes.Yellow,p.Area);
                g.DrawString(p.value, myFont, System.Drawing.Brushes.Black, p.Area.X, p.Area.Y);
                g.DrawString(p.name, myFont, System.Drawing.Brushes.Black, p.Area.X + p.nameof, p.Area.Y);
                
            }

        }
    }
}
