// Small working replacement of the outside AxNetwork network component, which can't be had:
// written from its callers in this repository. It hands the SSH work on to SSH.NET.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net.Sockets;
using Renci.SshNet;
using Renci.SshNet.Common;

namespace AxNetwork
{
    /// <summary>The errors that Ssh, Scp and SFtp share, and how SSH.NET's exceptions map to them.</summary>
    static class SshErrors
    {
        public const int ERR_CONNECT = 1700;
        public const int ERR_AUTH = 1701;
        public const int ERR_TIMEOUT = 1702;
        public const int ERR_HOSTKEY = 1703;
        public const int ERR_KEYFILE = 1704;
        public const int ERR_PROTOCOL = 1705;
        public const int ERR_NOSESSION = 1706;
        public const int ERR_EXITSTATUS = 1707;
        public const int ERR_LOCALFILE = 1708;
        public const int ERR_COPY = 1709;
        public const int ERR_NOTFOUND = 1710;
        public const int ERR_DENIED = 1711;

        public static readonly object[] Texts =
        {
            ERR_CONNECT, "Could not connect to the remote host",
            ERR_AUTH, "Authentication failed: wrong user name, password or key",
            ERR_TIMEOUT, "The operation timed out",
            ERR_HOSTKEY, "The remote host key was not accepted",
            ERR_KEYFILE, "The private key file could not be read",
            ERR_PROTOCOL, "SSH protocol error",
            ERR_NOSESSION, "No session is open",
            ERR_EXITSTATUS, "The command ended with a nonzero exit status",
            ERR_LOCALFILE, "The local file could not be read or written",
            ERR_COPY, "The server refused the copy (see ProtocolError)",
            ERR_NOTFOUND, "The remote file does not exist",
            ERR_DENIED, "Permission denied on the remote file",
        };

        /// <summary>The error of an exception; an argument exception is the host's or port's while connecting, else a local file's.</summary>
        public static int Of(Exception e, bool hostKeyRefused, bool connecting)
        {
            if (hostKeyRefused) return ERR_HOSTKEY;
            if (e is ArgumentException) return connecting ? ERR_CONNECT : ERR_LOCALFILE;
            if (e is SshAuthenticationException) return ERR_AUTH;
            if (e is SshOperationTimeoutException || e is TimeoutException) return ERR_TIMEOUT;
            if (e is ScpException) return ERR_COPY;
            if (e is SftpPathNotFoundException) return ERR_NOTFOUND;
            if (e is SftpPermissionDeniedException) return ERR_DENIED;
            if (e is SocketException) return ERR_CONNECT;
            if (e is IOException || e is UnauthorizedAccessException) return ERR_LOCALFILE;
            return ERR_PROTOCOL;
        }

        public static ConnectionInfo Connection(string host, int port, string user, string password, params PrivateKeyFile[] keys)
        {
            var methods = new List<AuthenticationMethod>();
            if (keys.Length > 0) methods.Add(new PrivateKeyAuthenticationMethod(user, keys));
            if (password != "" || methods.Count == 0) methods.Add(new PasswordAuthenticationMethod(user, password));
            return new ConnectionInfo(host, port, user, methods.ToArray());
        }
    }

    public class Ssh : Component
    {
        public string Host { get; set; } = "";
        public int Port { get; set; } = 22;
        public string UserName { get; set; } = "";
        public string Password { get; set; } = "";
        public string PrivateKeyFile { get; set; } = "";
        public int ConnectTimeout { get; set; } = 5000;
        public int CommandTimeout { get; set; } = 5000;
        public string Command { get; set; } = "";
        public string StdOut { get; private set; } = "";
        public string StdErr { get; private set; } = "";

        SshClient client;

        public Ssh() { AddErrors(SshErrors.Texts); }

        public void OpenSession()
        {
            CloseSession();
            PrivateKeyFile[] keys;
            try { keys = PrivateKeyFile == "" ? new PrivateKeyFile[0] : new[] { new PrivateKeyFile(PrivateKeyFile) }; }
            catch (Exception) { Done("OpenSession", SshErrors.ERR_KEYFILE); return; }
            try
            {
                var info = SshErrors.Connection(Host, Port, UserName, Password, keys);
                info.Timeout = TimeSpan.FromMilliseconds(ConnectTimeout);
                client = new SshClient(info);
                client.Connect();
            }
            catch (Exception e)
            {
                CloseSession();
                Done("OpenSession", SshErrors.Of(e, false, true));
                return;
            }
            Done("OpenSession", 0);
        }

        public void ExecuteCommand()
        {
            StdOut = StdErr = "";
            if (client == null) { Done("ExecuteCommand", SshErrors.ERR_NOSESSION); return; }
            try
            {
                using (var command = client.CreateCommand(Command))
                {
                    command.CommandTimeout = TimeSpan.FromMilliseconds(CommandTimeout);
                    StdOut = command.Execute();
                    StdErr = command.Error;
                    Done("ExecuteCommand", command.ExitStatus == 0 ? 0 : SshErrors.ERR_EXITSTATUS);
                }
            }
            catch (Exception e) { Done("ExecuteCommand", SshErrors.Of(e, false, false)); }
        }

        public void CloseSession()
        {
            if (client == null) return;
            client.Dispose();
            client = null;
        }
    }

    public class SshClass : Ssh { }

    public class Scp : Component
    {
        public string Host { get; set; } = "";
        public int Port { get; set; } = 22;
        public string UserName { get; set; } = "";
        public string Password { get; set; } = "";
        public bool AcceptHostKey { get; set; }
        public string ProtocolError { get; private set; } = "";

        public Scp() { AddErrors(SshErrors.Texts); }

        public override void Clear()
        {
            base.Clear();
            ProtocolError = "";
        }

        public void CopyToLocal(string remoteFile, string localFile)
        {
            Copy("CopyToLocal", client =>
            {
                using (var file = new MemoryStream())
                {
                    client.Download(remoteFile, file);
                    File.WriteAllBytes(localFile, file.ToArray());
                }
            });
        }

        public void CopyToRemote(string localFile, string remoteFile)
        {
            Copy("CopyToRemote", client =>
            {
                using (var file = File.OpenRead(localFile))
                    client.Upload(file, remoteFile);
            });
        }

        void Copy(string call, Action<ScpClient> copy)
        {
            ProtocolError = "";
            bool refused = false, connected = false;
            try
            {
                using (var client = new ScpClient(SshErrors.Connection(Host, Port, UserName, Password)))
                {
                    client.HostKeyReceived += (s, e) => { e.CanTrust = AcceptHostKey; refused = !AcceptHostKey; };
                    client.Connect();
                    connected = true;
                    copy(client);
                }
            }
            catch (Exception e)
            {
                if (e is ScpException) ProtocolError = e.Message;
                Done(call, SshErrors.Of(e, refused, !connected));
                return;
            }
            Done(call, 0);
        }
    }

    public class ScpClass : Scp { }

    public class SFtp : Component
    {
        public string Host { get; set; } = "";
        public int Port { get; set; } = 22;
        public string UserName { get; set; } = "";
        public string Password { get; set; } = "";
        public bool AcceptHostKey { get; set; }

        SftpClient client;

        public SFtp() { AddErrors(SshErrors.Texts); }

        public void Connect()
        {
            Disconnect();
            bool refused = false;
            try
            {
                client = new SftpClient(SshErrors.Connection(Host, Port, UserName, Password));
                client.HostKeyReceived += (s, e) => { e.CanTrust = AcceptHostKey; refused = !AcceptHostKey; };
                client.Connect();
            }
            catch (Exception e)
            {
                Disconnect();
                Done("Connect", SshErrors.Of(e, refused, true));
                return;
            }
            Done("Connect", 0);
        }

        public void GetFile(string remoteFile, string localFile)
        {
            Transfer("GetFile", () =>
            {
                using (var file = new MemoryStream())
                {
                    client.DownloadFile(remoteFile, file);
                    File.WriteAllBytes(localFile, file.ToArray());
                }
            });
        }

        public void PutFile(string localFile, string remoteFile)
        {
            Transfer("PutFile", () =>
            {
                using (var file = File.OpenRead(localFile))
                    client.UploadFile(file, remoteFile);
            });
        }

        void Transfer(string call, Action transfer)
        {
            if (client == null) { Done(call, SshErrors.ERR_NOSESSION); return; }
            try { transfer(); }
            catch (Exception e) { Done(call, SshErrors.Of(e, false, false)); return; }
            Done(call, 0);
        }

        public void Disconnect()
        {
            if (client == null) return;
            client.Dispose();
            client = null;
        }
    }

    public class SFtpClass : SFtp { }
}
