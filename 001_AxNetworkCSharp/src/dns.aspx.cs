/*
 * Web page that asks a chosen DNS server for every record type of a host and prints each returned
 * record as text. On the first request it shows the component's module and build and fills in a
 * sample server and host. Clicking lookup resets the DnsServer object, sets the server and runs
 * Lookup with the ANY type. It then walks the results with GetFirstRecord and GetNextRecord,
 * formatting each record through GetDnsRecordInfo, and finally shows the lookup's error code and
 * description.
 */
using System;

namespace AxNetworkCSharp
{
    public class dns : System.Web.UI.Page
    {
        protected System.Web.UI.HtmlControls.HtmlForm Form1;
        protected System.Web.UI.WebControls.Label ctlInfo;
        protected System.Web.UI.WebControls.Label DNSServer;
        protected System.Web.UI.WebControls.TextBox ctlDnsServer;
        protected System.Web.UI.WebControls.Label Label6;
        protected System.Web.UI.WebControls.TextBox ctlHost;
        protected System.Web.UI.WebControls.Button ctlLookup;
        protected System.Web.UI.WebControls.Label Resultlbl;
        protected System.Web.UI.WebControls.TextBox ctlResult;
        protected System.Web.UI.WebControls.Label Results;
        protected System.Web.UI.WebControls.TextBox ctlQueryResults;

        protected void Page_Load(object sender, EventArgs e)
        {
            // Defaults are written only on the first request; on a postback the boxes keep what
            // the user typed.
            if (!IsPostBack)
            {
                // Initialize the display
                ctlInfo.Text = String.Format("Module [{0}]; Build [{1}]", objDnsServer.Module, objDnsServer.Build);
                ctlDnsServer.Text = "ns1.provider.example";
                ctlHost.Text = "sample.example";
                ctlResult.Text = String.Empty;
                ctlQueryResults.Text = String.Empty;
            }
        }

        protected void ctlLookup_Click(object sender, EventArgs e)
        {
            // The text box keeps its old contents across postbacks and the loop below appends to
            // it, so it is emptied first to stop an earlier lookup's records from piling up.
            ctlQueryResults.Text = "";
            objDnsServer.Clear();
            objDnsServer.Server = ctlDnsServer.Text;
            objDnsServer.Lookup(ctlHost.Text, objConstants.nwDNS_TYPE_ANY);
            // The lookup's code is saved here because GetFirstRecord and GetNextRecord overwrite
            // LastError; the result line reports this saved value, not the code that ends the
            // loop.
            int lError = objDnsServer.LastError;

            if (lError == 0)
            {
                AxNetwork.DnsRecord objDnsRecord = (AxNetwork.DnsRecord)objDnsServer.GetFirstRecord();
                // The loop stops as soon as a fetch leaves LastError nonzero, and the record from
                // that fetch is not formatted; if the first fetch fails, nothing is printed.
                while (objDnsServer.LastError == 0)
                {
                    ctlQueryResults.Text = ctlQueryResults.Text + GetDnsRecordInfo(objDnsRecord);
                    objDnsRecord = (AxNetwork.DnsRecord)objDnsServer.GetNextRecord();
                }
            }

            ctlResult.Text = lError + ": " + objDnsServer.GetErrorDescription(lError); 
        }

        /// <summary>
        /// Builds one CRLF-separated "label : value" block for a record, choosing fields by type.
        /// The Address property serves A, AAAA, CNAME and PTR records under different labels. For
        /// example, an A record gives the Type, Name, IPv4 Address and TTL lines, followed by a
        /// blank line. A type that matches no branch gets only the TTL line.
        /// </summary>
        private String GetDnsRecordInfo(AxNetwork.DnsRecord objDnsRecord)
        {
            String Info = "";

            if (objDnsRecord.Type == objConstants.nwDNS_TYPE_A)
            {
                Info += "Type             : A\r\n";
                Info += "Name             : " + objDnsRecord.Name + "\r\n";
                Info += "IPv4 Address     : " + objDnsRecord.Address + "\r\n";
            }
            else if (objDnsRecord.Type == objConstants.nwDNS_TYPE_AAAA)
            {
                Info += "Type             : AAAA\r\n";
                Info += "Name             : " + objDnsRecord.Name + "\r\n";
                Info += "IPv6 Address     : " + objDnsRecord.Address + "\r\n";
            }
            else if (objDnsRecord.Type == objConstants.nwDNS_TYPE_CNAME)
            {
                Info += "Type             : CNAME\r\n";
                Info += "Name             : " + objDnsRecord.Name + "\r\n";
                Info += "Alias            : " + objDnsRecord.Address + "\r\n";
            }
            else if (objDnsRecord.Type == objConstants.nwDNS_TYPE_MX)
            {
                Info += "Type             : MX\r\n";
                Info += "Name             : " + objDnsRecord.Name + "\r\n";
                Info += "Preference       : " + objDnsRecord.Preference + "\r\n";
                Info += "Mail Exchange    : " + objDnsRecord.MailExchange + "\r\n";
            }
            else if (objDnsRecord.Type == objConstants.nwDNS_TYPE_NS)
            {
                Info += "Type             : NS\r\n";
                Info += "Name             : " + objDnsRecord.Name + "\r\n";
                Info += "Name Server      : " + objDnsRecord.NameServer + "\r\n";
            }
            else if (objDnsRecord.Type == objConstants.nwDNS_TYPE_PTR)
            {
                Info += "Type             : PTR\r\n";
                Info += "Name             : " + objDnsRecord.Name + "\r\n";
                Info += "Host             : " + objDnsRecord.Address + "\r\n";
            }
            else if (objDnsRecord.Type == objConstants.nwDNS_TYPE_SOA)
            {
                Info += "Type             : SOA\r\n";
                Info += "Name             : " + objDnsRecord.Name + "\r\n";
                Info += "Name Server      : " + objDnsRecord.NameServer + "\r\n";
                Info += "MailBox          : " + objDnsRecord.MailBox + "\r\n";
                Info += "Serial           : " + objDnsRecord.SerialNumber + "\r\n";
                Info += "Refresh          : " + objDnsRecord.RefreshInterval + "\r\n";
                Info += "Retry Interval   : " + objDnsRecord.RetryInterval + "\r\n";
                Info += "Expiration Limit : " + objDnsRecord.ExpirationLimit + "\r\n";
                Info += "Minimum TTL      : " + objDnsRecord.MinimumTTL + "\r\n";
            }

            // Every record gets this line, even one whose type matched no branch; the doubled CRLF
            // leaves a blank line between records.
            Info += "TTL              : " + objDnsRecord.Ttl + "\r\n\r\n";

            return Info;
        }

        /// <summary>
        /// ASP.NET builds a new page object for each request, so this component exists only for the
        /// request that uses it.
        /// </summary>
        public AxNetwork.DnsServer      objDnsServer    = new AxNetwork.DnsServer();
        public AxNetwork.NwConstants    objConstants    = new AxNetwork.NwConstants();
    }
}
