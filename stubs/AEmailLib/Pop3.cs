// Small working replacement of the outside AEmailLib e-mail toolkit, which cant be had:
// written from its callers in this repository.
using System;
using System.IO;

namespace AEmailLib
{
    public class EMailConstants { }

    public class EMailConstantsClass : EMailConstants { }

    public class EMailMessage
    {
        public string ID { get; set; } = "";
        public string FromAddress { get; set; } = "";
        public string FromName { get; set; } = "";
        public string ToAddress { get; set; } = "";
        public string Subject { get; set; } = "";
        public string Date { get; set; } = "";
    }

    public class Pop3
    {
        public const int ERR_NOT_YET = 1;

        public string Version { get { return "1.0"; } }
        public string Build { get { return "1.0.0"; } }
        public string Module { get { return "AEmailLib.Pop3 (replacement)"; } }
        public string LicenseStatus { get { return "No license registered"; } }
        public string LicenseKey { get { return ""; } }
        public string LogFile { get; set; }
        public int LastError { get; private set; }

        public string GetErrorDescription(int code)
        {
            switch (code)
            {
                case 0: return "Success";
                case ERR_NOT_YET: return "This function is not there yet in this replacement";
                default: return "Unknown error " + code;
            }
        }

        public void Clear() { LastError = 0; }
        public void Sleep(int ms) { System.Threading.Thread.Sleep(ms); }

        public void SetSecure(int port) { Done("SetSecure", ERR_NOT_YET); }
        public void Connect(string host, string account, string password) { Done("Connect", ERR_NOT_YET); }
        public int CountMessages() { Done("CountMessages", ERR_NOT_YET); return 0; }
        public EMailMessage GetEmailHeader(int n) { Done("GetEmailHeader", ERR_NOT_YET); return null; }
        public void Disconnect() { Done("Disconnect", 0); }

        void Done(string call, int error)
        {
            LastError = error;
            if (string.IsNullOrEmpty(LogFile))
                return;
            try
            {
                File.AppendAllText(LogFile, string.Format("{0:yyyy-MM-dd HH:mm:ss} Pop3.{1}: {2} ({3}){4}",
                    DateTime.Now, call, error, GetErrorDescription(error), Environment.NewLine));
            }
            catch (IOException) { }
            catch (UnauthorizedAccessException) { }
        }
    }

    public class Pop3Class : Pop3 { }
}
