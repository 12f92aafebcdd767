namespace CSharpTests;

public class SnmpTests
{
    const string Demo = "011_My/src/SnmpDemo/bin/Debug/SnmpDemo.exe";

    public SnmpTests() { Servers.Start("snmpd"); }

    [Fact]
    public void SnmpDemoWalksFromSysNameWithNamesFromAMibFile()
    {
        var output = Programs.Run(Demo, "", "", "tests/data/interfaces.mib");
        Assert.Contains("Name : sysName.0\n   Value : " + Programs.Shell("hostname").Trim() + "\n", output);
        Assert.Contains("Name : sysORLastChange.0\n   Value : 0\n   Type  : nwSNMP_TYPE_TIMETICKS", output);
        Assert.Contains("Name : ifDescr.1\n   Value : lo\n", output);
        Assert.Contains("Close, result: 0", output);
    }

    [Fact]
    public void SnmpDemoShowsNoAnswerForAWrongCommunity()
    {
        var output = Programs.Run(Demo, "localhost", "not-our-community", "");
        Assert.Contains("Get, result: 1101: (No answer from the SNMP agent", output);
        Assert.DoesNotContain("OID :", output);
    }
}
