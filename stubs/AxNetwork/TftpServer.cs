// Small working replacement of the outside AxNetwork network component, which can't be had:
// written from its callers in this repository. A TFTP client (RFC 1350) over UDP.
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;

namespace AxNetwork
{
    public class TftpServer : Component
    {
        const int ERR_HOST = 1301, ERR_NO_ANSWER = 1302, ERR_LOCAL_FILE = 1303, ERR_SERVER = 1310;
        const int BLOCK_SIZE = 512, TIMEOUT_MS = 1000, TRIES = 5;

        UdpClient udp;
        IPEndPoint peer;
        bool peerKnown;

        public TftpServer()
        {
            AddErrors(ERR_HOST, "The host name does not resolve",
                ERR_NO_ANSWER, "No answer from the TFTP server",
                ERR_LOCAL_FILE, "The local file can't be used");
        }

        public int HostPort { get; set; } = 69;
        public bool BinaryTransfer { get; set; } = true;

        public void Get(string host, string remoteFile, string localFile)
        {
            Done("Get", Session(host, () =>
            {
                var data = new MemoryStream();
                var packet = Request(1, remoteFile);
                for (int block = 1; ; block++)
                {
                    var reply = Exchange(packet, 3, block);
                    data.Write(reply, 4, reply.Length - 4);
                    packet = new byte[] { 0, 4, (byte)(block >> 8), (byte)block };
                    if (reply.Length - 4 < BLOCK_SIZE)
                        break;
                }
                udp.Send(packet, packet.Length, peer);
                LocalFile(() => File.WriteAllBytes(localFile, BinaryTransfer ? data.ToArray() : FromNetascii(data.ToArray())));
            }));
        }

        public void Put(string host, string localFile, string remoteFile)
        {
            Done("Put", Session(host, () =>
            {
                byte[] data = null;
                LocalFile(() => data = File.ReadAllBytes(localFile));
                if (!BinaryTransfer)
                    data = ToNetascii(data);
                Exchange(Request(2, remoteFile), 4, 0);
                for (int block = 1, offset = 0; ; block++, offset += BLOCK_SIZE)
                {
                    int count = Math.Min(BLOCK_SIZE, data.Length - offset);
                    var packet = new byte[4 + count];
                    packet[1] = 3;
                    packet[2] = (byte)(block >> 8);
                    packet[3] = (byte)block;
                    Buffer.BlockCopy(data, offset, packet, 4, count);
                    Exchange(packet, 4, block);
                    if (count < BLOCK_SIZE)
                        break;
                }
            }));
        }

        /// <summary>Resolves the host, runs one transfer on a fresh socket and returns its error code.</summary>
        int Session(string host, Action transfer)
        {
            IPAddress address = Resolve(host);
            if (address == null)
                return ERR_HOST;
            try
            {
                using (udp = new UdpClient(address.AddressFamily))
                {
                    peer = new IPEndPoint(address, HostPort);
                    peerKnown = false;
                    transfer();
                }
                return 0;
            }
            catch (Failure f)
            {
                return f.Code;
            }
        }

        /// <summary>Sends a packet and waits for the answer with the given opcode and block number,
        /// sending it again after each timeout. The first answer fixes the server's port (its TID).</summary>
        byte[] Exchange(byte[] packet, int opcode, int block)
        {
            for (int tries = 0; tries < TRIES; tries++)
            {
                udp.Send(packet, packet.Length, peer);
                var deadline = DateTime.UtcNow.AddMilliseconds(TIMEOUT_MS);
                for (int wait; (wait = (int)(deadline - DateTime.UtcNow).TotalMilliseconds) > 0; )
                {
                    udp.Client.ReceiveTimeout = wait;
                    IPEndPoint from = null;
                    byte[] reply;
                    try
                    {
                        reply = udp.Receive(ref from);
                    }
                    catch (SocketException)
                    {
                        break;
                    }
                    if (reply.Length < 4 || !from.Address.Equals(peer.Address) || (peerKnown && from.Port != peer.Port))
                        continue;
                    peer = from;
                    peerKnown = true;
                    if (reply[1] == 5)
                    {
                        int code = ERR_SERVER + (reply[2] << 8 | reply[3]);
                        AddErrors(code, "TFTP server error: " + Encoding.ASCII.GetString(reply, 4, reply.Length - 4).TrimEnd('\0'));
                        throw new Failure(code);
                    }
                    if (reply[0] == 0 && reply[1] == opcode && (reply[2] << 8 | reply[3]) == (block & 0xFFFF))
                        return reply;
                }
            }
            throw new Failure(ERR_NO_ANSWER);
        }

        byte[] Request(int opcode, string file)
        {
            var text = Encoding.ASCII.GetBytes(file + "\0" + (BinaryTransfer ? "octet" : "netascii") + "\0");
            return new byte[] { 0, (byte)opcode }.Concat(text).ToArray();
        }

        void LocalFile(Action action)
        {
            try
            {
                action();
            }
            catch (Exception e) when (e is IOException || e is UnauthorizedAccessException || e is ArgumentException || e is NotSupportedException)
            {
                AddErrors(ERR_LOCAL_FILE, "The local file can't be used: " + e.Message);
                throw new Failure(ERR_LOCAL_FILE);
            }
        }

        /// <summary>Netascii: a line ends in CR LF, a lone CR is sent as CR NUL.</summary>
        static byte[] ToNetascii(byte[] data)
        {
            return data.SelectMany(b => b == '\n' ? new byte[] { 13, 10 } : b == '\r' ? new byte[] { 13, 0 } : new[] { b }).ToArray();
        }

        static byte[] FromNetascii(byte[] data)
        {
            var local = new MemoryStream();
            for (int i = 0; i < data.Length; i++)
                if (data[i] == '\r' && i + 1 < data.Length && (data[i + 1] == '\n' || data[i + 1] == 0))
                    local.WriteByte(data[++i] == 0 ? (byte)'\r' : (byte)'\n');
                else
                    local.WriteByte(data[i]);
            return local.ToArray();
        }

        class Failure : Exception
        {
            public readonly int Code;
            public Failure(int code) { Code = code; }
        }
    }

    public class TftpServerClass : TftpServer { }
}
