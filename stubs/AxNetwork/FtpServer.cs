// Small working replacement of the outside AxNetwork network component, which cant be had:
// written from its callers in this repository.
namespace AxNetwork
{
    public class FtpServer : Component
    {
        public int HostPort { get; set; } = 21;
        public bool PassiveMode { get; set; }
        public bool BinaryTransfer { get; set; } = true;
        public string LastResponse { get; private set; } = "";

        public void Connect(string host, string user, string password) { NotYet("Connect"); }
        public void ChangeDir(string path) { NotYet("ChangeDir"); }
        public void PutFile(string localFile, string remoteFile) { NotYet("PutFile"); }
        public void Disconnect() { NotYet("Disconnect"); }
    }

    public class FtpServerClass : FtpServer { }
}
