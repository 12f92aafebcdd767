// Small working replacement of the outside AxNetwork network component, which can't be had:
// written from its callers in this repository. Radius speaks RFC 2865 itself, over UDP.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Security.Cryptography;
using System.Text;

namespace AxNetwork
{
    public class Radius : Component
    {
        public const int ERR_RADIUS_HOST = 1301;
        public const int ERR_RADIUS_REJECT = 1302;
        public const int ERR_RADIUS_NO_ANSWER = 1303;
        public const int ERR_RADIUS_BAD_ANSWER = 1304;

        const int Port = 1812, Tries = 3, WaitMs = 2000;
        const byte AccessRequest = 1, AccessAccept = 2;
        const byte UserName = 1, UserPassword = 2, NasIdentifier = 32;

        public Radius()
        {
            AddErrors(ERR_RADIUS_HOST, "The RADIUS server's host name could not be resolved",
                ERR_RADIUS_REJECT, "Access rejected by the RADIUS server",
                ERR_RADIUS_NO_ANSWER, "No answer from the RADIUS server",
                ERR_RADIUS_BAD_ANSWER, "The RADIUS server's answer failed the check with the shared secret");
        }

        /// <summary>Sends an Access-Request for the user; LastError is 0 when the server accepts it.</summary>
        public void CheckAccess(string host, string user, string password, string secret)
        {
            IPAddress address = Resolve(host);
            if (address == null)
            {
                Done("CheckAccess", ERR_RADIUS_HOST);
                return;
            }
            byte[] key = Encoding.UTF8.GetBytes(secret ?? "");
            byte[] authenticator = new byte[16];
            using (var random = RandomNumberGenerator.Create())
                random.GetBytes(authenticator);
            byte id = authenticator[0];

            var request = new List<byte> { AccessRequest, id, 0, 0 };
            request.AddRange(authenticator);
            Attribute(request, UserName, Encoding.UTF8.GetBytes(user ?? ""));
            Attribute(request, UserPassword, Hide(Encoding.UTF8.GetBytes(password ?? ""), key, authenticator));
            Attribute(request, NasIdentifier, Encoding.UTF8.GetBytes(Dns.GetHostName()));
            request[2] = (byte)(request.Count >> 8);
            request[3] = (byte)request.Count;
            byte[] packet = request.ToArray();

            using (var udp = new UdpClient(address.AddressFamily))
            {
                udp.Client.ReceiveTimeout = WaitMs;
                var server = new IPEndPoint(address, Port);
                for (int i = 0; i < Tries; i++)
                {
                    udp.Send(packet, packet.Length, server);
                    byte[] answer;
                    try
                    {
                        var from = new IPEndPoint(IPAddress.Any, 0);
                        answer = udp.Receive(ref from);
                    }
                    catch (SocketException)
                    {
                        continue;
                    }
                    if (answer.Length < 20 || answer[1] != id)
                        continue;
                    Done("CheckAccess", !Checked(answer, authenticator, key) ? ERR_RADIUS_BAD_ANSWER
                        : answer[0] == AccessAccept ? 0 : ERR_RADIUS_REJECT);
                    return;
                }
            }
            Done("CheckAccess", ERR_RADIUS_NO_ANSWER);
        }

        static void Attribute(List<byte> packet, byte type, byte[] value)
        {
            packet.Add(type);
            packet.Add((byte)(value.Length + 2));
            packet.AddRange(value);
        }

        /// <summary>User-Password (RFC 2865, 5.2): padded to 16-byte blocks, each XORed with
        /// MD5(secret + the previous block), the first with MD5(secret + request authenticator).</summary>
        static byte[] Hide(byte[] password, byte[] key, byte[] authenticator)
        {
            int length = Math.Min(128, Math.Max(16, (password.Length + 15) / 16 * 16));
            byte[] hidden = new byte[length];
            Array.Copy(password, hidden, Math.Min(password.Length, length));
            byte[] previous = authenticator;
            using (var md5 = MD5.Create())
                for (int block = 0; block < length; block += 16)
                {
                    byte[] mask = md5.ComputeHash(key.Concat(previous).ToArray());
                    for (int i = 0; i < 16; i++)
                        hidden[block + i] ^= mask[i];
                    previous = hidden.Skip(block).Take(16).ToArray();
                }
            return hidden;
        }

        /// <summary>Response Authenticator: MD5(Code + ID + Length + request authenticator + attributes + secret).</summary>
        static bool Checked(byte[] answer, byte[] authenticator, byte[] key)
        {
            int length = (answer[2] << 8) | answer[3];
            if (length < 20 || length > answer.Length)
                return false;
            byte[] signed = answer.Take(4).Concat(authenticator).Concat(answer.Skip(20).Take(length - 20)).Concat(key).ToArray();
            using (var md5 = MD5.Create())
                return md5.ComputeHash(signed).SequenceEqual(answer.Skip(4).Take(16));
        }
    }

    public class RadiusClass : Radius { }
}
