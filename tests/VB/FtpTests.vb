' The VB ftp page against Debian's pyftpdlib.
Public Class FtpTests

    <Fact>
    Public Sub FtpPageChangesDirectoryInActiveModeAndShowsNoSecondReplyForAMissingOne()
        Servers.Start("ftp")
        Dim page = WebPage.Open("002_AxNetworkVb", "ftp.aspx")
        page.Set("ctlFtpServer", "127.0.0.1")
        ' With ctlPASV False the session runs in active mode; the account and folder match the ftp
        ' server started above.
        page.Set("ctlPASV", "False")
        page.Set("ctlFtpAccount", "ftpuser")
        page.Set("ctlFtpPassword", "ftppass")
        page.Set("ctlDirectory", "upload")
        page.Click("ctlSubmit")
        Assert.Equal("0: Success", page("ctlResult"))
        ' The \r?\n accepts either line ending between the login reply and the directory reply.
        Assert.Matches("^230 Login successful\.\r?\n250 ""/upload"" is the current directory\.$", page("ctlResponse"))

        page.Set("ctlDirectory", "/no-such-folder")
        page.Click("ctlSubmit")
        Assert.Equal("1204: The FTP server could not change to that directory", page("ctlResult"))
        ' When the change fails only the login reply stays; no line for the missing folder is
        ' shown.
        Assert.Equal("230 Login successful.", page("ctlResponse"))
    End Sub

End Class
