/*
 * Reads, walks and writes single SNMP values on an agent through SnmpManager. Each button handler
 * sets the protocol version from the drop-down, calls Initialize and Open, and then makes its own
 * request. It moves to each next step only while the error code stays 0, so the result box shows
 * either the first failure or success. Every handler calls Close at the end, whatever happened.
 * The data type box links the calls: a read writes a type name into it, and a write turns that
 * name back into a numeric type through the two mapping methods.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using AxNetwork;

namespace AxNetworkCSharp
{
    public class SnmpPage : System.Web.UI.Page
    {
        protected System.Web.UI.HtmlControls.HtmlForm Form1;
        protected Label ctlInfo;
        protected Label RemoteAgent;
        protected TextBox ctlAgent;
        protected TextBox ctlPort;
        protected Label Community;
        protected TextBox ctlCommunity;
        protected Label Protocol;
        protected DropDownList ctlProtocol;
        protected Label OIDObjectID;
        protected TextBox ctlOID;
        protected Button ctlGet;
        protected Button ctlGetNext;
        protected Label Result;
        protected TextBox ctlResult;
        protected Label DataType;
        protected TextBox ctlDataType;
        protected Label DataValue;
        protected TextBox ctlDataValue;
        protected Label NewDataValue;
        protected TextBox ctlNewDataValue;
        protected Button ctlSet;

        /// <summary>
        /// Both objects are created anew with each request. The handlers configure and close the
        /// manager within a single click, so nothing depends on earlier clicks.
        /// </summary>
        public SnmpManager objSnmpManager = new SnmpManager();
        public NwConstants objConstants = new NwConstants();
        
        protected void Page_Load(object sender, EventArgs e)
        {
            if (!IsPostBack)
            {
                ctlInfo.Text = String.Format("Module [{0}]; Build [{1}]", objSnmpManager.Module, objSnmpManager.Build);

                ctlAgent.Text = "localhost";
                ctlPort.Text = "161";
                ctlCommunity.Text = "public";
                ctlOID.Text = "system.sysName.0";

                // The items are cleared first so the list holds exactly these two entries. The
                // handlers compare the selected text with "SNMP v1" and treat any other choice as
                // v2c.
                ctlProtocol.Items.Clear();
                ctlProtocol.Items.Add("SNMP v2c");
                ctlProtocol.Items.Add("SNMP v1");

                ctlResult.Text = "";
                ctlDataType.Text = "";
                ctlDataValue.Text = "";
            }
        }

        protected void ctlGet_Click(object sender, EventArgs e)
        {
            objSnmpManager.Clear();

            objSnmpManager.ProtocolVersion = ctlProtocol.SelectedItem.Text == "SNMP v1" ? objConstants.nwSNMP_VERSION_V1 : objConstants.nwSNMP_VERSION_V2C;

            objSnmpManager.Initialize();

            // nLastError holds the first nonzero code. Once it is set, later steps are skipped,
            // and it is the value the result box reports.
            int nLastError = objSnmpManager.LastError;

            if (nLastError == 0)
            {
                objSnmpManager.Open(ctlAgent.Text, ctlCommunity.Text, int.Parse(ctlPort.Text));
                nLastError = objSnmpManager.LastError;
            }

            SnmpObject snmpObj = null;
            if (nLastError == 0)
            {
                // Get returns a plain object that is cast to SnmpObject. The object is read only
                // while the code stays 0, because snmpObj is still null otherwise.
                snmpObj = (SnmpObject)objSnmpManager.Get(ctlOID.Text);
                nLastError = objSnmpManager.LastError;
            }

            if (nLastError == 0)
            {
                // The OID box takes the OID from the returned object rather than keeping the typed
                // text.
                ctlOID.Text = snmpObj.OID;
                ctlDataType.Text = GetTypeString(snmpObj.Type);
                ctlDataValue.Text = snmpObj.Value;
            }

            ctlResult.Text = String.Format("{0}: {1}", nLastError, objSnmpManager.GetErrorDescription(nLastError));

            // Close is called even when Initialize or Open failed.
            objSnmpManager.Close();
        }

        protected void ctlGetNext_Click(object sender, EventArgs e)
        {
            // The typed OID is kept so the box is left unchanged when any step fails.
            string strOID = ctlOID.Text;

            objSnmpManager.ProtocolVersion = ctlProtocol.SelectedItem.Text == "SNMP v1" ? objConstants.nwSNMP_VERSION_V1 : objConstants.nwSNMP_VERSION_V2C;

            objSnmpManager.Initialize();

            int nLastError = objSnmpManager.LastError;

            if (nLastError == 0)
            {
                objSnmpManager.Open(ctlAgent.Text, ctlCommunity.Text, int.Parse(ctlPort.Text));
                nLastError = objSnmpManager.LastError;
            }

            SnmpObject snmpObj = null;
            if (nLastError == 0)
            {
                // GetNext below is called without an OID, and only after this Get on the typed OID
                // has succeeded.
                snmpObj = (SnmpObject)objSnmpManager.Get(ctlOID.Text);
                nLastError = objSnmpManager.LastError;
            }

            if (nLastError == 0)
            {
                snmpObj = (SnmpObject) objSnmpManager.GetNext();
                nLastError = objSnmpManager.LastError;
            }

            if (nLastError == 0)
            {
                ctlDataType.Text = GetTypeString(snmpObj.Type);
                ctlDataValue.Text = snmpObj.Value;
                // The returned OID goes back into the box, so the next click starts its Get from
                // there. Repeated clicks therefore walk forward one object at a time.
                strOID = snmpObj.OID;
            }

            ctlOID.Text = strOID;

            ctlResult.Text = String.Format("{0}: {1}", nLastError, objSnmpManager.GetErrorDescription(nLastError));

            objSnmpManager.Close();
        }

        /// <summary>
        /// Turns a type name shown in the data type box back into its numeric constant; it is the
        /// inverse of GetTypeString for the thirteen names listed. Any other text, including
        /// "UNKNOWN" or an empty box, returns 0.
        /// </summary>
        private int GetTypeNwConstant(string strType)
        {
            switch (strType)
            {
                case "nwSNMP_TYPE_INTEGER32":
                    return objConstants.nwSNMP_TYPE_INTEGER32;
                case "nwSNMP_TYPE_BITS":
                    return objConstants.nwSNMP_TYPE_BITS;
                case "nwSNMP_TYPE_OCTETSTRING":
                    return objConstants.nwSNMP_TYPE_OCTETSTRING;
                case "nwSNMP_TYPE_NULL":
                    return objConstants.nwSNMP_TYPE_NULL;
                case "nwSNMP_TYPE_OBJECTIDENTIFIER":
                    return objConstants.nwSNMP_TYPE_OBJECTIDENTIFIER;
                case "nwSNMP_TYPE_SEQUENCE":
                    return objConstants.nwSNMP_TYPE_SEQUENCE;
                case "nwSNMP_TYPE_IPADDRESS":
                    return objConstants.nwSNMP_TYPE_IPADDRESS;
                case "nwSNMP_TYPE_COUNTER32":
                    return objConstants.nwSNMP_TYPE_COUNTER32;
                case "nwSNMP_TYPE_GAUGE32":
                    return objConstants.nwSNMP_TYPE_GAUGE32;
                case "nwSNMP_TYPE_TIMETICKS":
                    return objConstants.nwSNMP_TYPE_TIMETICKS;
                case "nwSNMP_TYPE_OPAQUE":
                    return objConstants.nwSNMP_TYPE_OPAQUE;
                case "nwSNMP_TYPE_COUNTER64":
                    return objConstants.nwSNMP_TYPE_COUNTER64;
                case "nwSNMP_TYPE_UNSIGNED32":
                    return objConstants.nwSNMP_TYPE_UNSIGNED32;
                default:
                    return 0;
            }
        }

        /// <summary>
        /// Maps a numeric type returned by the agent to the constant's name for display. The checks
        /// run in order and the first equal constant wins; a value that matches none gives
        /// "UNKNOWN".
        /// </summary>
        private string GetTypeString(int numType)
        {
            if (numType == objConstants.nwSNMP_TYPE_INTEGER32)
                return "nwSNMP_TYPE_INTEGER32";
            if (numType == objConstants.nwSNMP_TYPE_BITS)
                return "nwSNMP_TYPE_BITS";
            if (numType == objConstants.nwSNMP_TYPE_OCTETSTRING)
                return "nwSNMP_TYPE_OCTETSTRING";
            if (numType == objConstants.nwSNMP_TYPE_NULL)
                return "nwSNMP_TYPE_NULL";
            if (numType == objConstants.nwSNMP_TYPE_OBJECTIDENTIFIER)
                return "nwSNMP_TYPE_OBJECTIDENTIFIER";
            if (numType == objConstants.nwSNMP_TYPE_SEQUENCE)
                return "nwSNMP_TYPE_SEQUENCE";
            if (numType == objConstants.nwSNMP_TYPE_IPADDRESS)
                return "nwSNMP_TYPE_IPADDRESS";
            if (numType == objConstants.nwSNMP_TYPE_COUNTER32)
                return "nwSNMP_TYPE_COUNTER32";
            if (numType == objConstants.nwSNMP_TYPE_GAUGE32)
                return "nwSNMP_TYPE_GAUGE32";
            if (numType == objConstants.nwSNMP_TYPE_TIMETICKS)
                return "nwSNMP_TYPE_TIMETICKS";
            if (numType == objConstants.nwSNMP_TYPE_OPAQUE)
                return "nwSNMP_TYPE_OPAQUE";
            if (numType == objConstants.nwSNMP_TYPE_COUNTER64)
                return "nwSNMP_TYPE_COUNTER64";
            if (numType == objConstants.nwSNMP_TYPE_UNSIGNED32)
                return "nwSNMP_TYPE_UNSIGNED32";

            return "UNKNOWN";
        }


        protected void ctlSet_Click(object sender, EventArgs e)
        {
            objSnmpManager.Clear();

            objSnmpManager.ProtocolVersion = ctlProtocol.SelectedItem.Text == "SNMP v1" ? objConstants.nwSNMP_VERSION_V1 : objConstants.nwSNMP_VERSION_V2C;

            objSnmpManager.Initialize();

            int nLastError = objSnmpManager.LastError;

            if (nLastError == 0)
            {
                objSnmpManager.Open(ctlAgent.Text, ctlCommunity.Text, int.Parse(ctlPort.Text));
                nLastError = objSnmpManager.LastError;
            }

            // The object is built before the error check, but it is sent only when Initialize and
            // Open succeeded.
            SnmpObject snmpObj = new SnmpObject();
            snmpObj.Clear();
            snmpObj.Value = ctlNewDataValue.Text;
            snmpObj.OID = ctlOID.Text;
            // The type comes from the box that a prior Get or GetNext filled. If the box holds
            // text GetTypeNwConstant does not know, the type sent is 0.
            snmpObj.Type = GetTypeNwConstant(ctlDataType.Text);

            if (nLastError == 0)
            {
                // Set takes its argument by ref as object, so the value is passed through an
                // object-typed local and cast back afterwards to read what Set left there.
                object newSnmpObj = snmpObj;
                objSnmpManager.Set(ref newSnmpObj);

                snmpObj = (SnmpObject)newSnmpObj; 
                nLastError = objSnmpManager.LastError;
            }

            if (nLastError == 0)
            {
                // On success, the boxes show the type and value held by the object after Set.
                ctlDataType.Text = GetTypeString(snmpObj.Type);
                ctlDataValue.Text = snmpObj.Value;
            }

            ctlResult.Text = String.Format("{0}: {1}", nLastError, objSnmpManager.GetErrorDescription(nLastError));

            objSnmpManager.Close();
        }
    }
}
