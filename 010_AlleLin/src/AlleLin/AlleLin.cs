using System;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Threading;
using AxNetwork;
using Microsoft.VisualBasic.ApplicationServices;
using Microsoft.VisualBasic.Devices;

namespace AlleLin.My
{
	[EditorBrowsable(EditorBrowsableState.Never)]
	[GeneratedCode("MyTemplate", "8.0.0.0")]
	internal class MyApplication : ConsoleApplicationBase
	{
		[DebuggerNonUserCode]
		public MyApplication()
		{
		}
	}

	[EditorBrowsable(EditorBrowsableState.Never)]
	[GeneratedCode("MyTemplate", "8.0.0.0")]
	internal class MyComputer : Computer
	{
		[DebuggerHidden]
		[EditorBrowsable(EditorBrowsableState.Never)]
		public MyComputer()
		{
		}
	}
}

namespace AlleLin
{
	internal sealed class WelronexVERDE
	{
		[STAThread]
		public static void Main()
		{
			VERDE verde = new VERDEClass();
			Console.WriteLine("ActiveXperts Network Component {0}\nBuild: {1}\nModule: {2}\nLicense Status: {3}\nLicense Key: {4}\n", verde.Version, verde.Build, verde.Module, verde.LicenseStatus, verde.LicenseKey);
			verde.LogFile = Path.GetTempPath() + "VERDE.log";
			Console.WriteLine("Log file used: {0}\n", verde.LogFile);
			verde.Server = ReadInput("Enter name or IP address of the VERDE machine", "", bAllowEmpty: false);
			verde.ServerAccount = ReadInput("Enter user name to logon to VERDE machine", "mcadmin1", bAllowEmpty: false);
			verde.ServerPassword = ReadInput("Enter password to logon to VERDE machine", "", bAllowEmpty: false);
			Console.WriteLine("ServerUseSSL: " + GetBoolDisplay(verde.ServerUseSSL));
			Console.WriteLine("ServerPort: " + GetPortDisplay(verde.ServerPort));
			verde.Initialize();
			Console.WriteLine("Initialize, result: {0}: ({1})", verde.LastError.ToString(), verde.GetErrorDescription(verde.LastError));
			if (verde.LastError != 0)
			{
				return;
			}
			verde.Connect();
			Console.WriteLine("Connect, result: {0}: ({1})", verde.LastError.ToString(), verde.GetErrorDescription(verde.LastError));
			if (verde.LastError != 0)
			{
				return;
			}
			Console.WriteLine("\r\nPerformance counter values for VERDE host: {0}", verde.Server);
			int counterId = verde.GetFirstCounterID();
			while (verde.LastError == 0)
			{
				string counterDescription = verde.GetCounterDescription(counterId);
				string bstrContextSensitive = (verde.IsContextAllowed(counterId) ? "0" : "1");
				Console.WriteLine("   {0}: {1} {2}", counterDescription, verde.GetPerfData("", counterId, bstrContextSensitive), verde.GetCounterUnits(counterId));
				counterId = verde.GetNextCounterID();
			}
			string imageName = verde.GetFirstImage();
			while (verde.LastError == 0)
			{
				Console.WriteLine("\r\nPerformance counter values for VM {0}: ", imageName);
				counterId = verde.GetFirstCounterID();
				while (verde.LastError == 0)
				{
					string counterDescription = verde.GetCounterDescription(counterId);
					string bstrContextSensitive = (verde.IsContextAllowed(counterId) ? "0" : "1");
					Console.WriteLine("   {0}: {1} {2}", counterDescription, verde.GetPerfData(imageName, counterId, bstrContextSensitive), verde.GetCounterUnits(counterId));
					counterId = verde.GetNextCounterID();
				}
				imageName = verde.GetNextImage();
			}
			verde.Disconnect();
			verde.Shutdown();
			Console.WriteLine("\nReady.");
			Thread.Sleep(5000);
		}

		private static string ReadInput(string strTitle, string strDefaultValue, bool bAllowEmpty)
		{
			string result = "";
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
				string text = Console.ReadLine();
				if (text == null)
					break;
				if (text.Length > 0)
				{
					result = text;
				}
			}
			while (result == "" && (!bAllowEmpty && strDefaultValue == ""));
			if (result == "")
			{
				return strDefaultValue;
			}
			return result;
		}

		private static string GetBoolDisplay(bool bValue)
		{
			if (bValue)
			{
				return "True";
			}
			return "False";
		}

		private static string GetPortDisplay(int nPort)
		{
			if (nPort == 0)
			{
				return "default";
			}
			return nPort.ToString();
		}
	}
}
