/*
 * Runs the FTP upload console program and the ftp page against the local FTP server. It checks the
 * printed result of each step and, for an upload, the file that lands in the server's upload
 * folder. The program takes host, account, password, folder and local file as positional
 * arguments. Its output shows which steps ran, so the failure test can show that the steps after a
 * failed one are skipped.
 */
namespace CSharpTests;

public class FtpTests
{
    const string Exe = "008_FtpPutProgram/src/bin/Debug/FtpPutProgram.exe";
    /// <summary>
    /// This is the server's on-disk path for its upload folder. It is read directly to verify an
    /// upload and to delete the file afterwards.
    /// </summary>
    const string Upload = "/tmp/axnetwork-servers/ftp/root/upload/";

    [Fact]
    public void FtpPutProgramUploadsTheFileUnderItsNameAfterTheLastBackslash()
    {
        Servers.Start("ftp");
        // A random file name keeps one run from colliding with files that earlier runs left on the
        // server.
        var name = "put-" + Guid.NewGuid().ToString("N") + ".txt";
        var local = Path.Combine(Path.GetTempPath(), name);
        File.WriteAllText(local, "uploaded by FtpPutProgram\n");
        try
        {
            // Typed Windows-style: Mono maps the backslashes (MONO_IOMAP=all).
            var output = Programs.Run(Exe, "127.0.0.1", "ftpuser", "ftppass", "upload", local.Replace('/', '\\'));
            Assert.Contains("Connect, result: 0: (Success)", output);
            Assert.Contains("ChangeDir, result: 0: (Success)", output);
            Assert.Contains("Remote Filename: " + name, output);
            Assert.Contains("PutFile, result: 0: (Success)", output);
            Assert.Contains("Disconnect, result: 0: (Success)", output);
            Assert.Equal("uploaded by FtpPutProgram\n", File.ReadAllText(Upload + name));
        }
        finally
        {
            // Both copies are deleted even when an assertion above throws, so neither the temp
            // folder nor the server folder fills up.
            File.Delete(local);
            File.Delete(Upload + name);
        }
    }

    [Fact]
    public void WrongPasswordStopsAtConnectAndMissingFolderStopsBeforeTheUpload()
    {
        Servers.Start("ftp");
        var output = Programs.Run(Exe, "127.0.0.1", "ftpuser", "wrong", "upload", "x");
        Assert.Contains("Connect, result: 1202: (The FTP server rejected the login or password)", output);
        // After a rejected login the program neither asks for the path nor disconnects, which
        // shows it stopped at Connect.
        Assert.DoesNotContain("Enter Path", output);
        Assert.DoesNotContain("Disconnect", output);

        output = Programs.Run(Exe, "127.0.0.1", "ftpuser", "ftppass", "no-such-folder", "x");
        Assert.Contains("ChangeDir, result: 1204: (The FTP server could not change to that directory)", output);
        Assert.DoesNotContain("Upload local file", output);
        // Unlike a failed Connect, a failed ChangeDir still ends with a successful Disconnect.
        Assert.Contains("Disconnect, result: 0: (Success)", output);
    }

    [Fact]
    public void FtpPageShowsTheLogonAndChangeDirRepliesInPassiveMode()
    {
        Servers.Start("ftp");
        var page = WebPage.Open("001_AxNetworkCSharp", "ftp.aspx");
        // Passive mode is the page's preset value, and the test relies on it without setting it.
        Assert.Equal("True", page["ctlPASV"]);
        page.Set("ctlFtpServer", "127.0.0.1");
        page.Set("ctlFtpAccount", "ftpuser");
        page.Set("ctlFtpPassword", "ftppass");
        page.Set("ctlDirectory", "/upload");
        page.Click("ctlSubmit");
        Assert.Equal("0: Success", page["ctlResult"]);
        // The optional carriage return between the two reply lines lets either line ending pass.
        Assert.Matches("^230 Login successful\\.\r?\n250 \"/upload\" is the current directory\\.$", page["ctlResponse"]);
    }
}
