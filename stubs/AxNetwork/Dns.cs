// Small working replacement of the outside AxNetwork network component, which can't be had:
// written from its callers in this repository. DnsClient (NuGet) asks the server over UDP port 53
// (TCP when the answer is truncated).
using System;
using System.Collections.Generic;
using System.Net;
using System.Net.Sockets;
using DnsClient;
using DnsClient.Protocol;

namespace AxNetwork
{
    public class DnsRecord
    {
        public int Type { get; set; }
        public string Name { get; set; } = "";
        public string Address { get; set; } = "";
        public int Preference { get; set; }
        public string MailExchange { get; set; } = "";
        public string NameServer { get; set; } = "";
        public string MailBox { get; set; } = "";
        public long SerialNumber { get; set; }
        public int RefreshInterval { get; set; }
        public int RetryInterval { get; set; }
        public int ExpirationLimit { get; set; }
        public int MinimumTTL { get; set; }
        public int Ttl { get; set; }
    }

    public class DnsServer : Component
    {
        public const int ERR_NOANSWER = 1301;
        public const int ERR_NAMENOTFOUND = 1302;
        public const int ERR_REFUSED = 1303;
        public const int ERR_SERVERNOTRESOLVED = 1304;
        public const int ERR_SERVERERROR = 1305;
        public const int ERR_NOMORERECORDS = 1306;

        readonly List<DnsRecord> records = new List<DnsRecord>();
        int next;

        public DnsServer()
        {
            AddErrors(ERR_NOANSWER, "No answer from the DNS server",
                ERR_NAMENOTFOUND, "Name not found (NXDOMAIN)",
                ERR_REFUSED, "The DNS server refused the query",
                ERR_SERVERNOTRESOLVED, "The DNS server's name could not be resolved",
                ERR_SERVERERROR, "The DNS server answered with an error",
                ERR_NOMORERECORDS, "No more records");
        }

        public string Server { get; set; } = "";

        public override void Clear()
        {
            base.Clear();
            records.Clear();
            next = 0;
        }

        /// <summary>Asks Server for the records of the given type (a DNS type number); an IP address
        /// is asked for by its reverse (in-addr.arpa / ip6.arpa) name.</summary>
        public void Lookup(string host, int type)
        {
            records.Clear();
            next = 0;
            IPAddress server = Resolve(Server ?? "", true);
            if (server == null)
            {
                Done("Lookup", ERR_SERVERNOTRESOLVED);
                return;
            }

            IPAddress ip;
            string name = IPAddress.TryParse(host, out ip) ? ip.GetArpaName() : host;
            var client = new LookupClient(new LookupClientOptions(new IPEndPoint(server, 53))
            {
                UseCache = false, Retries = 1, Timeout = TimeSpan.FromSeconds(3), ContinueOnDnsError = false,
            });
            IDnsQueryResponse response;
            try
            {
                response = client.Query(name, (QueryType)type);
            }
            catch (DnsResponseException)
            {
                Done("Lookup", ERR_NOANSWER);
                return;
            }

            switch (response.Header.ResponseCode)
            {
                case DnsHeaderResponseCode.NoError: break;
                case DnsHeaderResponseCode.NotExistentDomain: Done("Lookup", ERR_NAMENOTFOUND); return;
                case DnsHeaderResponseCode.Refused: Done("Lookup", ERR_REFUSED); return;
                default: Done("Lookup", ERR_SERVERERROR); return;
            }
            foreach (var answer in response.Answers)
                records.Add(ToRecord(answer));
            Done("Lookup", 0);
        }

        public object GetFirstRecord()
        {
            next = 0;
            return GetNextRecord();
        }

        public object GetNextRecord()
        {
            if (next >= records.Count)
            {
                Done("GetNextRecord", ERR_NOMORERECORDS);
                return null;
            }
            Done("GetNextRecord", 0);
            return records[next++];
        }

        static DnsRecord ToRecord(DnsResourceRecord answer)
        {
            var record = new DnsRecord { Type = (int)answer.RecordType, Name = Plain(answer.DomainName), Ttl = answer.InitialTimeToLive };
            if (answer is ARecord)
                record.Address = ((ARecord)answer).Address.ToString();
            else if (answer is AaaaRecord)
                record.Address = ((AaaaRecord)answer).Address.ToString();
            else if (answer is CNameRecord)
                record.Address = Plain(((CNameRecord)answer).CanonicalName);
            else if (answer is PtrRecord)
                record.Address = Plain(((PtrRecord)answer).PtrDomainName);
            else if (answer is NsRecord)
                record.NameServer = Plain(((NsRecord)answer).NSDName);
            else if (answer is MxRecord)
            {
                record.Preference = ((MxRecord)answer).Preference;
                record.MailExchange = Plain(((MxRecord)answer).Exchange);
            }
            else if (answer is SoaRecord)
            {
                var soa = (SoaRecord)answer;
                record.NameServer = Plain(soa.MName);
                record.MailBox = Plain(soa.RName);
                record.SerialNumber = soa.Serial;
                record.RefreshInterval = (int)soa.Refresh;
                record.RetryInterval = (int)soa.Retry;
                record.ExpirationLimit = (int)soa.Expire;
                record.MinimumTTL = (int)soa.Minimum;
            }
            return record;
        }

        static string Plain(DnsString name)
        {
            return name.Value.TrimEnd('.');
        }
    }

    public class DnsServerClass : DnsServer { }
}
