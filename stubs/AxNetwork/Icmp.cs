// Small working replacement of the outside AxNetwork network component, which cant be had:
// written from its callers in this repository.
namespace AxNetwork
{
    public class Icmp : Component
    {
        public int Ttl { get; set; } = 128;
        public int LastDuration { get; private set; }
        public int LastTtl { get; private set; }

        public void Ping(string host, int timeout) { NotYet("Ping"); }
    }

    public class IcmpClass : Icmp { }

    public class TraceHop
    {
        public int Hop { get; set; }
        public string IP { get; set; } = "";
        public int ResponseTime { get; set; }
        public string Host { get; set; } = "";
    }

    public class TraceRoute : Component
    {
        public int MaxHops { get; set; } = 30;
        public bool ResolveHostName { get; set; }

        public object FindFirstHop(string host) { return NotYet<object>("FindFirstHop", null); }
        public object FindNextHop() { return NotYet<object>("FindNextHop", null); }
    }

    public class TraceRouteClass : TraceRoute { }
}
