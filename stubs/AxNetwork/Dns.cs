// Small working replacement of the outside AxNetwork network component, which cant be had:
// written from its callers in this repository.
namespace AxNetwork
{
    public class DnsRecord
    {
        public int Type { get; set; }
        public string Name { get; set; } = "";
        public string Address { get; set; } = "";
        public int Preference { get; set; }
        public string MailExchange { get; set; } = "";
        public string NameServer { get; set; } = "";
        public string MailBox { get; set; } = "";
        public long SerialNumber { get; set; }
        public int RefreshInterval { get; set; }
        public int RetryInterval { get; set; }
        public int ExpirationLimit { get; set; }
        public int MinimumTTL { get; set; }
        public int Ttl { get; set; }
    }

    public class DnsServer : Component
    {
        public string Server { get; set; } = "";

        public void Lookup(string host, int type) { NotYet("Lookup"); }
        public object GetFirstRecord() { return NotYet<object>("GetFirstRecord", null); }
        public object GetNextRecord() { return NotYet<object>("GetNextRecord", null); }
    }

    public class DnsServerClass : DnsServer { }
}
