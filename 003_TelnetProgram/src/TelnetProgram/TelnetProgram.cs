using System;
using System.IO;

namespace TelnetProgram
{
    /// <summary>
    /// Main is marked STAThread, so the component objects are created on a single-threaded
    /// apartment thread.
    /// </summary>
    static class TelnetProgram
    {
        // ********************************************************
        //          Main procedure
        // ********************************************************
        [STAThread]
        public static void Main()
        {
            // ----------------------------------------- 
            // Declare variables 
            // -----------------------------------------
            int nPort = 0;
            // The object is created through TcpClass and used through the Tcp interface; the
            // protocol and the log file must be set before Connect to take effect for the session.
            AxNetwork.Tcp objTcp = new AxNetwork.TcpClass();
            string sServer = "";
            string sLine = "";

            // ----------------------------------------- 
            // Create Network object
            // -----------------------------------------
            AxNetwork.NwConstants objNwConstants = new AxNetwork.NwConstantsClass();

            // Define server and port number 
            sServer = "www.demo-server.example";
            nPort = 80;

            // Print license information 
            Console.WriteLine("ActiveXperts Network Component {0}\n" +
                "Build: {1}\nModule: {2}\nLicense Status: {3}\nLicense Key: {4}\n",
                objTcp.Version, objTcp.Build, objTcp.Module, objTcp.LicenseStatus, objTcp.LicenseKey);

            // Enable demo logging to TEMP\tcp.log 
            objTcp.LogFile = Path.GetTempPath() + "Tcp.log";
            Console.WriteLine("Log file used: {0}\n", objTcp.LogFile);

            // Set protocol 
            objTcp.Protocol = objNwConstants.nwSOCKET_PROTOCOL_TELNET;

            // Establish connection 
            objTcp.Connect(sServer, nPort);
            // LastError is read right after Connect because each later call overwrites it; the
            // check below also requires the connected state, not just a zero error code.
            Console.WriteLine("Connect, result: {0}: ({1})", objTcp.LastError.ToString(), objTcp.GetErrorDescription(objTcp.LastError));

            // Check whether connection is established 
            if (objTcp.LastError == 0 && objTcp.ConnectionState == objNwConstants.nwSOCKET_CONNSTATE_CONNECTED)
            {
                // ----------------------------------------- 
                // Connection established, do something... 
                // -----------------------------------------
                Console.WriteLine("Connection established");

                // Wait one second to give the server time to respond 
                objTcp.Sleep(1000);

                // Send dummy HTTP request for the demo page 
                objTcp.SendString("GET /network-component/demopage/ HTTP/1.1");
                // The Host header is required in HTTP/1.1 requests; the empty string sent next is
                // the blank line that ends the header block, and without it the server keeps
                // waiting for more headers.
                objTcp.SendString("Host: www.demo-server.example");
                objTcp.SendString("");

                // Wait one second to give the server time to respond 
                objTcp.Sleep(1000);

                // Retrieve data 
                if (objTcp.HasData())
                {
                    // Only one line is read, so a multi-line reply prints just its first line,
                    // typically the status line.
                    sLine = objTcp.ReceiveString();
                    Console.WriteLine("ReceiveString, result: {0}: ({1})", objTcp.LastError.ToString(), objTcp.GetErrorDescription(objTcp.LastError));

                    Console.WriteLine("Received: {0}", sLine);
                }

                // Wait one second to give the server time to respond 
                objTcp.Sleep(1000);
            }

            // Disconnect from remote host 
            objTcp.Disconnect();
            // Disconnect runs even when Connect failed, so its result is reported on every path.
            Console.WriteLine("Disconnect, result: {0}: ({1})", objTcp.LastError.ToString(), objTcp.GetErrorDescription(objTcp.LastError));

            Console.WriteLine("Ready.");

            // Wait until logging has been written to disk 
            System.Threading.Thread.Sleep(5000);
        }
    }
}
