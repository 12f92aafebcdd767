/*
 * Drives the icmp and traceroute pages with the loopback address or an unresolvable name. Each
 * test opens its own page, types the host and options, and clicks once. It then checks the result
 * code and the reply or route text, covering one success and one input error per page.
 */
namespace CSharpTests;

// Pings and traces go to this machine's loopback only; ICMP needs root (a raw socket).
public class IcmpTests
{
    [Fact]
    public void PingPageShowsTheReplyWithTheRepliesTtl()
    {
        var page = WebPage.Open("001_AxNetworkCSharp", "icmp.aspx");
        page.Set("ctlHost", "127.0.0.1");
        // The TTL is set to a value unlikely to be the machine's default, so the check below can
        // tell the reply's TTL from the request's.
        page.Set("ctlTtl", "200");
        page.Click("ctlPing");
        Assert.Equal("0: Success", page["ctlResult"]);
        // The reply's TTL is the one this machine sends with, not the request's.
        var ttl = File.ReadAllText("/proc/sys/net/ipv4/ip_default_ttl").Trim();
        Assert.Matches(@"^Reply from 127\.0\.0\.1: time=\d+ms TTL=" + ttl + "$", page["ctlReply"]);
    }

    [Fact]
    public void PingPageShowsTheErrorAndNoReplyForAnUnknownHost()
    {
        var page = WebPage.Open("001_AxNetworkCSharp", "icmp.aspx");
        page.Set("ctlHost", "nothing-here.invalid");
        page.Click("ctlPing");
        Assert.Equal("1501: Host name could not be resolved to an IPv4 address", page["ctlResult"]);
        Assert.Equal("", page["ctlReply"]);
    }

    [Fact]
    public void TraceRoutePageShowsEachHopWithItsName()
    {
        var page = WebPage.Open("001_AxNetworkCSharp", "traceroute.aspx");
        page.Set("ctlHost", "127.0.0.1");
        // Name resolution is switched on, so the hop line carries the localhost name in brackets.
        page.Set("ctlResolveHostname", "True");
        page.Click("ctlTraceRoute");
        Assert.Equal("0: Success", page["ctlResult"]);
        // A trace to loopback has a single hop, so the whole field must match one line.
        Assert.Matches(@"^#1, IP: 127\.0\.0\.1 \[ localhost \], Time: \d+ms\.\s*$", page["ctlRoute"]);
    }

    [Fact]
    public void TraceRoutePageRefusesMaxHopsThatAreNotANumber()
    {
        var page = WebPage.Open("001_AxNetworkCSharp", "traceroute.aspx");
        page.Set("ctlHost", "127.0.0.1");
        page.Set("ctlMaxHops", "ten");
        page.Click("ctlTraceRoute");
        // The page rejects the non-numeric field with -1 before tracing, and it shows no route.
        Assert.Equal("-1: Max Hops must be numeric.", page["ctlResult"]);
        Assert.Equal("", page["ctlRoute"]);
    }
}
