''' <summary>
''' Checks the VB site as a whole. The Default page must link every page in the shared list, and
''' each page opened on its own must show a module and build line. A second test posts a form and
''' checks the typed value survives the round trip.
''' </summary>
Public Class SiteTests

    Const Site As String = "002_AxNetworkVb"

    Shared ReadOnly Pages As String() = {
        "dns.aspx", "ftp.aspx", "http.aspx", "Mailer.aspx", "Icmp.aspx", "IpToCountry.aspx", "TimePage.aspx",
        "radius.aspx", "RemoteShellPage.aspx", "scp.aspx", "sftp.aspx", "snmp.aspx", "snmptrap.aspx", "ssh.aspx",
        "telnet.aspx", "tftp.aspx", "traceroute.aspx", "vmware.aspx", "wakeonlan.aspx", "Xen.aspx"}

    <Fact>
    Public Sub DefaultPageLinksEveryPageAndEachPageOpensWithItsModule()
        Dim home = WebPage.Open(Site, "Default.aspx")
        For Each page In Pages
            Assert.Contains("href=""" & page & """", home.Html)
            Assert.Matches("^Module \[.+\]; Build \[.+\]$", WebPage.Open(Site, page)("ctlInfo"))
        Next
    End Sub

    <Fact>
    Public Sub ButtonPostsBackToItsHandlerAndKeepsTheTypedValues()
        Dim page = WebPage.Open(Site, "wakeonlan.aspx")
        page.Set("ctlMacAddress", "00-11-22-33-44-55")
        page.Click("ctlWakeup")
        ' Any result code passes: this checks only that the click reached a handler that filled
        ' ctlResult.
        Assert.Matches("^\d+: .+", page("ctlResult"))
        Assert.Equal("00-11-22-33-44-55", page("ctlMacAddress"))
    End Sub

End Class
