/*
 * Console demo that reads a Xen host address and logon, then uses the AxNetwork Xen component to
 * initialize, connect and print performance counters, first for the host and then for each virtual
 * machine. Each component call reports its outcome through LastError. The code checks it after
 * Initialize and Connect, and uses it as the loop condition when listing counters and VMs. Calls
 * run in a fixed order: initialize, connect, enumerate, disconnect, shut down.
 */
using System;
using System.IO;
using System.Threading;

namespace XenDemo
{
	class XenDemo
	{
		[STAThread]
		static void Main(string[] args)
		{
			AxNetwork.Xen axXen = new AxNetwork.XenClass();
			String strVM = "";
			String strCounter = "";
			String strContext = "";
			Int32 nIterate = 0;

			Console.WriteLine("ActiveXperts Network Component {0}\nBuild: {1}\nModule: {2}\nLicense Status: {3}\nLicense Key: {4}\n", axXen.Version, axXen.Build, axXen.Module, axXen.LicenseStatus, axXen.LicenseKey);

			// Logging
			axXen.LogFile = System.IO.Path.GetTempPath() + "Xen.log";
			Console.WriteLine("Log file used: {0}\n", axXen.LogFile);

			// Set input values
			axXen.Server = ReadInput("Enter name or IP address of the Xen machine", "", false);
			axXen.ServerAccount = ReadInput("Enter user name to logon to Xen machine", "", false);
			axXen.ServerPassword = ReadInput("Enter password to logon to Xen machine", "", false);
			Console.WriteLine("ServerUseSSL: " + GetBoolDisplay(axXen.ServerUseSSL));
			Console.WriteLine("ServerPort: " + GetPortDisplay(axXen.ServerPort));		
	
			// Initialize
			axXen.Initialize();
			Console.WriteLine("Initialize, result: {0}: ({1})", axXen.LastError.ToString(), axXen.GetErrorDescription(axXen.LastError));
			// A nonzero LastError ends Main here, without calling Disconnect or Shutdown.
			if (axXen.LastError != 0)
				return;
	
			// Connect
			axXen.Connect();
			Console.WriteLine("Connect, result: {0}: ({1})", axXen.LastError.ToString(), axXen.GetErrorDescription(axXen.LastError));
			if (axXen.LastError != 0)
				return;

			Console.WriteLine("\r\nPerformance counter values for Xen host: " + axXen.Server);
			nIterate = axXen.GetFirstCounterID();
			// GetFirstCounterID and GetNextCounterID act as a cursor, and the loop ends once a
			// call leaves LastError nonzero.
			while (axXen.LastError == 0)
			{
				strCounter = axXen.GetCounterDescription(nIterate);
				// The context argument is "0" when IsContextAllowed is true and "1" otherwise.
				strContext = axXen.IsContextAllowed(nIterate) ? "0" : "1";
				// String.Empty goes where the VM loop passes a VM name.
				Console.WriteLine("   {0}: {1} {2}", strCounter, axXen.GetPerfData(String.Empty, nIterate, strContext), axXen.GetCounterUnits(nIterate));
				nIterate = axXen.GetNextCounterID();
			}

			// Read first Virtual Machine
			strVM = axXen.GetFirstVirtualMachine();
			while (axXen.LastError == 0)
			{
				Console.WriteLine("\r\nPerformance counter values for VM {0}:", strVM);
				// The counter cursor restarts for each VM.
				nIterate = axXen.GetFirstCounterID();
				while (axXen.LastError == 0)
				{
					strCounter = axXen.GetCounterDescription(nIterate);
					strContext = axXen.IsContextAllowed(nIterate) ? "0" : "1";
					Console.WriteLine("   {0}: {1} {2}", strCounter, axXen.GetPerfData(strVM, nIterate, strContext), axXen.GetCounterUnits(nIterate));
					nIterate = axXen.GetNextCounterID();
				}

				// Next VM
				strVM = axXen.GetNextVirtualMachine();
			}

			// Disconnect
			axXen.Disconnect();

			// Shutdown
			axXen.Shutdown();
			Console.WriteLine("\nReady.");
			// Keeps the console open five seconds before exit.
			Thread.Sleep(5000);
		}

		/// <summary>
		/// Re-prompts on blank lines only when no default is given and empty input is not allowed.
		/// Null input (end of stream) stops the loop and returns the default, so every caller here
		/// can get "".
		/// </summary>
		private static String ReadInput(String strTitle, String strDefaultValue, Boolean bAllowEmpty)
		{
			String strInput;
			String strValue = "";

			if (strDefaultValue == "")
				Console.WriteLine("{0}:", strTitle);
			else
				Console.WriteLine("{0}, leave blank to use: {1}", strTitle, strDefaultValue);
			do
			{
				Console.Write("  > ");
				strInput = Console.ReadLine();
				if (strInput == null)
					break;
				if (strInput.Length > 0)
					strValue = strInput;
			} while (strValue == "" && (bAllowEmpty == false && strDefaultValue == ""));
			if (strValue == "")
				return strDefaultValue;
			else
				return strValue;
		}

		private static String GetBoolDisplay(Boolean bValue)
		{
			String strValue = (bValue == true ? "true" : "false");
			return strValue;
		}

		private static String GetPortDisplay(Int32 nPort)
		{
			// A port of 0 shows as "default".
			String strValue = (nPort == 0 ? "default" : nPort.ToString());
			return strValue;
		}
	}
}
