/*
 * Runs the hypervisor console programs and drives the xen and vmware pages against the local
 * hypervisor server. AssertCounters checks the part of the output the programs share. Host
 * counters are matched by pattern because they come from the machine, while the per-VM figures are
 * exact. The page tests share two helpers. ConnectAndRefreshHost covers the connect, the host
 * refresh and the switch to machine view. Disconnect checks that closing the session clears the
 * machine list.
 */
namespace CSharpTests;

/// <summary>Xen, VMware and VERDE against the plain stand-in hypervisor server (tests/servers.d/hypervisor.sh).</summary>
public class HypervisorTests
{
    /// <summary>
    /// All program runs pass this password. The page tests type the same value literally, and the
    /// theory's other password is refused at logon.
    /// </summary>
    const string Password = "Stand-in-2024";

    public HypervisorTests() => Servers.Start("hypervisor");

    // Host figures come from this machine; the VMs' from stubs/HypervisorServer/hypervisor.conf.
    static void AssertCounters(string output, string hostHeader)
    {
        Assert.Contains("Connect, result: 0: (Success)", output);
        // The output is cut at the host header so the patterns below see the host section and what
        // follows it. If the header is missing, IndexOf returns -1 and Substring throws, which
        // fails the test.
        var host = output.Substring(output.IndexOf(hostHeader));
        Assert.Matches(@"CPU usage: \d+ %", host);
        // The pattern [1-9]\d* demands a non-zero figure, so a reading of 0 MB fails here, while
        // the CPU line above accepts 0.
        Assert.Matches(@"Memory available: [1-9]\d* MB", host);
        Assert.Matches(@"Disk used: [1-9]\d* MB", host);
        // The web01 figures come from the server's configuration rather than from this machine, so
        // they can be checked as fixed values.
        var web01 = output.Substring(output.IndexOf("for VM web01"));
        Assert.Contains("CPU usage: 12 %", web01);   // context "0": the first virtual CPU
        Assert.Contains("Memory usage: 63 %", web01);
        Assert.Contains("Disk available: 12280 MB", web01);
        Assert.Contains("for VM mail01", output);
        Assert.Contains("for VM test01", output);
        Assert.Contains("Ready.", output);
    }

    [Fact]
    public void AlleLinPrintsHostAndImageCounters()
    {
        var output = Programs.Run("010_AlleLin/src/AlleLin/bin/Debug/AlleLin.exe", "verde01", "root", Password);
        AssertCounters(output, "for VERDE host: verde01");
        // VERDE gives its figures as text: the states by name.
        Assert.Contains("Power state: Powered off", output.Substring(output.IndexOf("for VM test01")));
    }

    [Fact]
    public void SylaTroPrintsHostAndImageCounters()
    {
        var output = Programs.Run("010_AlleLin/src/SylaTro/bin/Debug/SylaTro.exe", "verde01", "root", Password);
        // This checks the port line as printed when only host, account and password are on the
        // command line.
        Assert.Contains("ServerPort: default", output);
        AssertCounters(output, "for VERDE host: verde01");
        // The search starts at mail01's section, so the guest tools line checked is mail01's or
        // that of a VM printed after it.
        Assert.Contains("Guest tools: Not running", output.Substring(output.IndexOf("for VM mail01")));
    }

    [Fact]
    public void XenDemoPrintsHostAndMachineCounters()
    {
        var output = Programs.Run("013_XenDemo/src/bin/Debug/XenDemo.exe", "xenhost.example", "root", Password);
        AssertCounters(output, "for Xen host: xenhost.example");
        // Xen gives numbers: test01 is powered off (0) and halted (0).
        var test01 = output.Substring(output.IndexOf("for VM test01"));
        // The trailing space keeps "Power state: 0" from matching a value that merely starts with
        // 0, such as 0 followed by more digits.
        Assert.Contains("Power state: 0 ", test01);
        Assert.Contains("Machine state: 0 ", test01);
    }

    /// <summary>
    /// One row is refused at logon. In the other, the .invalid top-level domain never resolves, so
    /// no server is reached. Both rows must stop before any counters are printed.
    /// </summary>
    [Theory]
    [InlineData("xenhost.example", "wrong-password", "4102: (Logon refused: wrong account or password)")]
    [InlineData("nothing-here.invalid", Password, "4101: (The hypervisor server could not be reached)")]
    public void XenDemoStopsWhenConnectFails(string host, string password, string result)
    {
        var output = Programs.Run("013_XenDemo/src/bin/Debug/XenDemo.exe", host, "root", password);
        Assert.Contains("Connect, result: " + result, output);
        // The counter heading is absent, which shows the program ended after the failed Connect.
        Assert.DoesNotContain("Performance counter values", output);
    }
}

/// <summary>The xen and vmware pages of the C# site against the stand-in hypervisor server.</summary>
public class HypervisorPageTests
{
    /// <summary>
    /// As in HypervisorTests, the constructor starts the server before every test.
    /// </summary>
    public HypervisorPageTests() => Servers.Start("hypervisor");

    /// <summary>The Value cell of a counter row of dgCounters.</summary>
    static string Cell(WebPage page, string counter) =>
        page["dgCounters"].Split('\n').Select(row => row.Split('\t')).First(cells => cells[0] == counter)[2];

    /// <summary>
    /// Opens the page, checks its preset host, connects and refreshes the host counters. It then
    /// switches to machine view so the caller can pick a VM. The asserts along the way stop the
    /// test at the first step that fails.
    /// </summary>
    static WebPage ConnectAndRefreshHost(string file, string host)
    {
        var page = WebPage.Open("001_AxNetworkCSharp", file);
        Assert.Equal(host, page["ctlHost"]);
        page.Set("ctlPassword", "Stand-in-2024");
        page.Click("ctlConnect");
        Assert.Equal("0: Success", page["ctlResult"]);
        // Once a session is open, the connect button's caption changes to Disconnect. Disconnect
        // clicks the same button.
        Assert.Equal("Disconnect", page["ctlConnect"]);
        Assert.Contains(">mail01 - Windows Server 2019</option>", page.Html);
        page.Click("ctlRefreshCounters");
        // Cell splits dgCounters into rows on newlines and into cells on tabs. It takes the third
        // cell of the first row whose first cell equals the counter name, and First throws if no
        // row matches.
        Assert.Matches(@"^\d+ MB$", Cell(page, "Memory Available"));
        Assert.Equal("Powered on", Cell(page, "Power State"));
        // While the host is selected, a counter that only applies to machines shows this text
        // instead of a value.
        Assert.Equal("The counter does not apply to the host", Cell(page, "Guest Tools"));
        page.Set("rbVM", "True");
        // The radio value only takes effect on the page through the postback it raises, so the
        // helper sends that postback explicitly.
        page.PostBack("rbVM");
        return page;
    }

    static void Disconnect(WebPage page)
    {
        page.Click("ctlConnect");
        Assert.Equal("0: Success", page["ctlResult"]);
        Assert.Equal("Connect", page["ctlConnect"]);
        // Once the session is closed, no machine entry may remain in the page.
        Assert.DoesNotContain("web01 - ", page.Html);
    }

    [Fact]
    public void XenPageShowsHostAndMachineCounters()
    {
        var page = ConnectAndRefreshHost("xen.aspx", "xenhost.example");
        page.Set("ctlVirtualMachines", "mail01 - Windows Server 2019");
        page.Click("ctlRefreshCounters");
        // Each CPU number has its own row, so CPU#0 and CPU#1 are separate rows of the same
        // counter.
        Assert.Equal("5 %", Cell(page, "CPU Usage CPU#0 (%)"));
        // mail01 has one virtual CPU.
        Assert.Equal("No such context (CPU or disk number)", Cell(page, "CPU Usage CPU#1 (%)"));
        Assert.Equal("Not running", Cell(page, "Guest Tools"));
        Disconnect(page);
    }

    [Fact]
    public void VMwarePageShowsHostAndMachineCounters()
    {
        var page = ConnectAndRefreshHost("vmware.aspx", "esx01");
        page.Set("ctlVirtualMachines", "test01 - Ubuntu 22.04");
        page.Click("ctlRefreshCounters");
        Assert.Equal("Halted", Cell(page, "Machine State"));
        Assert.Equal("30 %", Cell(page, "Disk Usage (%)"));
        Assert.Equal("7140 MB", Cell(page, "Disk Available (MB)"));
        Disconnect(page);
    }

    [Theory]
    [InlineData("xen.aspx")]
    [InlineData("vmware.aspx")]
    public void PageStartsAfreshWhenTheSessionHasExpired(string file)
    {
        var page = WebPage.Open("001_AxNetworkCSharp", file);
        page.Set("ctlPassword", "Stand-in-2024");
        page.Click("ctlConnect");
        Assert.Equal("Disconnect", page["ctlConnect"]);
        // The page's session is dropped as if it had expired on the server. The next click
        // therefore finds no open connection.
        page.ForgetSession();
        page.Click("ctlConnect");
        Assert.Equal("Connect", page["ctlConnect"]);
        // After the lost session, the click ends with a 4102 logon code and the Connect caption.
        // The page starts over instead of acting on the old connection.
        Assert.StartsWith("4102:", page["ctlResult"]);
    }
}
