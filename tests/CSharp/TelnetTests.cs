/*
 * Runs the telnet console programs against a local nginx and drives the telnet web page against
 * telnetd, checking the results and the received text that each prints or shows. Each test first
 * starts its server, which happens only once per test run, then maps the demo host name through
 * tests/servers.sh.
 */
namespace CSharpTests;

/// <summary>The telnet programs against Debian's nginx, the telnet page against Debian's telnetd.</summary>
public class TelnetTests
{
    /// <summary>
    /// The server is started and the name mapped before the program runs, since the program
    /// connects as soon as it starts.
    /// </summary>
    static string RunAgainstNginx(string exe)
    {
        Servers.Start("nginx");
        Servers.MapHosts("www.demo-server.example");
        return Programs.Run(exe);
    }

    [Fact]
    public void TelnetDemoPrintsTheDemoPagesStatusLine()
    {
        var output = RunAgainstNginx("003_TelnetProgram/src/TelnetDemo/bin/Debug/TelnetDemo.exe");
        Assert.Contains("Connect, result: 0: (Success)", output);
        Assert.Contains("Received: HTTP/1.1 200 OK", output);
        Assert.Contains("Disconnect, result: 0: (Success)", output);
    }

    [Fact]
    public void TelnetProgramPrintsTheFirstLineReceived()
    {
        var output = RunAgainstNginx("003_TelnetProgram/src/TelnetProgram/bin/Debug/TelnetProgram.exe");
        Assert.Contains("Connection established", output);
        // The exact new lines check that the received line is printed right after the result.
        Assert.Contains("ReceiveString, result: 0: (Success)\nReceived: HTTP/1.1 200 OK\n", output);
    }

    [Fact]
    public void TelnetPageShowsTheLoginPromptAndTheReplyToTheCommand()
    {
        Servers.Start("telnetd");
        Servers.MapHosts("telnet.sample.example");
        var page = WebPage.Open("001_AxNetworkCSharp", "telnet.aspx");
        page.Set("ctlCommand", "guest");
        page.Click("ctlConnect");
        Assert.Equal("0, Success", page["ctlResult"]);
        // The greeting is telnetd's login prompt, free of telnet commands; the reply asks for the password.
        Assert.Matches(@"^[\w.-]+ login: \r?\nPassword: $", page["ctlReceived"]);
    }

    [Fact]
    public void TelnetPageGivenAPortWhereNothingListensShowsTheError()
    {
        // No server is started, so the connection to port 1 must fail with 4002 and leave nothing
        // received.
        Servers.MapHosts("telnet.sample.example");
        var page = WebPage.Open("001_AxNetworkCSharp", "telnet.aspx");
        page.Set("ctlPort", "1");
        page.Click("ctlConnect");
        Assert.Equal("4002, Cannot connect to the remote host and port", page["ctlResult"]);
        Assert.Equal("", page["ctlReceived"]);
    }
}
