/*
 * Checks the wake-on-LAN page: a well-formed MAC makes the site send a magic packet that a UDP
 * socket on loopback port 9 receives, and a short MAC yields error 1501.
 */
using System.Net;
using System.Net.Sockets;

namespace CSharpTests;

public class WakeOnLanTests
{
    /// <summary>The page driver starts the site with AXNETWORK_WOL_BROADCAST=127.0.0.1; the VB tests
    /// listen on the same port, so this waits while they hold it.</summary>
    internal static UdpClient ListenOnPort9()
    {
        // Tries 121 times, 500 ms apart, about a minute; at i = 120 the filter fails and the
        // SocketException leaves the method.
        for (int i = 0; ; i++)
            try
            {
                var udp = new UdpClient(new IPEndPoint(IPAddress.Loopback, 9));
                // Receive then throws after 10 s instead of blocking when no packet comes.
                udp.Client.ReceiveTimeout = 10000;
                return udp;
            }
            catch (SocketException) when (i < 120)
            {
                Thread.Sleep(500);
            }
    }

    [Fact]
    public void WakeOnLanPageSendsTheMagicPacket()
    {
        // Bound before the click, so the packet sent during the postback is not lost.
        using var udp = ListenOnPort9();
        var page = WebPage.Open("001_AxNetworkCSharp", "wakeonlan.aspx");
        page.Set("ctlMacAddress", "00-10-4B-BA-7A-51");
        page.Click("ctlWakeup");
        Assert.Equal("0: Success", page["ctlResult"]);
        IPEndPoint from = null;
        var packet = udp.Receive(ref from);
        var mac = new byte[] { 0x00, 0x10, 0x4B, 0xBA, 0x7A, 0x51 };
        // Magic packet: six 0xFF bytes, then the MAC 16 times, 6 + 96 = 102 bytes.
        Assert.Equal(Enumerable.Repeat((byte)0xFF, 6).Concat(Enumerable.Repeat(mac, 16).SelectMany(b => b)), packet);
    }

    [Fact]
    public void WakeOnLanPageShowsTheErrorForAMalformedMac()
    {
        var page = WebPage.Open("001_AxNetworkCSharp", "wakeonlan.aspx");
        page.Set("ctlMacAddress", "00-10-4B-BA-7A");
        page.Click("ctlWakeup");
        Assert.Equal("1501: Malformed MAC address: six pairs of hex digits separated by '-' or ':' expected", page["ctlResult"]);
    }
}
