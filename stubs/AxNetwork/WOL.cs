// Small working replacement of the outside AxNetwork network component, which can't be had:
// written from its callers in this repository. Wake-on-LAN: the magic packet by UDP to port 9.
using System;
using System.Configuration;
using System.Linq;
using System.Net;
using System.Net.Sockets;

namespace AxNetwork
{
    public class WOL : Component
    {
        const int ERR_MAC = 1501, ERR_BROADCAST = 1502, ERR_SEND = 1503;

        public WOL()
        {
            AddErrors(ERR_MAC, "Malformed MAC address: six pairs of hex digits separated by '-' or ':' expected",
                ERR_BROADCAST, "The broadcast address setting is not an IP address",
                ERR_SEND, "The magic packet could not be sent");
        }

        public void WakeUp(string mac)
        {
            Done("WakeUp", Send(mac));
        }

        int Send(string mac)
        {
            var pairs = (mac ?? "").Trim().Split('-', ':');
            if (pairs.Length != 6 || !pairs.All(p => p.Length == 2 && p.All(Uri.IsHexDigit)))
                return ERR_MAC;
            // The broadcast address: the environment, else the site's Web.config, else the limited broadcast.
            string setting = Environment.GetEnvironmentVariable("AXNETWORK_WOL_BROADCAST");
            if (string.IsNullOrEmpty(setting))
                setting = ConfigurationManager.AppSettings["AxNetwork.WOL.BroadcastAddress"];
            IPAddress broadcast;
            if (!IPAddress.TryParse(string.IsNullOrEmpty(setting) ? "255.255.255.255" : setting, out broadcast))
                return ERR_BROADCAST;
            // Six 0xFF bytes, then the MAC sixteen times.
            var packet = new byte[102];
            for (int i = 0; i < packet.Length; i++)
                packet[i] = i < 6 ? (byte)0xFF : Convert.ToByte(pairs[i % 6], 16);
            try
            {
                using (var udp = new UdpClient(broadcast.AddressFamily))
                {
                    udp.EnableBroadcast = true;
                    udp.Send(packet, packet.Length, new IPEndPoint(broadcast, 9));
                }
            }
            catch (SocketException)
            {
                return ERR_SEND;
            }
            return 0;
        }
    }

    public class WOLClass : WOL { }
}
