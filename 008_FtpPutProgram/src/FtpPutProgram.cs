/*
 * Uploads one local file to an FTP server through an interactive console session, using the COM
 * network component. Main asks for the host, login and password through ReadInput, connects in
 * binary mode, changes to a chosen directory and uploads the file under its bare name. After each
 * call it prints LastError and that error's description. Each step runs only if LastError is zero
 * after the one before, and Disconnect runs whenever Connect succeeded, even if ChangeDir failed.
 */
namespace FtpPutProgram {
    using System;
    using System.IO;
    using System.Threading;
    
    
    internal static class FtpPutProgram {
        
        [System.STAThreadAttribute()]
        public static void Main() {
            AxNetwork.FtpServer ftpServer = new AxNetwork.FtpServerClass();
            string strHost = "";
            string strPassword = "";
            string strPath = "";
            string strLocalFilename = "";
            string strRemoteFilename = "";
            string strUsername = "";
            System.Console.WriteLine("ActiveXperts Network Component {0}\nBuild: {1}\nModule: {2}\nLicense Status: {3}\nLicense Key: {4}\n", ftpServer.Version, ftpServer.Build, ftpServer.Module, ftpServer.LicenseStatus, ftpServer.LicenseKey);
            // GetTempPath ends with a directory separator, so plain concatenation puts Ftp.log
            // inside the temp folder.
            ftpServer.LogFile = Path.GetTempPath() + "Ftp.log";
            System.Console.WriteLine("Log file used: {0}\n", ftpServer.LogFile);
            strHost = ReadInput("Enter FTP hostname", "", false);
            System.Console.WriteLine("Host: {0}", strHost);
            strUsername = ReadInput("Enter Login", "", false);
            System.Console.WriteLine("Login: {0}", strUsername);
            strPassword = ReadInput("Enter Password (optional)", "", true);
            System.Console.WriteLine("Password: {0}", strPassword);
            // Binary mode sends the file's bytes unchanged instead of applying text-mode
            // line-ending conversion.
            ftpServer.BinaryTransfer = true;
            ftpServer.Connect(strHost, strUsername, strPassword);
            System.Console.WriteLine("Connect, result: {0}: ({1})", ftpServer.LastError.ToString(), ftpServer.GetErrorDescription(ftpServer.LastError));
            if (ftpServer.LastError == 0) {
                strPath = ReadInput("Enter Path on FTP server", "", false);
                System.Console.WriteLine("Path: {0}", strPath);
                ftpServer.ChangeDir(strPath);
                System.Console.WriteLine("ChangeDir, result: {0}: ({1})", ftpServer.LastError.ToString(), ftpServer.GetErrorDescription(ftpServer.LastError));
                if (ftpServer.LastError == 0) {
                    strLocalFilename = ReadInput("Upload local file to current FTP directory", "", false);
                    System.Console.WriteLine("Local Filename: {0}", strLocalFilename);
                    // The remote name is the text after the last backslash, so
                    // "C:\data\report.txt" becomes "report.txt"; a name with no backslash is used
                    // as it is, and forward slashes are not split.
                    if (strLocalFilename.Contains("\\")) {
                        strRemoteFilename = strLocalFilename.Substring(strLocalFilename.LastIndexOf("\\") + 1);
                    }
                    else {
                        strRemoteFilename = strLocalFilename;
                    }
                    System.Console.WriteLine("Remote Filename: {0}", strRemoteFilename);
                    ftpServer.PutFile(strLocalFilename, strRemoteFilename);
                    System.Console.WriteLine("PutFile, result: {0}: ({1})", ftpServer.LastError.ToString(), ftpServer.GetErrorDescription(ftpServer.LastError));
                }
                ftpServer.Disconnect();
                System.Console.WriteLine("Disconnect, result: {0}: ({1})", ftpServer.LastError.ToString(), ftpServer.GetErrorDescription(ftpServer.LastError));
            }
            System.Console.WriteLine("Ready.");
            // Waits five seconds before Main returns and the process ends.
            Thread.Sleep(5000);
        }
        
        /// <summary>
        /// Repeats the prompt while no non-empty line has been read, empty input is not allowed and
        /// there is no default. It returns the last non-empty line, or else strDefaultValue.
        /// </summary>
        private static string ReadInput(string strTitle, string strDefaultValue, bool bAllowEmpty) {
            string strInput;
            string strBuffer = "";
            if (strDefaultValue == "") {
                System.Console.WriteLine("{0}:", strTitle);
            }
            else {
                System.Console.WriteLine("{0}, leave blank to use: {1}", strTitle, strDefaultValue);
            }
            do {
                System.Console.Write("  > ");
                strInput = System.Console.ReadLine();
                // ReadLine returns null at end of input; breaking here returns the default even
                // when empty input is not allowed.
                if (strInput == null)
                    break;
                if (strInput.Length > 0) {
                    strBuffer = strInput;
                }
            }
            while (strBuffer == ""
                        && bAllowEmpty == false
                        && strDefaultValue == "");
            if (strBuffer == "") {
                return strDefaultValue;
            }
            else {
                return strBuffer;
            }
        }
    }
}
