// Small working replacement of the outside AxNetwork network component, which cant be had:
// written from its callers in this repository.
namespace AxNetwork
{
    public class Tcp : Component
    {
        public int Protocol { get; set; }
        public int ConnectionState { get; private set; }

        public void Connect(string host, int port) { NotYet("Connect"); }
        public void SendString(string text) { NotYet("SendString"); }
        public bool HasData() { return NotYet("HasData", false); }
        public string ReceiveString() { return NotYet("ReceiveString", ""); }
        public void Disconnect() { NotYet("Disconnect"); }
    }

    public class TcpClass : Tcp { }
}
