/*
 * Runs a console SNMP walk against one agent. It prompts for host, community and an optional MIB
 * file, then initializes an AxNetwork SnmpManager for SNMP v2c and opens the agent on port 161. It
 * fetches system.sysName.0 and keeps calling GetNext, printing each object, until LastError turns
 * nonzero. The manager reports failure through LastError rather than exceptions, so each step
 * reads it right after the call. Calls run in the order Initialize, optional LoadMibFile, Open,
 * Get/GetNext, Close, Shutdown; Close runs only after a successful Open, and Shutdown only after a
 * successful Initialize.
 */
using System;
using System.Threading;

namespace SnmpDemo
{
    /// <summary>
    /// SNMP Demo class.
    /// </summary>
    class SnmpDemo
    {
        /// <summary>
        /// Shared by Main, which uses it to pick the protocol version, and by GetTypeString, which
        /// compares type codes against it.
        /// </summary>
        private static AxNetwork.NwConstants g_objConstants = new AxNetwork.NwConstantsClass();

        /// <summary>
        /// The main entry point for the SNMP Demo.
        /// </summary>
        [STAThread]
        static void Main(string[] args)
        {
            AxNetwork.SnmpManager objSnmpManager = new AxNetwork.SnmpManagerClass();
            // This first instance is replaced by the result of Get before it is read.
            AxNetwork.SnmpObject objSnmpObject = new AxNetwork.SnmpObjectClass();

            string strMIBFile = "";
            string strHost = "";
            string strReadCommunity = "";
            string strOID = "";

            Console.WriteLine("ActiveXperts Network Component {0}\nBuild: {1}\nModule: {2}\nLicense Status: {3}\nLicense Key: {4}\n",
                objSnmpManager.Version, objSnmpManager.Build, objSnmpManager.Module, objSnmpManager.LicenseStatus, objSnmpManager.LicenseKey);


            // Get host, community and mib file
            strHost = ReadInput("Enter SNMP (remote) host", "localhost", false);

            strReadCommunity = ReadInput("Enter community", "public", false);

            strMIBFile = ReadInput("Enter MIB file (optional)", "", true);
            

            Console.WriteLine("Agent: {0}", strHost);
            Console.WriteLine("Community: {0}", strReadCommunity);
            Console.WriteLine("MIB File: {0}", strMIBFile);


            // Initialize SnmpManager control
            objSnmpManager.ProtocolVersion = g_objConstants.nwSNMP_VERSION_V2C;

            objSnmpManager.Initialize();
            Console.WriteLine("Initialize, result: {0}: ({1})", objSnmpManager.LastError.ToString(), objSnmpManager.GetErrorDescription(objSnmpManager.LastError));
            if (objSnmpManager.LastError != 0)
            {
                // If the control could not be initialized, we stop here
                Thread.Sleep(5000);
                // Returning here skips Shutdown, which runs only after a successful Initialize.
                return;
            }

            // (Optional) Load MIB File
            if (strMIBFile != "")
            {
                // LastError from this call is not inspected; the next check reads the value set by
                // Open.
                objSnmpManager.LoadMibFile(strMIBFile);
            }

            // Open
            objSnmpManager.Open(strHost, strReadCommunity, 161);
            Console.WriteLine("Open, result: {0}: ({1})", objSnmpManager.LastError.ToString(), objSnmpManager.GetErrorDescription(objSnmpManager.LastError));
            if (objSnmpManager.LastError == 0)
            {
                // Retrieve a few items (system.sysName.0)
                strOID = "system.sysName.0";
                // Get returns a general object that is cast to SnmpObject; a failed Get is
                // reported through LastError, and the object is then not printed.
                objSnmpObject = (AxNetwork.SnmpObject)objSnmpManager.Get(strOID);
                if (objSnmpManager.LastError != 0)
                {
                    Console.WriteLine("Get, result: {0}: ({1})", objSnmpManager.LastError.ToString(), objSnmpManager.GetErrorDescription(objSnmpManager.LastError));
                }
                else
                {
                    // Each GetNext moves to the OID after the last one retrieved, so the walk
                    // starts at sysName.0 and continues until the first nonzero LastError. That
                    // final error is not printed here, and Close overwrites it.
                    while (objSnmpManager.LastError == 0)
                    {
                        // Print some prooperties
                        PrintSnmpObject(objSnmpObject);

                        // The object is printed before this call, so an object returned by a
                        // failing GetNext is never printed.
                        objSnmpObject = (AxNetwork.SnmpObject)objSnmpManager.GetNext();
                    }
                }

                // Close connection
                objSnmpManager.Close();
                Console.WriteLine("Close, result: {0}: ({1})", objSnmpManager.LastError.ToString(), objSnmpManager.GetErrorDescription(objSnmpManager.LastError));

            }

            // Reached whether or not Open succeeded.
            objSnmpManager.Shutdown();
            Console.WriteLine("Shutdown, result: {0}: ({1})", objSnmpManager.LastError.ToString(), objSnmpManager.GetErrorDescription(objSnmpManager.LastError));


            // Now the demo is completed.
            Console.WriteLine("Ready.");
            Thread.Sleep(5000);
        }

        /// <summary>
        /// Prompts once, then reads lines until the answer is acceptable, returning the default
        /// when nothing non-blank was entered. With default "public", one blank line ends the loop
        /// and "public" is returned. With no default and bAllowEmpty false, blank lines repeat the
        /// "  &gt; " prompt until text arrives. Whitespace-only text counts as an answer because
        /// only Length is checked.
        /// </summary>
        private static string ReadInput(string strTitle, string strDefaultValue, bool bAllowEmpty)
        {
            string strInput;
            string result = "";

            // With an empty default there is nothing to offer, so the "leave blank" hint is left
            // out.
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
                // ReadLine returns null at end of input: the answer is as a blank line's.
                strInput = Console.ReadLine();
                // At end of input this returns the default even when that default is empty and
                // empty answers are not allowed.
                if (strInput == null)
                    break;
                if (strInput.Length > 0)
                {
                    // Got input, replace any previous result
                    result = strInput;
                }
            }
            while ((result == "") && bAllowEmpty == false && strDefaultValue == "");

            // An empty result means no non-blank line was read, so the default stands in.
            if (result == "")
            {
                return strDefaultValue;
            }
            else
            {
                return result;
            }
        }

        /// <summary>
        /// Writes one object as four lines; the numeric Type is shown through GetTypeString.
        /// </summary>
        private static void PrintSnmpObject(AxNetwork.SnmpObject objSnmpObject)
        {
            Console.WriteLine("OID : {0}", objSnmpObject.OID);
            Console.WriteLine("   Name : {0}", objSnmpObject.OIDName);
            Console.WriteLine("   Value : {0}", objSnmpObject.Value);
            Console.WriteLine("   Type  : {0}", GetTypeString(objSnmpObject.Type));

        }

        /// <summary>
        /// The constants are tested in order and the first equal one names the code; a code
        /// matching none of them yields "UNKNOWN".
        /// </summary>
        private static string GetTypeString(int numType)
        {
            string result = "";

            if (numType == g_objConstants.nwSNMP_TYPE_INTEGER32)
            {
                result = "nwSNMP_TYPE_INTEGER32";
            }
            else if (numType == g_objConstants.nwSNMP_TYPE_BITS)
            {
                result = "nwSNMP_TYPE_BITS";
            }
            else if (numType == g_objConstants.nwSNMP_TYPE_OCTETSTRING)
            {
                result = "nwSNMP_TYPE_OCTETSTRING";
            }
            else if (numType == g_objConstants.nwSNMP_TYPE_NULL)
            {
                result = "nwSNMP_TYPE_NULL";
            }
            else if (numType == g_objConstants.nwSNMP_TYPE_OBJECTIDENTIFIER)
            {
                result = "nwSNMP_TYPE_OBJECTIDENTIFIER";
            }
            else if (numType == g_objConstants.nwSNMP_TYPE_SEQUENCE)
            {
                result = "nwSNMP_TYPE_SEQUENCE";
            }
            else if (numType == g_objConstants.nwSNMP_TYPE_IPADDRESS)
            {
                result = "nwSNMP_TYPE_IPADDRESS";
            }
            else if (numType == g_objConstants.nwSNMP_TYPE_COUNTER32)
            {
                result = "nwSNMP_TYPE_COUNTER32";
            }
            else if (numType == g_objConstants.nwSNMP_TYPE_GAUGE32)
            {
                result = "nwSNMP_TYPE_GAUGE32";
            }
            else if (numType == g_objConstants.nwSNMP_TYPE_TIMETICKS)
            {
                result = "nwSNMP_TYPE_TIMETICKS";
            }
            else if (numType == g_objConstants.nwSNMP_TYPE_OPAQUE)
            {
                result = "nwSNMP_TYPE_OPAQUE";
            }
            else if (numType == g_objConstants.nwSNMP_TYPE_COUNTER64)
            {
                result = "nwSNMP_TYPE_COUNTER64";
            }
            else if (numType == g_objConstants.nwSNMP_TYPE_UNSIGNED32)
            {
                result = "nwSNMP_TYPE_UNSIGNED32";
            }
            else
            {
                result = "UNKNOWN";
            }

            return result;
        }
    }
}
