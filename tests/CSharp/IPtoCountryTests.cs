/*
 * Runs the country look-up demo and the iptocountry page against the GeoIP database. The tests
 * check the printed country name and codes, and the error codes for an address with no country and
 * for a name that does not resolve. The constructor starts the geoip setup and adds the hosts
 * entry only if it is missing, so repeated runs do not duplicate it.
 */
namespace CSharpTests;

// The country comes from Debian's GeoIP database (geoip-database); only look-ups, nothing is sent.
public class IPtoCountryTests
{
    const string Demo = "005_IPtoCountryDemo/src/bin/Debug/IPtoCountryDemo.exe";

    public IPtoCountryTests()
    {
        Servers.Start("geoip");
        // The demo's default name stands for an address in the United Kingdom.
        Programs.Shell("grep -q ' www.lookup-sample.example$' /etc/hosts || echo '81.2.69.142 www.lookup-sample.example' >> /etc/hosts");
    }

    [Fact]
    public void DemoPrintsTheCountryOfItsDefaultName()
    {
        // An empty argument makes the demo look up its default name.
        var output = Programs.Run(Demo, "");
        Assert.Contains("Query, result: 0: (Success)", output);
        // The two CountryCode lines are the two-letter code and the three-letter code, printed in
        // that order.
        Assert.Contains("www.lookup-sample.example:\n  Country:United Kingdom\n  CountryCode:GB\n  CountryCode:GBR", output);
    }

    [Fact]
    public void DemoShowsTheErrorAndNoCountryForAnUnplacedAddressOrAnUnknownName()
    {
        // A loopback address lies in no country's range, so the result is 1102 rather than a
        // resolution error.
        var unplaced = Programs.Run(Demo, "127.0.0.1");
        Assert.Contains("Query, result: 1102: (The address has no country in the GeoIP database)", unplaced);
        Assert.DoesNotContain("Country:", unplaced);

        var unknown = Programs.Run(Demo, "nothing-here.invalid");
        Assert.Contains("Query, result: 1101: (Host name could not be resolved to an IPv4 address)", unknown);
        Assert.DoesNotContain("Country:", unknown);
    }

    [Fact]
    public void PageShowsTheCountryOfAnAddress()
    {
        var page = WebPage.Open("001_AxNetworkCSharp", "iptocountry.aspx");
        page.Set("ctlHost", "193.0.6.139");
        page.Click("ctlQuery");
        Assert.Equal("0: Success", page["ctlResult"]);
        Assert.Equal("NL", page["ctlCountryCode"]);
        // ctlCountryCodeEx holds the three-letter code, and ctlCountryCode holds the two-letter
        // code.
        Assert.Equal("NLD", page["ctlCountryCodeEx"]);
        Assert.Equal("Netherlands", page["ctlCountryName"]);
    }
}
