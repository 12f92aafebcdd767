/*
 * Runs the RADIUS console program and the radius page against freeradius and checks the
 * CheckAccess result. With an empty argument, the program uses the mapped radius.example host and
 * its built-in demo user. With another host, it also takes user, password and secret as arguments.
 */
namespace CSharpTests;

public class RadiusTests
{
    const string Exe = "009_RadiusProgram/src/bin/Debug/RadiusProgram.exe";

    [Fact]
    public void RadiusProgramAcceptsTheBuiltInDemoUserOfRadiusExample()
    {
        Servers.Start("freeradius");
        Servers.MapHosts("radius.example");
        var output = Programs.Run(Exe, "");
        Assert.Contains("User: demo", output);
        Assert.Contains("CheckAccess, result: 0: (Success)", output);
    }

    /// <summary>
    /// The first row's password is 34 characters, which spans three of RADIUS's 16-byte password
    /// blocks. The last row uses a secret the server does not share, so its answer fails the check.
    /// </summary>
    [Theory]
    [InlineData("carol", "a password of more than two blocks", "<RADIUS_SECRET>", "0: (Success)")]
    [InlineData("alice", "wrong", "<RADIUS_SECRET>", "1302: (Access rejected by the RADIUS server)")]
    [InlineData("alice", "alice-pass", "wrong-secret", "1304: (The RADIUS server's answer failed the check with the shared secret)")]
    public void OtherHostAsksForUserPasswordAndSecret(string user, string password, string secret, string result)
    {
        Servers.Start("freeradius");
        var output = Programs.Run(Exe, "127.0.0.1", user, password, secret);
        Assert.Contains("User: " + user, output);
        Assert.Contains("CheckAccess, result: " + result, output);
    }

    [Fact]
    public void RadiusPageAcceptsTheDemoUser()
    {
        Servers.Start("freeradius");
        var page = WebPage.Open("001_AxNetworkCSharp", "radius.aspx");
        page.Set("ctlHost", "127.0.0.1");
        page.Set("ctlPassword", "<DEMO_PASSWORD>");
        page.Set("ctlSecret", "<RADIUS_SECRET>");
        page.Click("ctlCheckAccess");
        Assert.Equal("0: Success", page["ctlResult"]);
    }
}
