using System.CodeDom.Compiler;
using System.Diagnostics;
using Microsoft.VisualBasic.ApplicationServices;

namespace GuiBlocks.My
{
    [System.CodeDom.Compiler.GeneratedCodeAttribute("MyTemplate", "8.0.0.0")]
[System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
    internal class MyApplication : ApplicationBase
    {

        [DebuggerNonUserCode()]
        public MyApplication()
        {
        }
    }
}
