namespace IPtoCountryDemo.My
{
    [global::System.ComponentModel.EditorBrowsable(global::System.ComponentModel.EditorBrowsableState.Never)]
    [global::System.CodeDom.Compiler.GeneratedCode("MyTemplate", "8.0.0.0")]
    internal partial class MyApplication
    {
        public MyApplication() {
        }
    }
}
