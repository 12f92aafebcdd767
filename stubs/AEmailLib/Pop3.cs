// Small working replacement of the outside AEmailLib e-mail toolkit, which can't be had:
// written from its callers in this repository. Pop3 hands the protocol on to MailKit.
using System;
using System.IO;
using System.Linq;
using MailKit;
using MailKit.Net.Pop3;
using MailKit.Security;
using MimeKit;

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
        public const int ERR_CONNECT = 1101;
        public const int ERR_LOGON = 1102;
        public const int ERR_NOT_CONNECTED = 1103;
        public const int ERR_NO_MESSAGE = 1104;
        public const int ERR_PROTOCOL = 1105;

        Pop3Client client;
        int securePort;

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
                case ERR_CONNECT: return "Could not connect to the POP3 server";
                case ERR_LOGON: return "The POP3 server rejected the account or password";
                case ERR_NOT_CONNECTED: return "Not connected to a POP3 server";
                case ERR_NO_MESSAGE: return "No message with that number on the POP3 server";
                case ERR_PROTOCOL: return "The POP3 server gave an unexpected answer or closed the connection";
                default: return "Unknown error " + code;
            }
        }

        public void Clear() { LastError = 0; }
        public void Sleep(int ms) { System.Threading.Thread.Sleep(ms); }

        /// <summary>The next Connect uses TLS from the start, on this port.</summary>
        public void SetSecure(int port)
        {
            securePort = port;
            Done("SetSecure", 0);
        }

        public void Connect(string host, string account, string password)
        {
            if (client != null)
                Disconnect();
            client = new Pop3Client { Timeout = 20000 };
            // The test server, like many small ones, has a self-signed certificate.
            client.ServerCertificateValidationCallback = (sender, certificate, chain, errors) => true;
            try
            {
                if (securePort > 0)
                    client.Connect(host, securePort, SecureSocketOptions.SslOnConnect);
                else
                    client.Connect(host, 110, SecureSocketOptions.None);
            }
            catch (Exception e)
            {
                Fail("Connect", ERR_CONNECT, e);
                return;
            }
            try
            {
                client.Authenticate(account, password);
                Done("Connect", 0);
            }
            catch (AuthenticationException e)
            {
                Fail("Connect", ERR_LOGON, e);
            }
            catch (Exception e)
            {
                Fail("Connect", ERR_PROTOCOL, e);
            }
        }

        public int CountMessages()
        {
            if (!Connected("CountMessages"))
                return 0;
            try
            {
                int count = client.GetMessageCount();
                Done("CountMessages", 0);
                return count;
            }
            catch (Exception e)
            {
                Fail("CountMessages", ERR_PROTOCOL, e);
                return 0;
            }
        }

        /// <summary>The header of message n (from 1), fetched without its body.</summary>
        public EMailMessage GetEmailHeader(int n)
        {
            if (!Connected("GetEmailHeader"))
                return null;
            if (n < 1 || n > client.Count)
            {
                Done("GetEmailHeader", ERR_NO_MESSAGE);
                return null;
            }
            try
            {
                HeaderList headers = client.GetMessageHeaders(n - 1);
                var header = new EMailMessage
                {
                    ID = Value(headers, HeaderId.MessageId),
                    Subject = Value(headers, HeaderId.Subject),
                    Date = Value(headers, HeaderId.Date),
                    ToAddress = string.Join(", ", Addresses(headers, HeaderId.To).Select(m => m.Address)),
                };
                MailboxAddress from = Addresses(headers, HeaderId.From).FirstOrDefault();
                if (from != null)
                {
                    header.FromAddress = from.Address;
                    header.FromName = from.Name ?? "";
                }
                Done("GetEmailHeader", 0);
                return header;
            }
            catch (Exception e)
            {
                Fail("GetEmailHeader", ERR_PROTOCOL, e);
                return null;
            }
        }

        public void Disconnect()
        {
            if (client != null)
            {
                try
                {
                    if (client.IsConnected)
                        client.Disconnect(true);
                }
                catch (Exception) { }
                client.Dispose();
                client = null;
            }
            Done("Disconnect", 0);
        }

        static string Value(HeaderList headers, HeaderId id)
        {
            return (headers[id] ?? "").Trim();
        }

        static MailboxAddress[] Addresses(HeaderList headers, HeaderId id)
        {
            InternetAddressList list;
            return InternetAddressList.TryParse(Value(headers, id), out list) ? list.Mailboxes.ToArray() : new MailboxAddress[0];
        }

        bool Connected(string call)
        {
            if (client != null && client.IsAuthenticated)
                return true;
            Done(call, ERR_NOT_CONNECTED);
            return false;
        }

        void Fail(string call, int error, Exception e)
        {
            Done(call, error);
            Log(call + ": " + e.Message);
        }

        void Done(string call, int error)
        {
            LastError = error;
            Log(string.Format("Pop3.{0}: {1} ({2})", call, error, GetErrorDescription(error)));
        }

        void Log(string text)
        {
            if (string.IsNullOrEmpty(LogFile))
                return;
            try
            {
                File.AppendAllText(LogFile, string.Format("{0:yyyy-MM-dd HH:mm:ss} {1}{2}", DateTime.Now, text, Environment.NewLine));
            }
            catch (IOException) { }
            catch (UnauthorizedAccessException) { }
        }
    }

    public class Pop3Class : Pop3 { }
}
