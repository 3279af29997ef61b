using System.CodeDom.Compiler;
using System.ComponentModel.Design;
using Microsoft.VisualBasic.CompilerServices;

namespace FlaFi.My
{
    [global::Microsoft.VisualBasic.HideModuleName()]
    [StandardModule]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    internal sealed class MySettingsProperty
    {
        [HelpKeywordAttribute("My.Settings")]
        internal static global::FlaFi.My.MySettings Settings
        {
            get
            {
                return global::FlaFi.My.MySettings.Default;
            }
        }
    }
}
