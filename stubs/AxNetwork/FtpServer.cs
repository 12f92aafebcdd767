// Small working replacement of the outside AxNetwork network component, which can't be had:
// written from its callers in this repository. FtpServer hands the protocol on to FluentFTP.
using System;
using System.IO;
using System.Linq;
using System.Net;
using FluentFTP;
using FluentFTP.Exceptions;

namespace AxNetwork
{
    public class FtpServer : Component
    {
        public const int ERR_FTP_CONNECT = 1201;
        public const int ERR_FTP_LOGON = 1202;
        public const int ERR_FTP_NOT_CONNECTED = 1203;
        public const int ERR_FTP_CHANGEDIR = 1204;
        public const int ERR_FTP_NO_LOCAL_FILE = 1205;
        public const int ERR_FTP_PUT = 1206;

        FtpClient client;

        public FtpServer()
        {
            AddErrors(ERR_FTP_CONNECT, "Could not connect to the FTP server",
                ERR_FTP_LOGON, "The FTP server rejected the login or password",
                ERR_FTP_NOT_CONNECTED, "Not connected to an FTP server",
                ERR_FTP_CHANGEDIR, "The FTP server could not change to that directory",
                ERR_FTP_NO_LOCAL_FILE, "The local file does not exist",
                ERR_FTP_PUT, "The FTP server did not store the file");
        }

        public int HostPort { get; set; } = 21;
        public bool PassiveMode { get; set; }
        public bool BinaryTransfer { get; set; } = true;
        public string LastResponse { get; private set; } = "";

        public override void Clear()
        {
            base.Clear();
            LastResponse = "";
        }

        public void Connect(string host, string user, string password)
        {
            if (client != null)
                Disconnect();
            client = new FtpClient();
            try
            {
                client.Host = host;
                client.Port = HostPort;
                client.Credentials = new NetworkCredential(user, password);
                client.Config.DataConnectionType = PassiveMode ? FtpDataConnectionType.AutoPassive : FtpDataConnectionType.AutoActive;
                client.Config.UploadDataType = BinaryTransfer ? FtpDataType.Binary : FtpDataType.ASCII;
                client.Connect();
                // FluentFTP asks for features after the logon: show the logon's own reply.
                LastResponse = Text(Reply("PASS", "USER"));
                Done("Connect", 0);
            }
            catch (FtpAuthenticationException)
            {
                LastResponse = Text(client.LastReply);
                Close("Connect", ERR_FTP_LOGON);
            }
            catch (Exception e)
            {
                LastResponse = e.Message;
                Close("Connect", ERR_FTP_CONNECT);
            }
        }

        public void ChangeDir(string path)
        {
            if (!Connected("ChangeDir"))
                return;
            try
            {
                client.SetWorkingDirectory(path);
                LastResponse = Text(Reply("CWD"));
                Done("ChangeDir", 0);
            }
            catch (Exception e)
            {
                Failed("ChangeDir", ERR_FTP_CHANGEDIR, e);
            }
        }

        public void PutFile(string localFile, string remoteFile)
        {
            if (!Connected("PutFile"))
                return;
            if (!File.Exists(localFile))
            {
                Done("PutFile", ERR_FTP_NO_LOCAL_FILE);
                return;
            }
            try
            {
                FtpStatus status = client.UploadFile(localFile, remoteFile);
                LastResponse = Text(client.LastReply);
                Done("PutFile", status == FtpStatus.Success ? 0 : ERR_FTP_PUT);
            }
            catch (Exception e)
            {
                Failed("PutFile", ERR_FTP_PUT, e);
            }
        }

        public void Disconnect()
        {
            if (!Connected("Disconnect"))
                return;
            try
            {
                client.Disconnect();
                LastResponse = Text(client.LastReply);
            }
            catch (Exception e)
            {
                LastResponse = e.Message;
            }
            Close("Disconnect", 0);
        }

        /// <summary>The newest reply to one of these commands (FluentFTP may send others after it), else the last reply.</summary>
        FtpReply Reply(params string[] commands)
        {
            FtpReply reply = client.LastReplies.FirstOrDefault(r => r.Command != null && commands.Any(r.Command.StartsWith));
            return reply.Code != null ? reply : client.LastReply;
        }

        static string Text(FtpReply reply)
        {
            return (reply.Code + " " + reply.Message).Trim();
        }

        bool Connected(string call)
        {
            if (client != null && client.IsConnected)
                return true;
            Done(call, ERR_FTP_NOT_CONNECTED);
            return false;
        }

        /// <summary>A command that the server refused: its reply, when there is one, is the last response.</summary>
        void Failed(string call, int error, Exception e)
        {
            bool refused = e is FtpCommandException || e.InnerException is FtpCommandException;
            LastResponse = refused ? Text(client.LastReply) : e.Message;
            Done(call, error);
        }

        void Close(string call, int error)
        {
            client.Dispose();
            client = null;
            Done(call, error);
        }
    }

    public class FtpServerClass : FtpServer { }
}
