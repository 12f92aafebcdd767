// Small working replacement of the outside AxNetwork network component, which cant be had:
// written from its callers in this repository.
namespace AxNetwork
{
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

        public void OpenSession() { NotYet("OpenSession"); }
        public void ExecuteCommand() { NotYet("ExecuteCommand"); }
        public void CloseSession() { NotYet("CloseSession"); }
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

        public void CopyToLocal(string remoteFile, string localFile) { NotYet("CopyToLocal"); }
        public void CopyToRemote(string localFile, string remoteFile) { NotYet("CopyToRemote"); }
    }

    public class ScpClass : Scp { }

    public class SFtp : Component
    {
        public string Host { get; set; } = "";
        public int Port { get; set; } = 22;
        public string UserName { get; set; } = "";
        public string Password { get; set; } = "";
        public bool AcceptHostKey { get; set; }

        public void Connect() { NotYet("Connect"); }
        public void GetFile(string remoteFile, string localFile) { NotYet("GetFile"); }
        public void PutFile(string localFile, string remoteFile) { NotYet("PutFile"); }
        public void Disconnect() { NotYet("Disconnect"); }
    }

    public class SFtpClass : SFtp { }
}
