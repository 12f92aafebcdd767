''' <summary>
''' Tests against the snmpd agent, which the constructor starts before each test. The console
''' program walks two MIB groups; the snmp page reads, writes and steps to the next object; the trap
''' page sends a v1 trap, then looked for in the trap daemon's log.
''' </summary>
Public Class SnmpTests

    Public Sub New()
        Servers.Start("snmpd")
    End Sub

    <Fact>
    Public Sub SnmpProgramWalksTheSystemAndInterfacesGroups()
        Dim output = Programs.Run("011_My/src/bin/Debug/App.exe", "", "", "")
        Assert.Contains("Name : sysLocation.0" & vbLf & "   Value : loopback test agent", output)
        Assert.Contains("OID : 1.3.6.1.2.1.2.2.1.2.1" & vbLf & "   Name : mib-2.2.2.1.2.1" & vbLf & "   Value : lo", output)
        Assert.Contains("Close, result: 0", output)
    End Sub

    <Fact>
    Public Sub SnmpPageGetsSetsAndGetsNext()
        Dim page = WebPage.Open("002_AxNetworkVb", "snmp.aspx")
        page.Set("ctlCommunity", "private")
        page.Set("ObjectIdBox", "system.sysContact.0")
        page.Click("ctlGet")
        Assert.Equal("nwSNMP_TYPE_OCTETSTRING", page("ctlDataType"))
        ' A fresh random value each run makes sure the later read shows this set, not a leftover
        ' value.
        Dim contact = "admin " & Guid.NewGuid().ToString("N").Substring(0, 8)
        page.Set("ctlNewDataValue", contact)
        page.Click("ctlSet")
        Assert.Equal("0: Success", page("ctlResult"))
        Assert.Equal(contact, page("ctlDataValue"))
        page.Click("ctlGetNext")
        ' GetNext from sysContact.0 (1.3.6.1.2.1.1.4.0) moves on to 1.3.6.1.2.1.1.5.0.
        Assert.Equal("1.3.6.1.2.1.1.5.0", page("ObjectIdBox"))
    End Sub

    <Fact>
    Public Sub SnmpTrapPageSendsTheV1TrapItIsAskedFor()
        Servers.Start("snmptrapd")
        Dim page = WebPage.Open("002_AxNetworkVb", "snmptrap.aspx")
        Dim number = New Random().Next(100000000, Integer.MaxValue).ToString()
        page.Set("ctlCommunity", "traptest")
        page.Set("ctlProtocol", "SNMP v1")
        page.Set("ctlOID", "1.3.6.1.2.1.1.7.0")
        page.Set("ctlDataType", "nwSNMP_TYPE_UNSIGNED32")
        page.Set("ctlDataValue", number)
        page.Click("ctlGet")
        Assert.Equal("0: Success", page("ctlResult"))
        Dim log = ""
        ' Traps arrive asynchronously, so the log is polled 50 times at 100 ms, about five
        ' seconds; the final Matches fails if the value never shows.
        For i = 1 To 50
            If File.Exists("/tmp/axnetwork-servers/snmptrapd/traps.log") Then log = File.ReadAllText("/tmp/axnetwork-servers/snmptrapd/traps.log")
            If log.Contains("Gauge32: " & number) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        ' The Unsigned32 value is logged with type Gauge32.
        Assert.Matches("TRAP, SNMP v1, community traptest\n\t\.1\.3\.6\.1\.4\.1 Enterprise Specific Trap \(1\) Uptime: [^\n]*\n\t\.1\.3\.6\.1\.2\.1\.1\.7\.0 = Gauge32: " & number & "\n", log)
    End Sub

End Class
