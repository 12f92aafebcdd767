using System;
using System.IO;

namespace TelnetDemo
{
	/// <summary>
	/// Console demo: each step's outcome is read from Tcp1.LastError afterwards, so every status
	/// line must follow its call before the next call overwrites the value.
	/// </summary>
	class TelnetDemo
	{
		/// <summary>
		/// The component is COM-based, so Main runs in a single-threaded apartment.
		/// </summary>
		[STAThread]
		static void Main(string[] args)
		{
			AxNetwork.Tcp Tcp1 = new AxNetwork.TcpClass();
			AxNetwork.NwConstants NwConstants1 = new AxNetwork.NwConstantsClass();

			String strTelnetServer		= "www.demo-server.example";
			String strReceivedText		= "";
			// Port 80 is a web server; Telnet mode is used here to send raw text lines.
			int nTelnetServerPort		= 80;

			// Show info to the user
			Console.WriteLine("ActiveXperts Network Component {0}\nBuild: {1}\nModule: {2}\nLicense Status: {3}\nLicense Key: {4}\n", Tcp1.Version, Tcp1.Build, Tcp1.Module, Tcp1.LicenseStatus, Tcp1.LicenseKey );

			// Logging
			Tcp1.LogFile  = System.IO.Path.GetTempPath() + "Tcp.log";

			Console.WriteLine("Log file used: {0}\n", Tcp1.LogFile);

			// Set the protocol to Telnet
			Tcp1.Protocol = NwConstants1.nwSOCKET_PROTOCOL_TELNET;

			// And connect
			Tcp1.Connect(strTelnetServer, nTelnetServerPort);

			Console.WriteLine("Connect, result: {0}: ({1})", Tcp1.LastError, Tcp1.GetErrorDescription(Tcp1.LastError));

			// When the connection is established...
			if (Tcp1.LastError == 0 && Tcp1.ConnectionState == NwConstants1.nwSOCKET_CONNSTATE_CONNECTED)
			{
				// Inform the user
				Console.WriteLine("Connection established");

				// Wait a moment
				Tcp1.Sleep(1000);

				// Query a web page
				Tcp1.SendString("GET /network-component/demopage/ HTTP/1.1");
	
				// Each header must be in a seperate line and must be followed by a newline
				Tcp1.SendString("Host: www.demo-server.example");

				// Then send an empty line
				Tcp1.SendString("");

				// Wait a moment...
				Tcp1.Sleep(1000);

				// And read all data...
				if (Tcp1.HasData() == true)
				{
					// Only what has arrived within the one-second wait is read; a longer reply may
					// be cut short.
					strReceivedText = Tcp1.ReceiveString();
					Console.WriteLine("ReceiveString, result: {0}: ({1})", Tcp1.LastError, Tcp1.GetErrorDescription(Tcp1.LastError));
					Console.WriteLine("Received: {0}", strReceivedText);
				}

				// Wait a moment
				Tcp1.Sleep(1000);
			}

			// Last but not least, close connection
			Tcp1.Disconnect();

			// Disconnect runs even when Connect failed, so this line may report that call's own
			// error.
			Console.WriteLine("Disconnect, result: {0}: ({1})", Tcp1.LastError, Tcp1.GetErrorDescription(Tcp1.LastError));
			Console.WriteLine("Ready.");

			// Wait a moment so that the user can see the result
			System.Threading.Thread.Sleep(5000);

		}
	}
}
