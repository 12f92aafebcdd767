// Small working replacement of the outside AxNetwork network component, which can't be had:
// written from its callers in this repository. The echo requests go out over a raw ICMP socket
// (root): under Mono, System.Net.NetworkInformation.Ping gives the request's TTL as the reply's and
// drops the "time exceeded" answers of routers, which the TTL error and the trace rest on.
using System;
using System.Diagnostics;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace AxNetwork
{
    public class Icmp : Component
    {
        public const int ERR_HOSTNOTRESOLVED = 1501;
        public const int ERR_NOREPLY = 1502;
        public const int ERR_TTLEXPIRED = 1503;
        public const int ERR_ENDOFROUTE = 1504;
        public const int ERR_NORAWSOCKET = 1505;

        static int sequence;

        public Icmp()
        {
            AddErrors(ERR_HOSTNOTRESOLVED, "Host name could not be resolved to an IPv4 address",
                ERR_NOREPLY, "No reply within the timeout",
                ERR_TTLEXPIRED, "TTL expired on the way to the host",
                ERR_NORAWSOCKET, "No raw ICMP socket: ICMP needs root");
        }

        public int Ttl { get; set; } = 128;
        public int LastDuration { get; private set; }
        public int LastTtl { get; private set; }

        public override void Clear()
        {
            base.Clear();
            LastDuration = LastTtl = 0;
        }

        public void Ping(string host, int timeout)
        {
            IPAddress address = Resolve(host ?? "", true), from;
            int time = 0, ttl = 0;
            int error = address == null ? ERR_HOSTNOTRESOLVED : Echo(address, Ttl, timeout, out from, out time, out ttl);
            LastDuration = error == 0 ? time : 0;
            LastTtl = error == 0 ? ttl : 0;
            Done("Ping", error);
        }

        /// <summary>Sends one echo request with the given TTL and waits for its echo reply (0) or for
        /// the "time exceeded" message of the router where the TTL ran out (ERR_TTLEXPIRED); gives
        /// the answer's sender, the time in ms and the TTL of the answer.</summary>
        internal static int Echo(IPAddress address, int ttl, int timeout, out IPAddress from, out int time, out int replyTtl)
        {
            from = null;
            time = replyTtl = 0;
            int id = Process.GetCurrentProcess().Id & 0xffff, seq = Interlocked.Increment(ref sequence) & 0xffff;
            var request = new byte[40];
            request[0] = 8;
            request[4] = (byte)(id >> 8); request[5] = (byte)id; request[6] = (byte)(seq >> 8); request[7] = (byte)seq;
            int sum = 0;
            for (int i = 0; i < request.Length; i += 2)
                sum += request[i] << 8 | request[i + 1];
            sum = (sum & 0xffff) + (sum >> 16);
            sum = ~(sum + (sum >> 16));
            request[2] = (byte)(sum >> 8); request[3] = (byte)sum;

            Socket socket;
            try { socket = new Socket(AddressFamily.InterNetwork, SocketType.Raw, ProtocolType.Icmp); }
            catch (SocketException) { return ERR_NORAWSOCKET; }
            using (socket)
            {
                socket.Ttl = (short)ttl;
                var watch = Stopwatch.StartNew();
                socket.SendTo(request, new IPEndPoint(address, 0));
                var answer = new byte[1500];
                while (watch.ElapsedMilliseconds < timeout)
                {
                    socket.ReceiveTimeout = Math.Max(1, timeout - (int)watch.ElapsedMilliseconds);
                    EndPoint sender = new IPEndPoint(IPAddress.Any, 0);
                    int length;
                    try { length = socket.ReceiveFrom(answer, ref sender); }
                    catch (SocketException) { break; }
                    // The socket sees all ICMP: keep an echo reply (type 0) to this request, or a
                    // time exceeded (type 11) that quotes this request after the IP header it quotes.
                    int at = (answer[0] & 15) * 4, type = answer[at];
                    int echo = type == 0 ? at : type == 11 ? at + 8 + (answer[at + 8] & 15) * 4 : length;
                    if (echo + 8 > length || answer[echo + 4] != request[4] || answer[echo + 5] != request[5]
                        || answer[echo + 6] != request[6] || answer[echo + 7] != request[7])
                        continue;
                    from = ((IPEndPoint)sender).Address;
                    time = (int)watch.ElapsedMilliseconds;
                    replyTtl = answer[8];
                    return type == 0 ? 0 : ERR_TTLEXPIRED;
                }
            }
            return ERR_NOREPLY;
        }
    }

    public class IcmpClass : Icmp { }

    public class TraceHop
    {
        public int Hop { get; set; }
        public string IP { get; set; } = "";
        public int ResponseTime { get; set; }
        public string Host { get; set; } = "";
    }

    public class TraceRoute : Component
    {
        const int Timeout = 3000;
        IPAddress destination;
        int hop;
        bool arrived;

        public TraceRoute()
        {
            AddErrors(Icmp.ERR_HOSTNOTRESOLVED, "Host name could not be resolved to an IPv4 address",
                Icmp.ERR_NORAWSOCKET, "No raw ICMP socket: ICMP needs root",
                Icmp.ERR_ENDOFROUTE, "End of route: the host has answered or the maximum number of hops is reached");
        }

        public int MaxHops { get; set; } = 30;
        public bool ResolveHostName { get; set; }

        public object FindFirstHop(string host)
        {
            hop = 0;
            arrived = false;
            destination = Resolve(host ?? "", true);
            if (destination == null)
            {
                Done("FindFirstHop", Icmp.ERR_HOSTNOTRESOLVED);
                return null;
            }
            return Probe("FindFirstHop");
        }

        public object FindNextHop()
        {
            return destination == null ? null : Probe("FindNextHop");
        }

        /// <summary>Sends one echo request whose TTL is the next hop number: the router where it
        /// expires, or the host itself, answers.</summary>
        object Probe(string call)
        {
            if (arrived || hop >= MaxHops)
            {
                Done(call, Icmp.ERR_ENDOFROUTE);
                return null;
            }
            hop++;
            IPAddress from;
            int time, ttl;
            int error = Icmp.Echo(destination, hop, Timeout, out from, out time, out ttl);
            if (error == Icmp.ERR_NORAWSOCKET)
            {
                Done(call, error);
                return null;
            }
            arrived = error == 0;
            var result = new TraceHop { Hop = hop, IP = "*", Host = "*" };
            if (from != null)
            {
                result.IP = result.Host = from.ToString();
                result.ResponseTime = time;
                if (ResolveHostName)
                {
                    try { result.Host = Dns.GetHostEntry(from).HostName; }
                    catch (SocketException) { }
                }
            }
            Done(call, 0);
            return result;
        }
    }

    public class TraceRouteClass : TraceRoute { }
}
