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

End Class
