using System;
using System.IO;               // Path

using System.Threading;         // Thread.Sleep

using AxNetwork;

namespace IPtoCountryDemo
{
    /// <summary>
    /// Entry point is marked STAThread because the component is used through its COM interface.
    /// </summary>
    static class IPtoCountryProgram
    {
        // The main entry point for the application.
        [STAThread]
        public static void Main()
        {
            // *********************************************************************
            // Create Network object, use IIPtoCountry to prevent trouble
            // with default interface (=don't care about COM default)
            // *********************************************************************
            IIPtoCountry Control = new AxNetwork.IPtoCountryClass();

            // *********************************************************************
            // Use status properties/methods to verify a successful installation and
            // registration.
            // *********************************************************************
            Console.WriteLine("ActiveXperts Network Component {0}\nBuild: {1}\nModule: {2}\nLicense Status: {3}\nLicense Key: {4}\n",
                Control.Version, Control.Build, Control.Module, Control.LicenseStatus, Control.LicenseKey);

            // Optional: Specify log file in temp folder
            Control.LogFile = Path.GetTempPath() + "IPtoCountry.log";
            // The value is read back from the component, so it shows the path the component holds.
            Console.WriteLine("Log file used: {0}\n", Control.LogFile);


            // *********************************************************************
            // IPtoCountry
            // *********************************************************************
            Control.Host = ReadInput("Enter host or IPaddress", "www.lookup-sample.example", false);
            Control.Query();
            // LastError is read right after Query, so it reflects this lookup.
            Console.WriteLine("Query, result: {0}: ({1})", Control.LastError.ToString(), Control.GetErrorDescription(Control.LastError));
            // Country fields are printed only after a query that reported no error.
            if (Control.LastError == (int)IPtoCountryErrors.ERR_NOERROR)
            {
                Console.WriteLine(Control.Host + ":");
                Console.WriteLine("  Country:{0}", Control.CountryName);
                Console.WriteLine("  CountryCode:{0}", Control.CountryCode);
                Console.WriteLine("  CountryCode:{0}", Control.CountryCodeEx);
            }

            Console.WriteLine("Ready.");
            // Waits five seconds so a console window opened just for this run stays readable
            // before the process exits.
            Thread.Sleep(5000);

        }

        /// <summary>
        ///  ReadInput
        ///  Reads user input while providing a title and a default value.
        /// </summary>
        private static string ReadInput(string strTitle, string strDefaultValue, bool bAllowEmpty)
        {
            String strInput = "";
            String strResult = "";

            // With no default, only the title is shown, since there is nothing to offer as a
            // blank-line fallback.
            if (strDefaultValue == "")
            {
                Console.WriteLine("{0}:", strTitle);
            }
            else
            {
                Console.WriteLine("{0}, leave blank to use: {1}", strTitle, strDefaultValue);
            }

            do
            {
                Console.Write("  > ");
                strInput = Console.ReadLine();
                // At end of input ReadLine returns null: the answer is as a blank line's.
                if (strInput == null)
                    break;
                // A blank line leaves strResult unchanged.
                if (strInput.Length > 0)
                {
                    strResult = strInput;
                }
            } while (strResult == "" && !bAllowEmpty && strDefaultValue == "");

            // Blank input falls back to the default. With a default of "" and bAllowEmpty true,
            // the caller gets "".
            if (strResult == "")
            {
                return strDefaultValue;
            }
            else
            {
                return strResult;
            }
        }

    }
}
