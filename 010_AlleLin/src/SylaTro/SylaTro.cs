/*
 * Prompts for a server name, account and password, opens a session through a VERDE object, and
 * prints performance counter values first for the host and then for each image it enumerates.
 * After each call the code checks LastError. A nonzero code after Initialize or Connect ends Main.
 * The enumeration loops run only while it stays zero. The calls go in a fixed order: Initialize,
 * then Connect, then the counter and image loops, then Disconnect and Shutdown.
 */
using System;
using System.IO;
using System.Threading;
using AxNetwork;

namespace SylaTro
{
    class SylaTro
    {
        [STAThread]
        static void Main(string[] args)
        {
            VERDE VERDE = new VERDE();
            string strImage = "";
            string strCounter = "";
            string strPerfData = "";
            int CounterID = 0;

            // write component details
            System.Console.WriteLine("ActiveXperts Network Component {0}\nBuild: {1}\nModule: {2}\nLicense Status: {3}\nLicense Key: {4}\n", VERDE.Version, VERDE.Build, VERDE.Module, VERDE.LicenseStatus, VERDE.LicenseKey);
            // Path.GetTempPath returns a path ending in a directory separator, so appending the
            // file name yields a full path.
            VERDE.LogFile = Path.GetTempPath() + "VERDE.log";
            System.Console.WriteLine("Log file used: {0}\n", VERDE.LogFile);

            // With no default and bAllowEmpty false, ReadInput reprompts until text is entered, so
            // the server and password cannot be blank unless input ends. The account prompt
            // instead returns its default on a blank line.
            VERDE.Server = ReadInput("Enter name or IP address of the VERDE machine", "", false);
            VERDE.ServerAccount = ReadInput("Enter user name to logon to VERDE machine", "mcadmin1", false);
            VERDE.ServerPassword = ReadInput("Enter password to logon to VERDE machine", "", false);
            // SSL and port are only shown here, never prompted for, so the object's own values are
            // used.
            System.Console.WriteLine("ServerUseSSL: " + GetBoolDisplay(VERDE.ServerUseSSL));
            System.Console.WriteLine("ServerPort: " + GetPortDisplay(VERDE.ServerPort));

            // initialize
            VERDE.Initialize();
            System.Console.WriteLine("Initialize, result: {0}: ({1})", VERDE.LastError.ToString(), VERDE.GetErrorDescription(VERDE.LastError));
            // Returning here skips Disconnect and Shutdown.
            if (VERDE.LastError != 0)
            {
                return;
            }

            // connect
            VERDE.Connect();
            System.Console.WriteLine("Connect, result: {0}: ({1})", VERDE.LastError.ToString(), VERDE.GetErrorDescription(VERDE.LastError));
            if (VERDE.LastError != 0)
            {
                return;
            }

            // Host perfcounters
            System.Console.WriteLine("\r\nPerformance counter values for VERDE host: {0}", VERDE.Server);
            // The loop stops at the first nonzero LastError, whether it came from GetNextCounterID
            // or from a call in the body.
            CounterID = VERDE.GetFirstCounterID();
            while (VERDE.LastError == 0)
            {
                // retrieve and display counter values
                strCounter = VERDE.GetCounterDescription(CounterID);
                // An empty image name asks for host data. The third argument is "0" when
                // IsContextAllowed is true for the counter and "1" otherwise.
                strPerfData = VERDE.GetPerfData("", CounterID, (VERDE.IsContextAllowed(CounterID) ? "0" : "1"));
                System.Console.WriteLine("   {0}: {1} {2}", strCounter, strPerfData, VERDE.GetCounterUnits(CounterID));
                
                // get next counter ID
                CounterID = VERDE.GetNextCounterID();
            }

            // VM names
            strImage = VERDE.GetFirstImage();
            while (VERDE.LastError == 0)
            {
                System.Console.WriteLine("\r\nPerformance counter values for VM {0}: ", strImage);

                // Counter enumeration restarts for each image, so every image is walked over the
                // same counter sequence from its first ID.
                CounterID = VERDE.GetFirstCounterID();
                while (VERDE.LastError == 0)
                {
                    // retrieve and display counter values
                    strCounter = VERDE.GetCounterDescription(CounterID);
                    strPerfData = VERDE.GetPerfData(strImage, CounterID, (VERDE.IsContextAllowed(CounterID) ? "0" : "1"));
                    System.Console.WriteLine("   {0}: {1} {2}", strCounter, strPerfData, VERDE.GetCounterUnits(CounterID));

                    // get next counter ID
                    CounterID = VERDE.GetNextCounterID();
                }

                // get next VM name
                strImage = VERDE.GetNextImage();
            }

            // disconnect
            VERDE.Disconnect();

            // clean up
            VERDE.Shutdown();
            System.Console.WriteLine("\nReady.");
            // The pause keeps the console window open for five seconds before the process exits.
            System.Threading.Thread.Sleep(5000);
        }

        /// <summary>
        /// Returns the typed line as is, without trimming. For example, with default "abc", a blank
        /// line ends the loop because the default is non-empty, and "abc" is returned. With no
        /// default and bAllowEmpty false, blank lines reprompt.
        /// </summary>
        static string ReadInput(string strTitle, string strDefaultValue, bool bAllowEmpty)
        {
            string strInput;
            string strValue = "";

            // show question including default value, if set
            if (strDefaultValue == "")
            {
                System.Console.WriteLine("{0}:", strTitle);
            }
            else
            {
                System.Console.WriteLine("{0}, leave blank to use: {1}", strTitle, strDefaultValue);
            }

            // read input from console
            do
            {
                System.Console.Write("  > ");
                strInput = System.Console.ReadLine();
                
                // ReadLine returns null at end of input: the answer is as a blank line's.
                if (strInput == null)
                    break;
                if (strInput.Length > 0)
                {
                    strValue = strInput;
                }
            } while ((strValue == "") && ((bAllowEmpty == false) && (strDefaultValue == "")));
            
            // use default value if user enters no input
            if (strValue == "")
            {
                return strDefaultValue;
            }
            else
            {
                return strValue;
            }
        }
        static string GetBoolDisplay(bool bValue)
        {
            string strBoolDisplay;
            strBoolDisplay = (bValue ? "true" : "false");
            return strBoolDisplay;
        }
        static string GetPortDisplay(int nPort)
        {
            string strPortDisplay;
            // A port of 0 is displayed as "default" rather than as a number.
            strPortDisplay = (nPort == 0 ? "default" : nPort.ToString());
            return strPortDisplay;
        }
   }
}
