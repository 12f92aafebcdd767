using System.Net;
using System.Net.Sockets;

namespace CSharpTests;

public class TftpTests
{
    /// <summary>
    /// Local folder behind the server's /network-component/ path: remote /network-component/x is
    /// compared with Served + x.
    /// </summary>
    const string Served = "/tmp/axnetwork-servers/tftp/network-component/";
    const string GetDemo = "007_TftpGetDemo/src/bin/Debug/TftpGetDemo.exe";

    [Fact]
    public void TftpGetDemoDownloadsTheReadmeInBlocks()
    {
        Servers.Start("tftpd");
        Servers.MapHosts("tftp-lab.example");
        // A GUID in the name keeps tests and runs from sharing a local file.
        var local = Path.Combine(Path.GetTempPath(), "tftp-get-" + Guid.NewGuid() + ".txt");
        var output = Programs.Run(GetDemo, "", "", local);
        Assert.Contains("Get, result: 0: (Success)", output);
        Assert.Equal(File.ReadAllBytes(Served + "readme.txt"), File.ReadAllBytes(local));
    }

    [Fact]
    public void TftpGetDemoShowsTheServersErrorForAMissingFile()
    {
        Servers.Start("tftpd");
        Servers.MapHosts("tftp-lab.example");
        var local = Path.Combine(Path.GetTempPath(), "tftp-none-" + Guid.NewGuid() + ".txt");
        var output = Programs.Run(GetDemo, "", "/network-component/no-such-file.txt", local);
        Assert.Contains("Get, result: 1311: (TFTP server error: File not found)", output);
        // On a server error the demo leaves no local file behind.
        Assert.False(File.Exists(local));
    }

    [Fact]
    public async Task GetResendsAfterATimeoutAndFollowsTheServersNewPort()
    {
        // A server on 127.0.0.2 that ignores the first request and the first ACK, and answers
        // from another port than 69, as a TFTP server does; the file is one full block and 3 bytes.
        using var listener = new UdpClient(new IPEndPoint(IPAddress.Parse("127.0.0.2"), 69));
        // Port 0 lets the system pick a free port; data goes out from it, so the client must send
        // its ACKs there rather than to port 69.
        using var transfer = new UdpClient(new IPEndPoint(IPAddress.Parse("127.0.0.2"), 0));
        // With 20 s, a client that never resends makes the server task throw instead of hanging.
        listener.Client.ReceiveTimeout = transfer.Client.ReceiveTimeout = 20000;
        // 515 bytes: one full 512-byte block plus 3 bytes, letters 'a' to 'z' repeating, so byte
        // 26 is 'a' again.
        var content = Enumerable.Range(0, 515).Select(i => (byte)('a' + i % 26)).ToArray();
        var server = Task.Run(() =>
        {
            IPEndPoint client = null;
            // The first request is read and dropped, so only a resent request gets an answer.
            listener.Receive(ref client);
            var request = listener.Receive(ref client);
            // DATA: opcode 3, block 1, then 512 bytes, 516 in all.
            transfer.Send(new byte[] { 0, 3, 0, 1 }.Concat(content.Take(512)).ToArray(), 516, client);
            var ack1 = transfer.Receive(ref client);
            // The first ACK gets no answer, so block 2 is sent only after ACK 1 arrives a second
            // time.
            var ack1Again = transfer.Receive(ref client);
            // 4 header bytes plus the last 3 make 7; a block under 512 bytes ends the transfer.
            transfer.Send(new byte[] { 0, 3, 0, 2 }.Concat(content.Skip(512)).ToArray(), 7, client);
            var ack2 = transfer.Receive(ref client);
            // Keeps the opcode and the file name up to its zero byte and drops the mode after it.
            return new[] { request.Take(2).Concat(request.Skip(2).TakeWhile(b => b != 0)), ack1, ack1Again, ack2 };
        });
        var local = Path.Combine(Path.GetTempPath(), "tftp-resend-" + Guid.NewGuid() + ".txt");
        var output = Programs.Run(GetDemo, "127.0.0.2", "/network-component/readme.txt", local);
        Assert.Contains("Get, result: 0: (Success)", output);
        Assert.Equal(content, File.ReadAllBytes(local));
        var packets = await server;
        Assert.Equal("\0\u0001/network-component/readme.txt", string.Concat(packets[0].Select(b => (char)b)));
        // ACK is opcode 4 plus the block number; two ACK 1 packets prove the resend.
        Assert.Equal(new byte[] { 0, 4, 0, 1 }, packets[1]);
        Assert.Equal(new byte[] { 0, 4, 0, 1 }, packets[2]);
        Assert.Equal(new byte[] { 0, 4, 0, 2 }, packets[3]);
    }

    [Fact]
    public void TftpPageGetsAndPutsAFile()
    {
        Servers.Start("tftpd");
        Servers.MapHosts("tftp.sample.example");
        var page = WebPage.Open("001_AxNetworkCSharp", "tftp.aspx");
        var local = Path.Combine(Path.GetTempPath(), "tftp-page-" + Guid.NewGuid() + ".txt");
        page.Set("ctlLocalFile", local);
        page.Click("ctlGET");
        Assert.Equal("0: Success", page["ctlResult"]);
        Assert.Equal(File.ReadAllBytes(Served + "readme.txt"), File.ReadAllBytes(local));
        // The file just fetched is put back under its own name, so the server's copy can be
        // compared with it.
        page.Set("ctlRemoteFile", "/network-component/" + Path.GetFileName(local));
        page.Click("ctlPUT");
        Assert.Equal("0: Success", page["ctlResult"]);
        Assert.Equal(File.ReadAllBytes(local), File.ReadAllBytes(Served + Path.GetFileName(local)));

        // A local file typed in another folder stays in the temporary folder.
        File.Delete(local);
        // The deleted temporary file reappearing shows that only the typed file name is used.
        page.Set("ctlLocalFile", "/srv/axnetwork-elsewhere/" + Path.GetFileName(local));
        page.Click("ctlGET");
        Assert.Equal("0: Success", page["ctlResult"]);
        Assert.True(File.Exists(local));
    }
}
