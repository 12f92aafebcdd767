namespace CSharpTests;

/// <summary>Xen, VMware and VERDE against the plain stand-in hypervisor server (tests/servers.d/hypervisor.sh).</summary>
public class HypervisorTests
{
    const string Password = "Stand-in-2024";

    public HypervisorTests() => Servers.Start("hypervisor");

    // Host figures come from this machine; the VMs' from stubs/HypervisorServer/hypervisor.conf.
    static void AssertCounters(string output, string hostHeader)
    {
        Assert.Contains("Connect, result: 0: (Success)", output);
        var host = output.Substring(output.IndexOf(hostHeader));
        Assert.Matches(@"CPU usage: \d+ %", host);
        Assert.Matches(@"Memory available: [1-9]\d* MB", host);
        Assert.Matches(@"Disk used: [1-9]\d* MB", host);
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
        Assert.Contains("ServerPort: default", output);
        AssertCounters(output, "for VERDE host: verde01");
        Assert.Contains("Guest tools: Not running", output.Substring(output.IndexOf("for VM mail01")));
    }

    [Fact]
    public void XenDemoPrintsHostAndMachineCounters()
    {
        Servers.MapHosts("xenhost.example");
        var output = Programs.Run("013_XenDemo/src/bin/Debug/XenDemo.exe", "xenhost.example", "root", Password);
        AssertCounters(output, "for Xen host: xenhost.example");
        // Xen gives numbers: test01 is powered off (0) and halted (0).
        var test01 = output.Substring(output.IndexOf("for VM test01"));
        Assert.Contains("Power state: 0 ", test01);
        Assert.Contains("Machine state: 0 ", test01);
    }

    [Theory]
    [InlineData("xenhost.example", "wrong-password", "4102: (Logon refused: wrong account or password)")]
    [InlineData("nothing-here.invalid", Password, "4101: (The hypervisor server could not be reached)")]
    public void XenDemoStopsWhenConnectFails(string host, string password, string result)
    {
        var output = Programs.Run("013_XenDemo/src/bin/Debug/XenDemo.exe", host, "root", password);
        Assert.Contains("Connect, result: " + result, output);
        Assert.DoesNotContain("Performance counter values", output);
    }
}
