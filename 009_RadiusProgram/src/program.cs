/*
 * Prints the RADIUS component's version, build, module and license details, points its log at a
 * file in the temp folder, gathers host, user, password and secret, and runs one access check.
 * ReadInput handles every prompt, and accepting the default host skips the other three prompts in
 * favour of fixed credentials. The outcome is read from the component's LastError after the check
 * rather than from a return value.
 */
using System;
using System.IO;
using AxNetwork;

namespace RadiusProgram
{
    class RadiusProgram
    {
        [STAThread]
        public static void Main()
        {
            // Instantiate RADIUS
            AxNetwork.Radius objRadius = new AxNetwork.Radius();

            string strHost = "";
            string strUser = "";
            string strPassword = "";
            string strSecret = "";

            // General module info
            String strInfo = "ActiveXperts Network Component {0}\n" + "Build: {1}\n" +
                             "Module: {2}\n" + "License Status: {3}\n" + "License Key: {4}\n";

            Console.WriteLine(strInfo,
                objRadius.Version, objRadius.Build, objRadius.Module,
                objRadius.LicenseStatus, objRadius.LicenseKey);

            // Logging
            objRadius.LogFile = Path.GetTempPath() + "Radius.log";
            Console.WriteLine("Log file used: {0}\n", objRadius.LogFile);

            // Blank input is allowed here, so pressing Enter returns the default host.
            strHost = ReadInput("Host/IP of RADIUS server", "radius.example", true);

            switch (strHost)
            {
                // Only an exact, case-sensitive match of the default string skips the credential
                // prompts.
                case "radius.example":
                    strUser = "demo";
                    strPassword = "<DEMO_PASSWORD>";
                    strSecret = "<RADIUS_SECRET>";
                    break;

                default:
                    strUser = ReadInput("Enter User", "", false);
                    // A blank password is accepted, while user and secret have no default and are
                    // not allowed empty, so those prompts repeat until text is entered.
                    strPassword = ReadInput("Enter Password", "", true);
                    strSecret = ReadInput("Enter Secret", "", false);
                    break;
            }

            Console.WriteLine("Host: {0}", strHost);
            Console.WriteLine("User: {0}", strUser);
            Console.WriteLine("Password: {0}", strPassword);
            Console.WriteLine("Secret: {0}", strSecret);

            // Check RADIUS authentication
            objRadius.CheckAccess(strHost, strUser, strPassword, strSecret);
            Console.WriteLine("CheckAccess, result: {0}: ({1})",
                objRadius.LastError.ToString(), objRadius.GetErrorDescription(objRadius.LastError));
        
            Console.WriteLine("Ready.");
            // Keeps the console output visible for five seconds before the process exits.
            System.Threading.Thread.Sleep(5000);
        }
        
        /// <summary>
        /// The loop repeats only when empty input is disallowed and there is no default; otherwise
        /// it reads one line. For example, ("Enter User", "", false) keeps asking until a non-empty
        /// line arrives. End of input (null) stops the loop and returns the default, which may be
        /// empty.
        /// </summary>
        static string ReadInput(string strTitle, string strDefaultValue, bool bAllowEmpty)
        {
            string strSelection = "";
            string strValue;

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
                strValue = Console.ReadLine();
                if (strValue == null)
                    break;
                if (strValue.Length > 0)
                {
                    strSelection = strValue;
                }
            } while (strSelection == "" && (!bAllowEmpty && strDefaultValue == ""));

            if (strSelection == "")
            {
                return (strDefaultValue);
            }

            return (strSelection);
        }
    }
}
