// Small working replacement of the outside AxNetwork network component, which can't be had:
// written from its callers in this repository. A TCP connection that sends and receives lines of
// text; in telnet mode it refuses every option the server asks for and keeps telnet commands out
// of the text.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Net;
using System.Net.Sockets;
using System.Text;

namespace AxNetwork
{
    public class Tcp : Component
    {
        public const int ERR_HOST_UNKNOWN = 4001, ERR_CONNECT = 4002, ERR_NOT_CONNECTED = 4003,
            ERR_NOTHING_RECEIVED = 4004, ERR_CONNECTION_LOST = 4005;

        const byte IAC = 255, DONT = 254, DO = 253, WONT = 252, WILL = 251, SB = 250, SE = 240;
        const int PROTOCOL_TELNET = 2, CONNSTATE_DISCONNECTED = 1, CONNSTATE_CONNECTED = 3;
        /// <summary>How long ReceiveString waits for a line end, and how long a partial line may stay quiet.</summary>
        const int ReceiveTimeout = 5000, QuietTime = 500;

        Socket socket;
        readonly List<byte> received = new List<byte>();
        readonly byte[] buffer = new byte[4096];
        int telnetState;   // 0 text, 1 after IAC, 2 after IAC and a verb, 3 in a subnegotiation, 4 IAC in it
        byte telnetVerb;

        public Tcp()
        {
            AddErrors(ERR_HOST_UNKNOWN, "The host name cannot be resolved",
                ERR_CONNECT, "Cannot connect to the remote host and port",
                ERR_NOT_CONNECTED, "Not connected",
                ERR_NOTHING_RECEIVED, "Nothing received within the receive timeout",
                ERR_CONNECTION_LOST, "The connection was closed or broken");
            ConnectionState = CONNSTATE_DISCONNECTED;
        }

        public int Protocol { get; set; }
        public int ConnectionState { get; private set; }

        public void Connect(string host, int port)
        {
            Close();
            IPAddress[] addresses;
            try
            {
                IPAddress address;
                addresses = IPAddress.TryParse(host, out address) ? new[] { address } : Dns.GetHostAddresses(host);
            }
            catch (SocketException)
            {
                Done("Connect", ERR_HOST_UNKNOWN);
                return;
            }
            foreach (var address in addresses)
            {
                var s = new Socket(address.AddressFamily, SocketType.Stream, ProtocolType.Tcp);
                try
                {
                    s.Connect(address, port);
                    socket = s;
                    ConnectionState = CONNSTATE_CONNECTED;
                    Done("Connect", 0);
                    return;
                }
                catch (SocketException)
                {
                    s.Close();
                }
            }
            Done("Connect", ERR_CONNECT);
        }

        public void SendString(string text)
        {
            if (socket == null)
            {
                Done("SendString", ERR_NOT_CONNECTED);
                return;
            }
            var bytes = new List<byte>();
            foreach (byte b in Encoding.UTF8.GetBytes(text + "\r\n"))
            {
                bytes.Add(b);
                if (b == IAC && Protocol == PROTOCOL_TELNET)
                    bytes.Add(IAC);
            }
            Done("SendString", Send(bytes.ToArray()) ? 0 : ERR_CONNECTION_LOST);
        }

        public bool HasData()
        {
            if (socket == null)
                return Done("HasData", ERR_NOT_CONNECTED, false);
            Fill(0);
            return Done("HasData", 0, received.Count > 0);
        }

        public string ReceiveString()
        {
            if (socket == null)
                return Done("ReceiveString", ERR_NOT_CONNECTED, "");
            var watch = Stopwatch.StartNew();
            long lastArrival = 0;
            int end;
            while ((end = received.IndexOf((byte)'\n')) < 0)
            {
                int had = received.Count;
                bool open = Fill(100);
                if (received.Count > had)
                    lastArrival = watch.ElapsedMilliseconds;
                if (!open || watch.ElapsedMilliseconds >= ReceiveTimeout
                    || (received.Count > 0 && watch.ElapsedMilliseconds - lastArrival >= QuietTime))
                    break;
            }
            if (received.Count == 0)
                return Done("ReceiveString", ERR_NOTHING_RECEIVED, "");
            int count = end < 0 ? received.Count : end + 1;
            string line = Encoding.UTF8.GetString(received.GetRange(0, count).ToArray()).TrimEnd('\r', '\n');
            received.RemoveRange(0, count);
            return Done("ReceiveString", 0, line);
        }

        public void Disconnect()
        {
            bool wasConnected = socket != null;
            Close();
            Done("Disconnect", wasConnected ? 0 : ERR_NOT_CONNECTED);
        }

        void Close()
        {
            if (socket != null)
                socket.Close();
            socket = null;
            received.Clear();
            telnetState = 0;
            ConnectionState = CONNSTATE_DISCONNECTED;
        }

        T Done<T>(string call, int error, T result)
        {
            Done(call, error);
            return result;
        }

        bool Send(byte[] bytes)
        {
            try
            {
                socket.Send(bytes);
                return true;
            }
            catch (SocketException)
            {
                return false;
            }
        }

        /// <summary>Waits up to ms for bytes, then takes all that wait; false once the peer has closed.</summary>
        bool Fill(int ms)
        {
            try
            {
                if (!socket.Poll(ms * 1000, SelectMode.SelectRead))
                    return true;
                do
                {
                    int n = socket.Receive(buffer);
                    if (n == 0)
                        return false;
                    for (int i = 0; i < n; i++)
                        Take(buffer[i]);
                } while (socket.Available > 0);
                return true;
            }
            catch (SocketException)
            {
                return false;
            }
        }

        /// <summary>Keeps a received byte as text, or in telnet mode follows and answers the telnet commands.</summary>
        void Take(byte b)
        {
            if (Protocol != PROTOCOL_TELNET)
            {
                received.Add(b);
                return;
            }
            switch (telnetState)
            {
                case 0:
                    if (b == IAC)
                        telnetState = 1;
                    else if (b != 0)
                        received.Add(b);
                    break;
                case 1:
                    telnetVerb = b;
                    telnetState = b == IAC ? 0 : b == SB ? 3 : b >= WILL ? 2 : 0;
                    if (b == IAC)
                        received.Add(IAC);
                    break;
                case 2:
                    // Refuse what the server offers or asks for; a refusal of ours needs no answer.
                    if (telnetVerb == WILL || telnetVerb == DO)
                        Send(new byte[] { IAC, telnetVerb == WILL ? DONT : WONT, b });
                    telnetState = 0;
                    break;
                case 3:
                    if (b == IAC)
                        telnetState = 4;
                    break;
                case 4:
                    telnetState = b == SE ? 0 : 3;
                    break;
            }
        }
    }

    public class TcpClass : Tcp { }
}
