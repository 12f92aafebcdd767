/*
 * Prints the TFTP component's version and license fields, sets a log file in the temp directory,
 * then prompts for a host, a remote file path and a local path, and calls Get on port 69 with
 * them. ReadInput supplies each default when the user leaves a prompt blank. The result code and
 * its description are printed, and the program waits three seconds before exiting.
 */
using System;
using System.IO;
using System.Threading;
using AxNetwork;

namespace TftpGetDemo
{
    class Program
    {
        static void Main(string[] args)
        {
            // display license information
            TftpServerClass tftp = new TftpServerClass();
            String txtAbout = String.Format(
                "ActiveXperts Network Component {0}\n" +
                "Build: {1}\n" +
                "Module: {2}\n" +
                "License Status: {3}\n" +
                "License Key: {4}\n",
                tftp.Version,
                tftp.Build,
                tftp.Module,
                tftp.LicenseStatus,
                tftp.LicenseKey);       
            
            Console.WriteLine(txtAbout);

            // select log file
            tftp.LogFile = String.Format("{0}Tftp.log", Path.GetTempPath());
            Console.WriteLine("Log file used: {0}\n", tftp.LogFile);

            // execute commands
            String strHost     = ReadInput("Enter a host name or IP address", "tftp-lab.example", true);
            String strGetFile  = ReadInput("Enter the filename on the remote TFTP host", "/network-component/readme.txt", true);
            String strFileName = "";
            if( strGetFile.Contains("/") )
            { 
                // Keeps only the text after the last slash, so "/network-component/readme.txt"
                // gives "readme.txt", which is joined to the temp path to form the default local
                // file name.
                strFileName = strGetFile.Substring(strGetFile.LastIndexOf("/") + 1);
            }
            else
            {
                strFileName = strGetFile;
            }
            
            String strSaveFile = ReadInput("Enter the filename on the local machine", String.Format("{0}{1}", Path.GetTempPath(), strFileName), true);
            tftp.HostPort = 69;

            tftp.Get(strHost, strGetFile, strSaveFile);
            // The outcome is read from LastError after Get, and GetErrorDescription turns that
            // code into text.
            Console.WriteLine("Get, result: {0}: ({1})", tftp.LastError.ToString(), tftp.GetErrorDescription(tftp.LastError));

            // close program
            Console.WriteLine("Ready.");
            Thread.Sleep(3000);
        }

        /// <summary>
        /// Returns the line the user typed, or strDefaultValue when the line is blank or input has
        /// ended; any non-empty line, even one of spaces, is taken as is.
        /// </summary>
        static String ReadInput(String strTitle, String strDefaultValue, Boolean bAllowEmpty)
        {
            String txt;
            String value = "";

            if (strDefaultValue == "")
            {
                Console.WriteLine("{0}:", strTitle);
            }
            else
            {
                Console.WriteLine("{0}, leave blank to use: {1}", strTitle, strDefaultValue);
            }

            // Repeats only while nothing was typed, empty answers are disallowed and there is no
            // default; every call here passes true and a default, so a single line is read.
            do
            {
                Console.Write("  > ");
                // ReadLine returns null at end of input: the answer is as a blank line's.
                txt = Console.ReadLine();
                if (txt == null)
                    break;
                if (txt.Length > 0)
                {
                    value = txt;
                }
            } while (value == "" && (bAllowEmpty == false && strDefaultValue == ""));

            if (value == "")
            {
                return strDefaultValue;
            }
            else
            {
                return value;
            }
        }
    }
}
