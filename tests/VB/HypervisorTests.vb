''' <summary>The Xen and vmware pages of the VB site against the stand-in hypervisor server.</summary>
Public Class HypervisorTests

    ''' <summary>
    ''' Password the hypervisor server accepts; the wrong-password test relies on other values being
    ''' refused.
    ''' </summary>
    Const Password As String = "Stand-in-2024"

    ''' <summary>
    ''' xUnit builds a new instance for each test, so the server is started before every test in
    ''' this class.
    ''' </summary>
    Public Sub New()
        Servers.Start("hypervisor")
    End Sub

    ''' <summary>The Value cell of a counter row of dgCounters.</summary>
    Private Shared Function Cell(page As WebPage, counter As String) As String
        ' The grid text is split into rows on LF and each row into cells on tab; the first row
        ' whose first cell equals the counter gives its third cell, and a missing counter makes
        ' First throw, failing the test.
        Return page("dgCounters").Split(vbLf).Select(Function(row) row.Split(vbTab)).First(Function(cells) cells(0) = counter)(2)
    End Function

    Private Shared Function Connect(file As String, host As String, pass As String) As WebPage
        Dim page = WebPage.Open("002_AxNetworkVb", file)
        ' The host comes filled in by the page; only the password is typed before connecting.
        Assert.Equal(host, page("ctlHost"))
        page.Set("ctlPassword", pass)
        page.Click("ctlConnect")
        Return page
    End Function

    Private Shared Sub RefreshMachine(page As WebPage, machine As String)
        Assert.Equal("0: Success", page("ctlResult"))
        ' mail01 appearing as an option shows the connection listed the machines.
        Assert.Contains(">mail01 - Windows Server 2019</option>", page.Html)
        ' The first refresh reads counters before any machine is picked; rbVM is posted back on
        ' its own, then the machine is chosen and counters refreshed again, so callers check the
        ' cells of that second refresh.
        page.Click("ctlRefreshCounters")
        Assert.Matches("^\d+ %$", Cell(page, "Memory Usage (%)"))
        Assert.Equal("Running", Cell(page, "Machine State"))
        page.Set("rbVM", "True")
        page.PostBack("rbVM")
        page.Set("ctlVirtualMachines", machine)
        page.Click("ctlRefreshCounters")
    End Sub

    Private Shared Sub Disconnect(page As WebPage)
        ' Clicking ctlConnect while connected disconnects; the caption going back to Connect
        ' confirms it.
        page.Click("ctlConnect")
        Assert.Equal("0: Success", page("ctlResult"))
        Assert.Equal("Connect", page("ctlConnect"))
    End Sub

    <Fact>
    Public Sub XenPageShowsHostAndMachineCounters()
        Dim page = Connect("Xen.aspx", "xen02", Password)
        RefreshMachine(page, "web01 - Debian GNU/Linux 12")
        Assert.Equal("30 %", Cell(page, "CPU Usage CPU#1 (%)"))
        Assert.Equal("8200 MB", Cell(page, "Disk Used (MB)"))
        Disconnect(page)
    End Sub

    <Fact>
    Public Sub VMwarePageShowsHostAndMachineCounters()
        Dim page = Connect("vmware.aspx", "esx01", Password)
        RefreshMachine(page, "test01 - Ubuntu 22.04")
        Assert.Equal("Powered off", Cell(page, "Power State"))
        Assert.Equal("0 MB", Cell(page, "Memory Used"))
        Disconnect(page)
    End Sub

    <Fact>
    Public Sub XenPageWithWrongPasswordListsNothing()
        Dim page = Connect("Xen.aspx", "xen02", "wrong-password")
        Assert.Equal("4102: Logon refused: wrong account or password", page("ctlResult"))
        Assert.Equal("Connect", page("ctlConnect"))
        ' A refused logon lists no machines: no option element appears anywhere in the page.
        Assert.DoesNotContain("<option", page.Html)
    End Sub

    <Theory>
    <InlineData("Xen.aspx", "xen02")>
    <InlineData("vmware.aspx", "esx01")>
    Public Sub PageStartsAfreshWhenTheSessionHasExpired(file As String, host As String)
        Dim page = Connect(file, host, Password)
        Assert.Equal("Disconnect", page("ctlConnect"))
        ' After ForgetSession, the click meant to disconnect finds no connection: the button falls
        ' back to Connect and the result starts with 4102, the same code a refused logon gives.
        page.ForgetSession()
        page.Click("ctlConnect")
        Assert.Equal("Connect", page("ctlConnect"))
        Assert.StartsWith("4102:", page("ctlResult"))
    End Sub

End Class
