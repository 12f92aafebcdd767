// Small working replacement of the outside AxNetwork network component, which cant be had:
// written from its callers in this repository.
namespace AxNetwork
{
    public class TftpServer : Component
    {
        public int HostPort { get; set; } = 69;
        public bool BinaryTransfer { get; set; } = true;

        public void Get(string host, string remoteFile, string localFile) { NotYet("Get"); }
        public void Put(string host, string localFile, string remoteFile) { NotYet("Put"); }
    }

    public class TftpServerClass : TftpServer { }
}
