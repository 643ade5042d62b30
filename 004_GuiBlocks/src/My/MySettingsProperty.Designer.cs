using System.Diagnostics;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;


namespace GuiBlocks.My
{
    [DebuggerNonUserCode()]
[HideModuleName()]
[StandardModule()]
    internal sealed class MySettingsProperty
    {
        [global::System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")]
        internal static GuiBlocks.My.MySettings Settings
        {
            get
            {
                return GuiBlocks.My.MySettings.Default;
            }
        }
    }
}
