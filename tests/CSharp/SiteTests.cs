/*
 * Checks the C# site as a whole. Default.aspx must link every page in Pages, and each of them must
 * open showing its module and build line. A button click must also post back and keep the typed
 * values.
 */
namespace CSharpTests;

public class SiteTests
{
    const string Site = "001_AxNetworkCSharp";

    /// <summary>
    /// These are the pages Default.aspx must link. A page left out of this array is not opened by
    /// the test.
    /// </summary>
    static readonly string[] Pages =
    {
        "dns.aspx", "ftp.aspx", "http.aspx", "httppost.aspx", "icmp.aspx", "iptocountry.aspx", "ntp.aspx",
        "radius.aspx", "rsh.aspx", "scp.aspx", "sftp.aspx", "snmp.aspx", "snmptrap.aspx", "ssh.aspx",
        "telnet.aspx", "tftp.aspx", "traceroute.aspx", "vmware.aspx", "wakeonlan.aspx", "xen.aspx",
    };

    [Fact]
    public void DefaultPageLinksEveryPageAndEachPageOpensWithItsModule()
    {
        var home = WebPage.Open(Site, "Default.aspx");
        foreach (var page in Pages)
        {
            Assert.Contains("href=\"" + page + "\"", home.Html);
            Assert.Matches(@"^Module \[.+\]; Build \[.+\]$", WebPage.Open(Site, page)["ctlInfo"]);
        }
    }

    [Fact]
    public void ButtonPostsBackToItsHandlerAndKeepsTheTypedValues()
    {
        var page = WebPage.Open(Site, "wakeonlan.aspx");
        page.Set("ctlMacAddress", "00-11-22-33-44-55");
        page.Click("ctlWakeup");
        // Any code and text are accepted because the wake-up result depends on the network. What
        // matters is that the handler ran.
        Assert.Matches(@"^\d+: .+", page["ctlResult"]);
        Assert.Equal("00-11-22-33-44-55", page["ctlMacAddress"]);
    }
}
