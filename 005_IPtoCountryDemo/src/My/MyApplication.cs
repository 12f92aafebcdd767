using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.VisualBasic.ApplicationServices;

namespace IPtoCountryDemo.My
{
    internal partial class MyApplication : ConsoleApplicationBase
    {
    }
}
