using System.Diagnostics;

namespace mwSampling.My
{
    /// <remarks>
    /// The My.Computer object provides access to several commonly used components for working with files, execution of other programs, network connections and managing the system registry
    /// </remarks>
    [global::System.CodeDom.Compiler.GeneratedCode("MyTemplate", "8.0.0.0")]
    [global::System.ComponentModel.EditorBrowsable(global::System.ComponentModel.EditorBrowsableState.Never)]
    internal class MyComputer : global::Microsoft.VisualBasic.Devices.Computer
    {
        [DebuggerHidden]
        [global::System.ComponentModel.EditorBrowsable(global::System.ComponentModel.EditorBrowsableState.Never)]
        public MyComputer() : base()
        {
        }

    }
}
