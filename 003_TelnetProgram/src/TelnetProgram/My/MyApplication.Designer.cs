namespace TelnetProgram.My
{
    /// <summary>
    /// Application class.
    /// </summary>
    [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
    [System.CodeDom.Compiler.GeneratedCode("MyTemplate", "8.0.0.0")]
    internal class MyApplication : Microsoft.VisualBasic.ApplicationServices.ConsoleApplicationBase
    {
        /// <summary>
        /// Default application class constructor.
        /// </summary>
        public MyApplication()
        {
        }
    }
}
