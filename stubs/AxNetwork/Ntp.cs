// Small working replacement of the outside AxNetwork network component, which can't be had:
// written from its callers in this repository. An SNTP client (RFC 4330) over UDP port 123.
using System;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;

namespace AxNetwork
{
    public class Ntp : Component
    {
        const int ERR_HOST = 1401, ERR_NO_ANSWER = 1402, ERR_NOT_A_REPLY = 1403, ERR_MODE = 1404, ERR_UNSYNCHRONISED = 1405, ERR_KISS = 1406;
        static readonly DateTime Epoch = new DateTime(1900, 1, 1, 0, 0, 0, DateTimeKind.Utc);

        public Ntp()
        {
            AddErrors(ERR_HOST, "The time server's name does not resolve",
                ERR_NO_ANSWER, "No answer from the time server",
                ERR_NOT_A_REPLY, "The answer is not a reply to this request",
                ERR_MODE, "The answer is not in server mode",
                ERR_UNSYNCHRONISED, "The time server is not synchronised",
                ERR_KISS, "The time server sent a kiss-o'-death");
        }

        public int Year { get; private set; }
        public int Month { get; private set; }
        public int Day { get; private set; }
        public int Hour { get; private set; }
        public int Minute { get; private set; }
        public int Second { get; private set; }
        public int LocalOffsetSeconds { get; private set; }

        public override void Clear()
        {
            base.Clear();
            Year = Month = Day = Hour = Minute = Second = LocalOffsetSeconds = 0;
        }

        public void GetTime(string server)
        {
            Done("GetTime", Query(server));
        }

        int Query(string server)
        {
            IPAddress address = Resolve(server);
            if (address == null)
                return ERR_HOST;
            byte[] request = new byte[48], reply;
            DateTime t1, t4;
            using (var udp = new UdpClient(address.AddressFamily))
            {
                udp.Client.ReceiveTimeout = 3000;
                udp.Connect(address, 123);
                request[0] = 0x23; // no leap warning, version 4, mode 3 (client)
                t1 = DateTime.UtcNow;
                WriteTimestamp(request, 40, t1);
                try
                {
                    udp.Send(request, request.Length);
                    IPEndPoint from = null;
                    reply = udp.Receive(ref from);
                }
                catch (SocketException)
                {
                    return ERR_NO_ANSWER;
                }
                t4 = DateTime.UtcNow;
            }
            // The server copies the request's transmit timestamp into the reply's originate timestamp.
            if (reply.Length < 48 || !reply.Skip(24).Take(8).SequenceEqual(request.Skip(40).Take(8)))
                return ERR_NOT_A_REPLY;
            if ((reply[0] & 7) != 4)
                return ERR_MODE;
            if (reply[1] == 0)
            {
                AddErrors(ERR_KISS, "The time server sent a kiss-o'-death: " + Encoding.ASCII.GetString(reply, 12, 4));
                return ERR_KISS;
            }
            if (reply[0] >> 6 == 3 || reply[1] > 15 || reply.Skip(40).Take(8).All(b => b == 0))
                return ERR_UNSYNCHRONISED;
            DateTime t2 = ReadTimestamp(reply, 32), t3 = ReadTimestamp(reply, 40);
            LocalOffsetSeconds = (int)Math.Round(((t2 - t1) + (t3 - t4)).TotalSeconds / 2);
            Year = t3.Year;
            Month = t3.Month;
            Day = t3.Day;
            Hour = t3.Hour;
            Minute = t3.Minute;
            Second = t3.Second;
            return 0;
        }

        /// <summary>NTP timestamp: seconds since 1900 and their fraction, 32 bits each, big-endian.</summary>
        static void WriteTimestamp(byte[] packet, int at, DateTime time)
        {
            double seconds = (time - Epoch).TotalSeconds;
            ulong value = ((ulong)seconds << 32) | (uint)((seconds - Math.Floor(seconds)) * 4294967296.0);
            for (int i = 0; i < 8; i++)
                packet[at + i] = (byte)(value >> (56 - 8 * i));
        }

        static DateTime ReadTimestamp(byte[] packet, int at)
        {
            ulong value = 0;
            for (int i = 0; i < 8; i++)
                value = value << 8 | packet[at + i];
            uint seconds = (uint)(value >> 32);
            // Seconds with the top bit clear lie in the era that begins in 2036.
            double era = (seconds & 0x80000000) == 0 ? 4294967296.0 : 0;
            return Epoch.AddSeconds(era + seconds + (uint)value / 4294967296.0);
        }
    }

    public class NtpClass : Ntp { }
}
