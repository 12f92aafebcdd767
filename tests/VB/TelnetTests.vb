' The VB telnet page against Debian's telnetd.
Public Class TelnetTests

    <Fact>
    Public Sub TelnetPageShowsTheLoginPromptAndTheReplyToTheCommand()
        Servers.Start("telnetd")
        Servers.MapHosts("telnet.example")
        Dim page = WebPage.Open("002_AxNetworkVb", "telnet.aspx")
        page.Set("ctlCommand", "visitor")
        page.Click("ctlConnect")
        Assert.Equal("0, Success", page("ctlResult"))
        ' The host name before "login:" varies by machine, hence [\w.-]+; ending at "Password: "
        ' shows the server asked for a password next.
        Assert.Matches("^[\w.-]+ login: \r?\nPassword: $", page("ctlReceived"))
    End Sub

End Class
