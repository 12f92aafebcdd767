/*
 * Drives the ssh, scp and sftp pages with a password logon. Open starts the server and fills host,
 * port, user and password. Ssh then adds a command and timeout and runs it. The copy tests put a
 * local file and read it on the server through its home folder path. They then delete the local
 * copy before getting the file back, so a passing get must have fetched the file from the server.
 */
namespace CSharpTests;

/// <summary>ssh.aspx, scp.aspx and sftp.aspx against Debian's sshd on 127.0.0.1:2222 (tests/servers.d/sshd.sh).</summary>
public class SshTests
{
    /// <summary>
    /// This is the server user's home folder on disk. Remote names without a folder land here, and
    /// the tests read them from this path to check an upload.
    /// </summary>
    const string Home = "/tmp/axnetwork-servers/sshd/home/";

    static WebPage Open(string name, string password = "sshpass")
    {
        Servers.Start("sshd");
        var page = WebPage.Open("001_AxNetworkCSharp", name);
        page.Set("ctlHost", "127.0.0.1");
        page.Set("ctlPort", "2222");
        page.Set("ctlUser", "sshuser");
        page.Set("ctlPassword", password);
        return page;
    }

    static WebPage Ssh(string password, string command, string timeout = "5000")
    {
        var page = Open("ssh.aspx", password);
        page.Set("ctlCommand", command);
        page.Set("ctlCommandTimeout", timeout);
        page.Click("ctlRun");
        return page;
    }

    [Fact]
    public void SshPageRunsACommandWithAPassword()
    {
        var page = Ssh("sshpass", "id -un; echo err >&2");
        Assert.Equal("0: Success", page["ctlResult"]);
        Assert.Equal("sshuser", page["ctlStdOut"].Trim());
        Assert.Equal("err", page["ctlStdErr"].Trim());
    }

    [Fact]
    public void SshPageReportsAWrongPasswordAFailedCommandAndATimeout()
    {
        // A wrong password fails at authentication, before any command runs.
        Assert.StartsWith("1701: Authentication failed", Ssh("wrong", "id")["ctlResult"]);
        var failed = Ssh("sshpass", "ls /nothing-here");
        // A command that fails on the server gives 1707, and its error text still reaches
        // ctlStdErr.
        Assert.StartsWith("1707:", failed["ctlResult"]);
        Assert.Contains("No such file or directory", failed["ctlStdErr"]);
        // The 1000 ms timeout expires during the 5-second sleep, which gives 1702.
        Assert.StartsWith("1702:", Ssh("sshpass", "sleep 5", "1000")["ctlResult"]);
    }

    [Fact]
    public void ScpPagePutsAFileAndGetsItBack()
    {
        var local = Path.Combine(Path.GetTempPath(), "axnetwork-scp-cs.txt");
        File.WriteAllText(local, "scp from C#\n");
        var page = Open("scp.aspx");
        page.Set("ctlRemoteFile", "scp-cs.txt");
        page.Set("ctlLocalFile", local);
        page.Click("ctlPUT");
        Assert.Equal("0: Success", page["ctlResult"]);
        Assert.Equal("scp from C#\n", File.ReadAllText(Home + "scp-cs.txt"));

        // With the local copy deleted, the file read after the get can only have come from the
        // server.
        File.Delete(local);
        page.Click("ctlGET");
        Assert.Equal("0: Success", page["ctlResult"]);
        Assert.Equal("scp from C#\n", File.ReadAllText(local));

        // A local file typed in another folder stays in the temporary folder.
        File.Delete(local);
        // The folder part of the typed path is dropped, so the file is expected back at the same
        // temporary path as before.
        page.Set("ctlLocalFile", "/srv/axnetwork-elsewhere/" + Path.GetFileName(local));
        page.Click("ctlGET");
        Assert.Equal("0: Success", page["ctlResult"]);
        Assert.Equal("scp from C#\n", File.ReadAllText(local));
    }

    [Fact]
    public void ScpPageShowsTheServersTextForAMissingRemoteFile()
    {
        var page = Open("scp.aspx");
        // The leading slash makes the name absolute, so it lies outside the user's home folder.
        page.Set("ctlRemoteFile", "/nothing-here.txt");
        page.Set("ctlLocalFile", Path.Combine(Path.GetTempPath(), "axnetwork-scp-missing.txt"));
        page.Click("ctlGET");
        Assert.StartsWith("1709:", page["ctlResult"]);
        // ctlProtocolError shows the server's own scp message word for word.
        Assert.Equal("scp: /nothing-here.txt: No such file or directory", page["ctlProtocolError"]);
    }

    [Fact]
    public void SftpPageCopiesToRemoteAndToLocal()
    {
        var local = Path.Combine(Path.GetTempPath(), "axnetwork-sftp-cs.txt");
        File.WriteAllText(local, "sftp from C#\n");
        var page = Open("sftp.aspx");
        page.Set("ctlRemoteFile", "sftp-cs.txt");
        page.Set("ctlLocalFile", local);
        page.Click("ctlCopyToRemote");
        Assert.Equal("0: Success", page["ctlResult"]);
        Assert.Equal("sftp from C#\n", File.ReadAllText(Home + "sftp-cs.txt"));

        // Deleting the local copy again means the read after the get can only see the downloaded
        // file.
        File.Delete(local);
        page.Click("ctlCopyToLocal");
        Assert.Equal("0: Success", page["ctlResult"]);
        Assert.Equal("sftp from C#\n", File.ReadAllText(local));

        // A local file typed in another folder stays in the temporary folder.
        File.Delete(local);
        page.Set("ctlLocalFile", "/srv/axnetwork-elsewhere/" + Path.GetFileName(local));
        page.Click("ctlCopyToLocal");
        Assert.Equal("0: Success", page["ctlResult"]);
        Assert.Equal("sftp from C#\n", File.ReadAllText(local));

        page.Set("ctlRemoteFile", "nothing-here.txt");
        page.Click("ctlCopyToLocal");
        // An sftp get of a remote file that does not exist ends with 1710.
        Assert.StartsWith("1710:", page["ctlResult"]);
    }
}
