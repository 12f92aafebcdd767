/*
 * Runs the SNMP console demo and the snmp and snmptrap pages against the local snmpd, which the
 * constructor starts before each test. The demo takes host, community and a MIB file as arguments.
 * One page test does a get, a set and a get-next in that order on the same page, and a theory
 * covers the error cases. Because a trap gets no reply, TrapLog polls the trap daemon's log file
 * instead.
 */
namespace CSharpTests;

public class SnmpTests
{
    const string Demo = "011_My/src/SnmpDemo/bin/Debug/SnmpDemo.exe";

    public SnmpTests() { Servers.Start("snmpd"); }

    [Fact]
    public void SnmpDemoWalksFromSysNameWithNamesFromAMibFile()
    {
        // Empty host and community make the demo use its defaults. The MIB file supplies names
        // such as ifDescr for the walk.
        var output = Programs.Run(Demo, "", "", "tests/data/interfaces.mib");
        // sysName.0 holds the machine's host name, which is read with the hostname command so the
        // test fits any machine.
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

    [Fact]
    public void SnmpPageGetsSetsAndGetsNext()
    {
        var page = WebPage.Open("001_AxNetworkCSharp", "snmp.aspx");
        page.Set("ctlCommunity", "private");
        page.Set("ctlOID", "system.sysContact.0");
        page.Click("ctlGet");
        Assert.Equal("0: Success", page["ctlResult"]);
        Assert.Equal("nwSNMP_TYPE_OCTETSTRING", page["ctlDataType"]);
        // An eight-character random suffix makes the value new on each run, so reading it back
        // proves the set took effect.
        var contact = "admin " + Guid.NewGuid().ToString("N")[..8];
        page.Set("ctlNewDataValue", contact);
        page.Click("ctlSet");
        Assert.Equal("0: Success", page["ctlResult"]);
        Assert.Equal(contact, page["ctlDataValue"]);
        page.Click("ctlGetNext");
        // Get-next from sysContact.0 moves to the next object in the MIB-2 system group,
        // sysName.0.
        Assert.Equal("1.3.6.1.2.1.1.5.0", page["ctlOID"]);
    }

    /// <summary>
    /// The same missing instance gives different codes by protocol version: v2c answers with a
    /// noSuchInstance value, and v1 with a noSuchName error status. The last row tries to set a
    /// text as an integer.
    /// </summary>
    [Theory]
    [InlineData("SNMP v2c", "system.sysName.1", "nwSNMP_TYPE_OCTETSTRING", "ctlGet", "1131: The agent has no such instance")]
    [InlineData("SNMP v1", "system.sysName.1", "nwSNMP_TYPE_OCTETSTRING", "ctlGet", "1112: The agent answered with error status noSuchName")]
    [InlineData("SNMP v2c", "system.sysNoSuch.0", "nwSNMP_TYPE_OCTETSTRING", "ctlGet", "1102: The OID is no number and no name")]
    [InlineData("SNMP v2c", "system.sysContact.0", "nwSNMP_TYPE_INTEGER32", "ctlSet", "1103: The value does not fit")]
    public void SnmpPageShowsTheErrorOfAMissingObjectAnUnknownNameAndABadValue(string version, string oid, string type, string button, string result)
    {
        var page = WebPage.Open("001_AxNetworkCSharp", "snmp.aspx");
        page.Set("ctlProtocol", version);
        page.Set("ctlOID", oid);
        page.Set("ctlDataType", type);
        // Only the ctlSet row uses this value, and as an integer it cannot be parsed.
        page.Set("ctlNewDataValue", "not a number");
        page.Click(button);
        Assert.StartsWith(result, page["ctlResult"]);
    }

    [Fact]
    public void SnmpTrapPageSendsAV2cTrapThatSnmptrapdLogs()
    {
        Servers.Start("snmptrapd");
        var page = WebPage.Open("001_AxNetworkCSharp", "snmptrap.aspx");
        var text = "trap " + Guid.NewGuid().ToString("N");
        page.Set("ctlCommunity", "traptest");
        page.Set("ctlDataValue", text);
        page.Click("ctlGet");
        Assert.Equal("0: Success", page["ctlResult"]);
        // The logged trap pairs snmpTrapOID.0 with the trap's OID. The sysDescr.0 varbind carries
        // the typed text.
        Assert.Contains(".1.3.6.1.6.3.1.1.4.1.0 = OID: .1.3.6.1.4.1.0.1\t.1.3.6.1.2.1.1.1.0 = STRING: \"" + text + "\"", TrapLog(text));
    }

    /// <summary>snmptrapd's log once it holds the text (a trap is a datagram: it may land a moment later).</summary>
    internal static string TrapLog(string text)
    {
        var log = "";
        // The loop polls up to 50 times, 100 ms apart, so the wait is bounded at about five
        // seconds. A missing file reads as empty. If the text never appears, the last read is
        // returned and the caller's Contains fails.
        for (int i = 0; i < 50 && !log.Contains(text); i++, Thread.Sleep(100))
            log = File.Exists("/tmp/axnetwork-servers/snmptrapd/traps.log") ? File.ReadAllText("/tmp/axnetwork-servers/snmptrapd/traps.log") : "";
        return log;
    }
}
