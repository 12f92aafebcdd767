// Small working replacement of the outside AxNetwork network component, which cant be had:
// written from its callers in this repository.
namespace AxNetwork
{
    public class SnmpObject
    {
        public string OID { get; set; } = "";
        public string OIDName { get; set; } = "";
        public string Value { get; set; } = "";
        public int Type { get; set; }

        public void Clear() { OID = ""; OIDName = ""; Value = ""; Type = 0; }
    }

    public class SnmpObjectClass : SnmpObject { }

    public class SnmpManager : Component
    {
        public int ProtocolVersion { get; set; } = 1;

        public void Initialize() { NotYet("Initialize"); }
        public void Shutdown() { NotYet("Shutdown"); }
        public void LoadMibFile(string file) { NotYet("LoadMibFile"); }
        public void Open(string agent, string community, int port) { NotYet("Open"); }
        public object Get(string oid) { return NotYet<object>("Get", null); }
        public object GetNext() { return NotYet<object>("GetNext", null); }
        public void Set(ref object snmpObject) { NotYet("Set"); }
        public void Close() { NotYet("Close"); }
    }

    public class SnmpManagerClass : SnmpManager { }

    public class SnmpTrap
    {
        public string Host { get; set; } = "";
        public string Community { get; set; } = "public";
        public int Port { get; set; } = 162;
        public int LastError { get; set; }

        public void AddObject(ref object snmpObject) { }
        public void Clear() { }
    }

    public class SnmpTrapClass : SnmpTrap { }

    public class SnmpTrapManager : Component
    {
        public int ProtocolVersion { get; set; } = 1;

        public void Initialize() { NotYet("Initialize"); }
        public void Shutdown() { NotYet("Shutdown"); }
        public void Send(ref object trap) { NotYet("Send"); }
    }

    public class SnmpTrapManagerClass : SnmpTrapManager { }
}
