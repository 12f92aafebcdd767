using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.VisualBasic.Devices;

namespace IPtoCountryDemo.My
{
    internal partial class MyComputer : Computer
    {
    }
}
