''' <summary>RemoteShellPage.aspx against Debian's in.rshd on 127.0.0.1:514 (tests/servers.d/rshd.sh).</summary>
Public Class RshTests

    <Fact>
    Public Sub RemoteShellPageRunsACommand()
        Servers.Start("rshd")
        Dim page = WebPage.Open("002_AxNetworkVb", "RemoteShellPage.aspx")
        page.Set("ctlHost", "127.0.0.1")
        page.Set("ctlUser", "rshuser")
        ' The command writes one line to each stream, so the two boxes show that standard output
        ' and standard error are kept apart.
        page.Set("ctlCommand", "echo out; echo err >&2")
        page.Click("ctlLookup")
        Assert.Equal("0: Success", page("ctlResult"))
        Assert.Equal("out", page("ctlStdOut").Trim())
        Assert.Equal("err", page("ctlStdErr").Trim())
    End Sub

End Class
