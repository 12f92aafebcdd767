/*
 * Each test drives the C# dns page through Lookup and checks the result code and the record text
 * the page shows. xUnit builds a new instance for every test, so the constructor starts the DNS
 * server and maps the name-server host before each test.
 */
namespace CSharpTests;

// Debian's bind9 on 127.0.0.1:53 serves sample.example and 0.0.127.in-addr.arpa (tests/servers.d/bind9.sh).
public class DnsTests
{
    public DnsTests()
    {
        Servers.Start("bind9");
        Servers.MapHosts("ns1.provider.example");
    }

    /// <summary>
    /// The page's preset DNS server is checked before the host is typed, so a test fails early if
    /// that default changes. The page is returned after the lookup's postback.
    /// </summary>
    static WebPage Lookup(string host)
    {
        var page = WebPage.Open("001_AxNetworkCSharp", "dns.aspx");
        Assert.Equal("ns1.provider.example", page["ctlDnsServer"]);
        page.Set("ctlHost", host);
        page.Click("ctlLookup");
        return page;
    }

    [Fact]
    public void PageListsEveryRecordOfTheZoneApex()
    {
        var page = Lookup("sample.example");
        Assert.Equal("0: Success", page["ctlResult"]);
        // Windows line endings are turned into \n so the multi-line expectations below match
        // whichever line ending the page writes.
        var records = page["ctlQueryResults"].Replace("\r\n", "\n");
        Assert.Contains("Type             : SOA\nName             : sample.example\nName Server      : ns1.sample.example\n"
            + "MailBox          : hostmaster.sample.example\nSerial           : 2024061501\nRefresh          : 7200\n"
            + "Retry Interval   : 900\nExpiration Limit : 1209600\nMinimum TTL      : 300\nTTL              : 3600\n", records);
        Assert.Contains("Type             : NS\nName             : sample.example\nName Server      : ns1.sample.example\n", records);
        Assert.Contains("Type             : MX\nName             : sample.example\nPreference       : 10\nMail Exchange    : mail.sample.example\n", records);
        Assert.Contains("Type             : A\nName             : sample.example\nIPv4 Address     : 127.0.0.10\nTTL              : 3600\n", records);
        // For the IPv6 record only the address line is checked, so its name and TTL lines are free
        // to vary.
        Assert.Contains("IPv6 Address     : 2001:db8::10\n", records);
    }

    [Fact]
    public void PageShowsTheCodeAndNoRecordsForANameTheZoneLacksOrAServerDoesNotServe()
    {
        var missing = Lookup("nothing-here.sample.example");
        Assert.Equal("1302: Name not found (NXDOMAIN)", missing["ctlResult"]);
        Assert.Equal("", missing["ctlQueryResults"]);

        // The server refuses a name outside the zones it serves, which gives a different code from
        // NXDOMAIN.
        var refused = Lookup("elsewhere.example");
        Assert.Equal("1303: The DNS server refused the query", refused["ctlResult"]);
        Assert.Equal("", refused["ctlQueryResults"]);
    }
}
