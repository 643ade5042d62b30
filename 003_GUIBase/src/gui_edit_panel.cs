using System.Windows.Forms;

namespace GUIBase
{
    public class gui : Widget
    {
        // What every new block uses at once: its values, its sprites, a font and a brush.
        public gui()
        {
            values = new System.Collections.Generic.Dictionary<string, object>();
            sprites = new spriteC();
            myFont = Control.DefaultFont;
            myBrush = new System.Drawing.SolidBrush(Control.DefaultForeColor);
        }
    }
}
