/*
 * Starts the chrony time server, maps the page's preset server name and queries it through the ntp
 * page. It checks the success code, today's UTC date and an offset of zero seconds.
 */
namespace CSharpTests;

public class NtpTests
{
    [Fact]
    public void NtpPageShowsTheServersTimeAndOffset()
    {
        Servers.Start("chrony");
        Servers.MapHosts("ntp.demo.example");
        var page = WebPage.Open("001_AxNetworkCSharp", "ntp.aspx");
        page.Click("ctlQuery");
        Assert.Equal("0: Success", page["ctlResult"]);
        // chrony serves this machine's own clock: today's date, no difference.
        Assert.Contains(DateTime.UtcNow.ToString("yyyy/MM/dd "), page["ctlTimeInfo"]);
        // A clock served from this same machine shows no difference, so any non-zero offset fails
        // the test.
        Assert.Contains("Difference between Time Server and Local Computer: 0 seconds", page["ctlTimeInfo"]);
    }
}
