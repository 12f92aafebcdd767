''' <summary>ssh.aspx, scp.aspx and sftp.aspx (SftpPage) against Debian's sshd on 127.0.0.1:2222 (tests/servers.d/sshd.sh).</summary>
Public Class SshTests

    ''' <summary>
    ''' Home folder of sshuser, where remote names without a folder land.
    ''' </summary>
    Const Home As String = "/tmp/axnetwork-servers/sshd/home/"

    ''' <summary>
    ''' Shared setup: starts sshd and fills host, port 2222, user and password; the key-file test
    ''' passes an empty password so only the key can log in.
    ''' </summary>
    Private Shared Function Open(name As String, password As String) As WebPage
        Servers.Start("sshd")
        Dim page = WebPage.Open("002_AxNetworkVb", name)
        page.Set("ctlHost", "127.0.0.1")
        page.Set("ctlPort", "2222")
        page.Set("ctlUser", "sshuser")
        page.Set("ctlPassword", password)
        Return page
    End Function

    <Fact>
    Public Sub SshPageRunsACommandWithAKeyFile()
        Dim page = Open("ssh.aspx", "")
        page.Set("ctlPrivateKeyFile", "/tmp/axnetwork-servers/sshd/id_ed25519")
        page.Set("ctlCommand", "id -un; echo err >&2")
        page.Click("ctlRun")
        Assert.Equal("0: Success", page("ctlResult"))
        ' id -un prints the login name, showing the command ran as sshuser; the err line shows
        ' standard error comes back separately.
        Assert.Equal("sshuser", page("ctlStdOut").Trim())
        Assert.Equal("err", page("ctlStdErr").Trim())
    End Sub

    <Fact>
    Public Sub ScpPagePutsAFileAndGetsItBack()
        Dim local = Path.Combine(Path.GetTempPath(), "axnetwork-scp-vb.txt")
        File.WriteAllText(local, "scp from VB" & vbLf)
        Dim page = Open("scp.aspx", "sshpass")
        page.Set("ctlRemoteFile", "scp-vb.txt")
        page.Set("ctlLocalFile", local)
        page.Click("ctlPUT")
        Assert.Equal("0: Success", page("ctlResult"))
        Assert.Equal("scp from VB" & vbLf, File.ReadAllText(Home & "scp-vb.txt"))

        ' Removing the local copy first means the GET must create it again rather than find the
        ' earlier file.
        File.Delete(local)
        page.Click("ctlGET")
        Assert.Equal("0: Success", page("ctlResult"))
        Assert.Equal("scp from VB" & vbLf, File.ReadAllText(local))

        ' A local file typed in another folder stays in the temporary folder.
        File.Delete(local)
        page.Set("ctlLocalFile", "/srv/axnetwork-elsewhere/axnetwork-scp-vb.txt")
        page.Click("ctlGET")
        Assert.Equal("0: Success", page("ctlResult"))
        Assert.Equal("scp from VB" & vbLf, File.ReadAllText(local))
    End Sub

    <Fact>
    Public Sub SftpPageCopiesToLocal()
        Dim local = Path.Combine(Path.GetTempPath(), "axnetwork-sftp-vb.txt")
        ' Deleting first stops a file left by an earlier run from passing the check.
        File.Delete(local)
        Dim page = Open("sftp.aspx", "sshpass")
        ' The remote file is written straight into the home folder through the shell; echo adds
        ' the trailing newline the check expects.
        Programs.Shell("echo 'sftp to VB' > " & Home & "sftp-vb.txt")
        page.Set("ctlRemoteFile", "sftp-vb.txt")
        page.Set("ctlLocalFile", local)
        page.Click("ctlCopy")
        Assert.Equal("0: Success", page("ctlResult"))
        Assert.Equal("sftp to VB" & vbLf, File.ReadAllText(local))

        ' A local file typed in another folder stays in the temporary folder.
        File.Delete(local)
        page.Set("ctlLocalFile", "/srv/axnetwork-elsewhere/axnetwork-sftp-vb.txt")
        page.Click("ctlCopy")
        Assert.Equal("0: Success", page("ctlResult"))
        Assert.Equal("sftp to VB" & vbLf, File.ReadAllText(local))
    End Sub

End Class
