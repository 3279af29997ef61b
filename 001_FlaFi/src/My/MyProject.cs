/*
 * Gives the program one shared MyComputer object through the static Computer property; it is
 * created when the class is first used, and every read of Computer returns that same object.
 */
namespace FlaFi.My
{
    /// <summary>
    /// The My objects that the program reads (My.MyProject.Computer).
    /// </summary>
    [global::Microsoft.VisualBasic.HideModuleName()]
    [global::Microsoft.VisualBasic.CompilerServices.StandardModule]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("MyTemplate", "8.0.0.0")]
    internal static class MyProject
    {
        /// <summary>
        /// Built once and read-only, so the getter never creates a second instance.
        /// </summary>
        private static readonly global::FlaFi.My.MyComputer m_Computer = new global::FlaFi.My.MyComputer();

        [global::System.ComponentModel.Design.HelpKeywordAttribute("My.Computer")]
        internal static global::FlaFi.My.MyComputer Computer
        {
            [global::System.Diagnostics.DebuggerHidden()]
            get
            {
                return m_Computer;
            }
        }
    }
}
