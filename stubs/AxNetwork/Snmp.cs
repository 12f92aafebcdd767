// Small working replacement of the outside AxNetwork network component, which can't be had:
// written from its callers in this repository. SNMP v1 and v2c over UDP, with its own BER
// encoding; names of MIB-II's system group are built in, more come from LoadMibFile.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;

namespace AxNetwork
{
    public class SnmpObject
    {
        public string OID { get; set; } = "";
        public string OIDName { get; set; } = "";
        public string Value { get; set; } = "";
        public int Type { get; set; }

        public void Clear() { OID = ""; OIDName = ""; Value = ""; Type = 0; }
    }

    public class SnmpObjectClass : SnmpObject { }

    public class SnmpManager : Component
    {
        Socket socket;
        string community = "";
        string position;
        int requestId = Environment.TickCount & 0xFFFF;
        readonly Dictionary<string, string> names = Snmp.BuiltInNames();

        public SnmpManager() { Snmp.AddErrors(AddErrors); }

        public int ProtocolVersion { get; set; } = 1;

        public void Initialize() { Done("Initialize", 0); }
        public void Shutdown() { Close(); Done("Shutdown", 0); }

        public override void Clear()
        {
            base.Clear();
            position = null;
        }

        /// <summary>Learns the names of the file's OBJECT IDENTIFIER and OBJECT-TYPE (and kin) assignments.</summary>
        public void LoadMibFile(string file)
        {
            string text;
            try { text = File.ReadAllText(file); }
            catch (Exception e) when (e is IOException || e is UnauthorizedAccessException || e is ArgumentException) { Done("LoadMibFile", Snmp.ERR_MIB_FILE); return; }
            text = Regex.Replace(text, "\"[^\"]*\"|--[^\n]*", " ");
            var pending = Regex.Matches(text, @"(?<![\w-])([a-z][\w-]*)\s+(?:OBJECT\s+IDENTIFIER\s*|(?:OBJECT-TYPE|OBJECT-IDENTITY|MODULE-IDENTITY|NOTIFICATION-TYPE|OBJECT-GROUP|NOTIFICATION-GROUP|MODULE-COMPLIANCE)(?:(?!::=)[\s\S])*)::=\s*\{([^}]*)\}")
                .Cast<Match>().ToList();
            // A parent may be assigned further down the file: repeat until no more names resolve.
            for (int before = -1; pending.Count != before; )
            {
                before = pending.Count;
                pending.RemoveAll(m =>
                {
                    var parts = m.Groups[2].Value.Split((char[])null, StringSplitOptions.RemoveEmptyEntries)
                        .Select(p => Regex.Replace(p, @"^[\w-]*\((\d+)\)$", "$1")).ToList();
                    string oid;
                    if (parts.Count == 0 || !parts.Skip(1).All(p => Regex.IsMatch(p, @"^\d+$"))
                        || !(names.TryGetValue(parts[0], out oid) || Regex.IsMatch(parts[0], @"^\d+$") && (oid = parts[0]) != null))
                        return false;
                    names[m.Groups[1].Value] = string.Join(".", new[] { oid }.Concat(parts.Skip(1)));
                    return true;
                });
            }
            Done("LoadMibFile", 0);
        }

        public void Open(string agent, string community, int port)
        {
            Close();
            IPAddress address = Resolve(agent);
            if (address == null)
            {
                Done("Open", Snmp.ERR_HOST);
                return;
            }
            socket = new Socket(address.AddressFamily, SocketType.Dgram, ProtocolType.Udp);
            socket.Connect(new IPEndPoint(address, port));
            this.community = community;
            Done("Open", 0);
        }

        public object Get(string oid)
        {
            position = Snmp.ToNumbers(oid, names);
            return Request("Get", Snmp.PDU_GET, position, null);
        }

        /// <summary>The object after the last one asked for or returned.</summary>
        public object GetNext()
        {
            return Request("GetNext", Snmp.PDU_GETNEXT, position, null);
        }

        public void Set(ref object snmpObject)
        {
            var wanted = (SnmpObject)snmpObject;
            string oid = Snmp.ToNumbers(wanted.OID, names);
            byte[] value = oid == null ? null : Snmp.EncodeValue(wanted.Type, wanted.Value, names);
            if (oid != null && value == null)
            {
                Done("Set", Snmp.ERR_VALUE);
                return;
            }
            var result = (SnmpObject)Request("Set", Snmp.PDU_SET, oid, value);
            if (LastError == 0)
                snmpObject = result;
        }

        public void Close()
        {
            if (socket != null)
                socket.Close();
            socket = null;
            Done("Close", 0);
        }

        object Request(string call, int pdu, string oid, byte[] value)
        {
            var none = new SnmpObject();
            if (oid == null)
            {
                Done(call, Snmp.ERR_NAME);
                return none;
            }
            if (socket == null)
            {
                Done(call, Snmp.ERR_NOT_OPEN);
                return none;
            }
            int id = ++requestId;
            var varbind = Snmp.Tlv(0x30, Snmp.EncodeOid(oid), value ?? new byte[] { 5, 0 });
            var message = Snmp.Message(ProtocolVersion, community, Snmp.Tlv(pdu, Snmp.Int(id), Snmp.Int(0), Snmp.Int(0), Snmp.Tlv(0x30, varbind)));
            var reply = new byte[65536];
            for (int attempt = 0; attempt < 2; attempt++)
            {
                socket.Send(message);
                var deadline = DateTime.UtcNow.AddMilliseconds(1500);
                while (DateTime.UtcNow < deadline)
                {
                    int n;
                    try
                    {
                        socket.ReceiveTimeout = Math.Max(1, (int)(deadline - DateTime.UtcNow).TotalMilliseconds);
                        n = socket.Receive(reply);
                    }
                    catch (SocketException) { continue; }
                    var answer = Snmp.ParseResponse(reply, n);
                    if (answer == null || answer.Item1 != id)
                        continue;
                    if (answer.Item2 != 0)
                    {
                        Done(call, Snmp.ERR_STATUS + answer.Item2);
                        return none;
                    }
                    var result = answer.Item3;
                    if (result.Type >= 0x80)
                    {
                        Done(call, Snmp.ERR_EXCEPTION + result.Type - 0x80);
                        return none;
                    }
                    result.OIDName = Snmp.ToName(result.OID, names);
                    if (pdu != Snmp.PDU_SET)
                        position = result.OID;
                    Done(call, 0);
                    return result;
                }
            }
            Done(call, Snmp.ERR_NO_ANSWER);
            return none;
        }
    }

    public class SnmpManagerClass : SnmpManager { }

    public class SnmpTrap
    {
        internal readonly List<byte[]> VarBinds = new List<byte[]>();

        public string Host { get; set; } = "";
        public string Community { get; set; } = "public";
        public int Port { get; set; } = 162;
        public int LastError { get; set; }

        /// <summary>Adds an SnmpObject to the trap; LastError tells a name or value that can't be sent.</summary>
        public void AddObject(ref object snmpObject)
        {
            var add = (SnmpObject)snmpObject;
            string oid = Snmp.ToNumbers(add.OID, Snmp.BuiltInNames());
            byte[] value = oid == null ? null : Snmp.EncodeValue(add.Type, add.Value, Snmp.BuiltInNames());
            LastError = oid == null ? Snmp.ERR_NAME : value == null ? Snmp.ERR_VALUE : 0;
            if (LastError == 0)
                VarBinds.Add(Snmp.Tlv(0x30, Snmp.EncodeOid(oid), value));
        }

        public void Clear()
        {
            VarBinds.Clear();
            LastError = 0;
        }
    }

    public class SnmpTrapClass : SnmpTrap { }

    public class SnmpTrapManager : Component
    {
        // The trap that is sent: enterprise-specific trap 1 of "enterprises"; in v2c its
        // snmpTrapOID is enterprise.0.specific, as RFC 3584 maps a v1 trap.
        const string Enterprise = "1.3.6.1.4.1";
        const int SpecificTrap = 1;
        readonly Stopwatch upTime = Stopwatch.StartNew();

        public SnmpTrapManager() { Snmp.AddErrors(AddErrors); }

        public int ProtocolVersion { get; set; } = 1;

        public void Initialize() { upTime.Restart(); Done("Initialize", 0); }
        public void Shutdown() { Done("Shutdown", 0); }

        public void Send(ref object trap)
        {
            var snmpTrap = (SnmpTrap)trap;
            IPAddress address = Resolve(snmpTrap.Host);
            if (address == null)
            {
                Done("Send", Snmp.ERR_HOST);
                return;
            }
            var ticks = Snmp.Unsigned(0x43, (ulong)(upTime.ElapsedMilliseconds / 10));
            using (var socket = new Socket(address.AddressFamily, SocketType.Dgram, ProtocolType.Udp))
            {
                socket.Connect(new IPEndPoint(address, snmpTrap.Port));
                byte[] pdu;
                if (ProtocolVersion == 1)
                {
                    var local = ((IPEndPoint)socket.LocalEndPoint).Address;
                    var agent = local.AddressFamily == AddressFamily.InterNetwork ? local : IPAddress.Loopback;
                    pdu = Snmp.Tlv(0xA4, Snmp.EncodeOid(Enterprise), Snmp.Tlv(0x40, agent.GetAddressBytes()), Snmp.Int(6), Snmp.Int(SpecificTrap),
                        ticks, Snmp.Tlv(0x30, snmpTrap.VarBinds.ToArray()));
                }
                else
                {
                    var head = new[]
                    {
                        Snmp.Tlv(0x30, Snmp.EncodeOid("1.3.6.1.2.1.1.3.0"), ticks),
                        Snmp.Tlv(0x30, Snmp.EncodeOid("1.3.6.1.6.3.1.1.4.1.0"), Snmp.EncodeOid(Enterprise + ".0." + SpecificTrap)),
                    };
                    pdu = Snmp.Tlv(0xA7, Snmp.Int(Environment.TickCount & 0x7FFFFFFF), Snmp.Int(0), Snmp.Int(0), Snmp.Tlv(0x30, head.Concat(snmpTrap.VarBinds).ToArray()));
                }
                socket.Send(Snmp.Message(ProtocolVersion, snmpTrap.Community, pdu));
            }
            Done("Send", 0);
        }
    }

    public class SnmpTrapManagerClass : SnmpTrapManager { }

    /// <summary>BER encoding and decoding of SNMP messages, OIDs and their names, shared by the classes above.</summary>
    static class Snmp
    {
        public const int PDU_GET = 0xA0, PDU_GETNEXT = 0xA1, PDU_SET = 0xA3;
        public const int ERR_NO_ANSWER = 1101, ERR_NAME = 1102, ERR_VALUE = 1103, ERR_HOST = 1104, ERR_NOT_OPEN = 1105,
            ERR_MIB_FILE = 1106, ERR_STATUS = 1110, ERR_EXCEPTION = 1130;

        static readonly string[] statusNames = { "tooBig", "noSuchName", "badValue", "readOnly", "genErr", "noAccess", "wrongType",
            "wrongLength", "wrongEncoding", "wrongValue", "noCreation", "inconsistentValue", "resourceUnavailable", "commitFailed",
            "undoFailed", "authorizationError", "notWritable", "inconsistentName" };

        public static void AddErrors(Action<object[]> add)
        {
            var errors = new List<object>
            {
                ERR_NO_ANSWER, "No answer from the SNMP agent (is the community right?)",
                ERR_NAME, "The OID is no number and no name that a loaded MIB holds",
                ERR_VALUE, "The value does not fit the object's data type",
                ERR_HOST, "The host name can't be resolved",
                ERR_NOT_OPEN, "No agent is open",
                ERR_MIB_FILE, "The MIB file can't be read",
                ERR_EXCEPTION, "The agent has no such object (noSuchObject)",
                ERR_EXCEPTION + 1, "The agent has no such instance (noSuchInstance)",
                ERR_EXCEPTION + 2, "No more objects in the agent's view (endOfMibView)",
            };
            for (int i = 0; i < statusNames.Length; i++)
                errors.AddRange(new object[] { ERR_STATUS + i + 1, "The agent answered with error status " + statusNames[i] });
            add(errors.ToArray());
        }

        public static Dictionary<string, string> BuiltInNames()
        {
            var names = new Dictionary<string, string>
            {
                { "iso", "1" }, { "org", "1.3" }, { "dod", "1.3.6" }, { "internet", "1.3.6.1" }, { "mgmt", "1.3.6.1.2" },
                { "mib-2", "1.3.6.1.2.1" }, { "system", "1.3.6.1.2.1.1" }, { "enterprises", "1.3.6.1.4.1" },
            };
            string[] system = { "sysDescr", "sysObjectID", "sysUpTime", "sysContact", "sysName", "sysLocation", "sysServices", "sysORLastChange", "sysORTable" };
            for (int i = 0; i < system.Length; i++)
                names[system[i]] = "1.3.6.1.2.1.1." + (i + 1);
            names["sysOREntry"] = "1.3.6.1.2.1.1.9.1";
            string[] entry = { "sysORIndex", "sysORID", "sysORDescr", "sysORUpTime" };
            for (int i = 0; i < entry.Length; i++)
                names[entry[i]] = "1.3.6.1.2.1.1.9.1." + (i + 1);
            return names;
        }

        /// <summary>"system.sysName.0", "SNMPv2-MIB::sysName.0" or ".1.3.6.1.2.1.1.5.0" as dotted numbers; null for an unknown name.</summary>
        public static string ToNumbers(string oid, Dictionary<string, string> names)
        {
            oid = (oid ?? "").Trim();
            oid = oid.Substring(oid.LastIndexOf("::", StringComparison.Ordinal) + 1).TrimStart(':', '.');
            var numbers = new List<string>();
            foreach (var label in oid.Split('.'))
            {
                uint n;
                string known;
                if (uint.TryParse(label, out n))
                    numbers.Add(label);
                else if (names.TryGetValue(label, out known))
                    numbers = new List<string> { known };
                else
                    return null;
            }
            var result = string.Join(".", numbers);
            return result.Contains(".") ? result : null;
        }

        /// <summary>The longest known name that starts the OID, followed by the rest of its numbers.</summary>
        public static string ToName(string oid, Dictionary<string, string> names)
        {
            var best = names.Where(n => oid == n.Value || oid.StartsWith(n.Value + ".", StringComparison.Ordinal))
                .OrderByDescending(n => n.Value.Length).FirstOrDefault();
            return best.Key == null ? oid : best.Key + oid.Substring(best.Value.Length);
        }

        public static byte[] Tlv(int tag, params byte[][] parts)
        {
            int length = parts.Sum(p => p.Length);
            var bytes = new List<byte> { (byte)tag };
            if (length < 128)
                bytes.Add((byte)length);
            else
            {
                var size = BitConverter.GetBytes(length).Reverse().SkipWhile(b => b == 0).ToArray();
                bytes.Add((byte)(0x80 | size.Length));
                bytes.AddRange(size);
            }
            foreach (var p in parts)
                bytes.AddRange(p);
            return bytes.ToArray();
        }

        public static byte[] Int(long value)
        {
            var bytes = BitConverter.GetBytes(value).Reverse().ToList();
            while (bytes.Count > 1 && (bytes[0] == 0 && bytes[1] < 0x80 || bytes[0] == 0xFF && bytes[1] >= 0x80))
                bytes.RemoveAt(0);
            return Tlv(2, bytes.ToArray());
        }

        public static byte[] Unsigned(int tag, ulong value)
        {
            var bytes = BitConverter.GetBytes(value).Reverse().SkipWhile(b => b == 0).ToList();
            if (bytes.Count == 0 || bytes[0] >= 0x80)
                bytes.Insert(0, 0);
            return Tlv(tag, bytes.ToArray());
        }

        public static byte[] EncodeOid(string oid)
        {
            var arcs = oid.Split('.').Select(uint.Parse).ToList();
            var bytes = new List<byte>();
            arcs[1] += arcs[0] * 40;
            foreach (var arc in arcs.Skip(1))
            {
                var part = new List<byte> { (byte)(arc & 0x7F) };
                for (uint rest = arc >> 7; rest != 0; rest >>= 7)
                    part.Insert(0, (byte)(0x80 | rest & 0x7F));
                bytes.AddRange(part);
            }
            return Tlv(6, bytes.ToArray());
        }

        public static byte[] Message(int version, string community, byte[] pdu)
        {
            return Tlv(0x30, Int(version == 1 ? 0 : 1), Tlv(4, Encoding.UTF8.GetBytes(community ?? "")), pdu);
        }

        /// <summary>A value as text in the BER form of an nwSNMP_TYPE_*; null when it doesn't fit the type.</summary>
        public static byte[] EncodeValue(int type, string text, Dictionary<string, string> names)
        {
            text = text ?? "";
            long number;
            ulong unsigned;
            IPAddress ip;
            switch (type)
            {
                case 2:
                    return long.TryParse(text, out number) && number >= int.MinValue && number <= int.MaxValue ? Int(number) : null;
                case 4:
                    return Tlv(4, Encoding.UTF8.GetBytes(text));
                case 3:
                case 68:
                    var hex = Regex.Replace(text, @"[\s:]", "");
                    if (hex.Length % 2 != 0 || !Regex.IsMatch(hex, "^[0-9A-Fa-f]*$"))
                        return null;
                    return Tlv(type == 3 ? 4 : 68, Enumerable.Range(0, hex.Length / 2).Select(i => Convert.ToByte(hex.Substring(i * 2, 2), 16)).ToArray());
                case 5:
                    return Tlv(5);
                case 6:
                    var oid = ToNumbers(text, names);
                    return oid == null ? null : EncodeOid(oid);
                case 64:
                    return IPAddress.TryParse(text, out ip) && ip.AddressFamily == AddressFamily.InterNetwork ? Tlv(64, ip.GetAddressBytes()) : null;
                case 65:
                case 66:
                case 67:
                case 71:
                    return ulong.TryParse(text, out unsigned) && unsigned <= uint.MaxValue ? Unsigned(type == 71 ? 66 : type, unsigned) : null;
                case 70:
                    return ulong.TryParse(text, out unsigned) ? Unsigned(70, unsigned) : null;
            }
            return null;
        }

        /// <summary>Request id, error status and the first variable of a Response-PDU; null for anything else.</summary>
        public static Tuple<int, int, SnmpObject> ParseResponse(byte[] data, int length)
        {
            try
            {
                int at = 0;
                var message = Read(data, ref at, length);
                at = message.Item2;
                Read(data, ref at, length);
                Read(data, ref at, length);
                var pdu = Read(data, ref at, length);
                if (pdu.Item1 != 0xA2)
                    return null;
                at = pdu.Item2;
                int id = (int)Signed(data, Read(data, ref at, length));
                int status = (int)Signed(data, Read(data, ref at, length));
                Read(data, ref at, length);
                var list = Read(data, ref at, length);
                at = list.Item2;
                var varbind = Read(data, ref at, length);
                at = varbind.Item2;
                var name = Read(data, ref at, length);
                var value = Read(data, ref at, length);
                return Tuple.Create(id, status, new SnmpObject { OID = DecodeOid(data, name), Type = value.Item1, Value = DecodeValue(data, value) });
            }
            catch (IndexOutOfRangeException) { return null; }
        }

        /// <summary>Reads a tag and length at the position; gives tag, start and end of the contents, and moves past them.</summary>
        static Tuple<int, int, int> Read(byte[] data, ref int at, int limit)
        {
            if (at + 2 > limit)
                throw new IndexOutOfRangeException();
            int tag = data[at++];
            int length = data[at++];
            if (length >= 0x80)
            {
                int count = length & 0x7F;
                length = 0;
                while (count-- > 0)
                    length = length << 8 | data[at++];
            }
            if (length < 0 || at + length > limit)
                throw new IndexOutOfRangeException();
            var result = Tuple.Create(tag, at, at + length);
            at += length;
            return result;
        }

        static long Signed(byte[] data, Tuple<int, int, int> tlv)
        {
            long value = tlv.Item3 > tlv.Item2 && data[tlv.Item2] >= 0x80 ? -1 : 0;
            for (int i = tlv.Item2; i < tlv.Item3; i++)
                value = value << 8 | data[i];
            return value;
        }

        static string DecodeOid(byte[] data, Tuple<int, int, int> tlv)
        {
            var arcs = new List<ulong>();
            ulong arc = 0;
            for (int i = tlv.Item2; i < tlv.Item3; i++)
            {
                arc = arc << 7 | (ulong)(data[i] & 0x7F);
                if (data[i] >= 0x80)
                    continue;
                if (arcs.Count == 0)
                    arcs.AddRange(new[] { Math.Min(arc / 40, 2), arc - Math.Min(arc / 40, 2) * 40 });
                else
                    arcs.Add(arc);
                arc = 0;
            }
            return string.Join(".", arcs);
        }

        static string DecodeValue(byte[] data, Tuple<int, int, int> tlv)
        {
            var bytes = data.Skip(tlv.Item2).Take(tlv.Item3 - tlv.Item2).ToArray();
            switch (tlv.Item1)
            {
                case 2:
                    return Signed(data, tlv).ToString();
                case 4:
                    var text = Encoding.UTF8.GetString(bytes);
                    return text.All(c => !char.IsControl(c) || c == '\r' || c == '\n' || c == '\t') && text.IndexOf('\uFFFD') < 0 ? text : Hex(bytes);
                case 6:
                    return DecodeOid(data, tlv);
                case 64:
                    return string.Join(".", bytes);
                case 65:
                case 66:
                case 67:
                case 70:
                    return bytes.Aggregate(0UL, (v, b) => v << 8 | b).ToString();
                case 5:
                case 0x80:
                case 0x81:
                case 0x82:
                    return "";
            }
            return Hex(bytes);
        }

        static string Hex(byte[] bytes)
        {
            return string.Join(" ", bytes.Select(b => b.ToString("X2")));
        }
    }
}
