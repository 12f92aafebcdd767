/*
 * Run starts the rsh server, fills rsh.aspx with host, user, command and a timeout in
 * milliseconds, and clicks once. The tests then check the result code and the standard output and
 * error boxes.
 */
namespace CSharpTests;

/// <summary>rsh.aspx against Debian's in.rshd on 127.0.0.1:514 (tests/servers.d/rshd.sh).</summary>
public class RshTests
{
    static WebPage Run(string user, string command, string timeout = "5000", string host = "127.0.0.1")
    {
        Servers.Start("rshd");
        var page = WebPage.Open("001_AxNetworkCSharp", "rsh.aspx");
        page.Set("ctlHost", host);
        page.Set("ctlUser", user);
        page.Set("ctlCommand", command);
        page.Set("ctlTimeout", timeout);
        page.Click("ctlLookup");
        return page;
    }

    [Fact]
    public void RunsACommandAndShowsBothOutputs()
    {
        // The command writes one line to each stream, so each box must hold only its own line.
        var page = Run("rshuser", "id -un; echo err >&2");
        Assert.Equal("0: Success", page["ctlResult"]);
        Assert.Equal("rshuser", page["ctlStdOut"].Trim());
        Assert.Equal("err", page["ctlStdErr"].Trim());
    }

    [Fact]
    public void ShowsTheServersRefusalOfAUser()
    {
        // The server refuses this account, so nothing runs and the output box stays empty.
        var page = Run("nobody", "id");
        Assert.Equal("1602: Permission denied.", page["ctlResult"]);
        Assert.Equal("", page["ctlStdOut"]);
    }

    [Fact]
    public void ReportsATimeoutAndARefusedConnection()
    {
        // What came before the timeout stays, on both outputs: they are read at once.
        var page = Run("rshuser", "echo early; echo early-err >&2; sleep 3; echo late", "1000");
        Assert.StartsWith("1603:", page["ctlResult"]);
        Assert.Equal("early", page["ctlStdOut"].Trim());
        Assert.Equal("early-err", page["ctlStdErr"].Trim());
        // No rsh server listens on the other loopback address, so the connection fails with 1600.
        Assert.StartsWith("1600:", Run("rshuser", "id", host: "127.0.0.2")["ctlResult"]);
    }
}
