/*
 * A web page that sends one SNMP trap carrying a single object, built from the agent, port,
 * community, protocol version, OID, data type and value in the form. ctlGet_Click initializes
 * objSnmpTrapManager, builds an SnmpTrap holding one SnmpObject, sends it through the manager, and
 * calls Shutdown at the end. GetTypeCode turns the data type chosen in the drop-down into the
 * matching numeric constant from objConstants. The error code shown comes from whichever step
 * failed first, or from Send.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;

namespace AxNetworkCSharp
{
    public class snmptrap : System.Web.UI.Page
    {
        protected HtmlForm Form1;
        protected Label ctlInfo;
        protected Label RemoteAgent;
        protected TextBox ctlAgent;
        protected TextBox ctlPort;
        protected Label Community;
        protected TextBox ctlCommunity;
        protected Label Protocol;
        protected DropDownList ctlProtocol;
        protected Label SendOIDObjectID;
        protected TextBox ctlOID;
        protected Label SendDataType;
        protected DropDownList ctlDataType;
        protected Label SendDataValue;
        protected TextBox ctlDataValue;
        protected Button ctlGet;
        protected Label Result;
        protected TextBox ctlResult;

        public AxNetwork.SnmpTrapManager objSnmpTrapManager = new AxNetwork.SnmpTrapManagerClass();
        /// <summary>
        /// Supplies the numeric constants for protocol versions and SNMP data types used by
        /// ctlGet_Click and GetTypeCode.
        /// </summary>
        public AxNetwork.NwConstants objConstants = new AxNetwork.NwConstantsClass();

        protected void Page_Load(object sender, EventArgs e)
        {
            // Built on every load but read only on the first request, when it fills the data-type
            // drop-down; each entry is a name that GetTypeCode matches on.
            string[] arrayItem = { "nwSNMP_TYPE_UNDEFINED", "nwSNMP_TYPE_INTEGER32",      "nwSNMP_TYPE_BITS", "nwSNMP_TYPE_OCTETSTRING", "nwSNMP_TYPE_NULL"
                                   , "nwSNMP_TYPE_OBJECTIDENTIFIER", "nwSNMP_TYPE_SEQUENCE", "nwSNMP_TYPE_IPADDRESS", "nwSNMP_TYPE_COUNTER32",      "nwSNMP_TYPE_GAUGE32"
                                   , "nwSNMP_TYPE_TIMETICKS",        "nwSNMP_TYPE_OPAQUE", "nwSNMP_TYPE_COUNTER64", "nwSNMP_TYPE_UNSIGNED32", "nwSNMP_TYPE_COUNTER64" };

            if (!IsPostBack)
            {
                ctlInfo.Text = string.Format("Module [{0}]; Build [{1}]", objSnmpTrapManager.Module, objSnmpTrapManager.Build);

                ctlAgent.Text = "localhost";                
                ctlPort.Text = "162";
                ctlCommunity.Text = "public";

                ctlProtocol.Items.Clear();
                ctlProtocol.Items.Add("SNMP v2c");
                ctlProtocol.Items.Add("SNMP v1");

                ctlOID.Text = "system.sysDescr.0";

                ctlDataType.Items.Clear();
                foreach (string item in arrayItem)
                {
                    // Items.Add with a string sets the item's text and value to the same name, so
                    // SelectedItem.Value later equals a case label in GetTypeCode.
                    ctlDataType.Items.Add(item);
                }

                ctlDataType.SelectedValue = "nwSNMP_TYPE_OCTETSTRING";
                ctlDataValue.Text = "A system description";

                ctlResult.Text = string.Empty;
            }
        }

        protected void ctlGet_Click(object sender, EventArgs e)
        {
            objSnmpTrapManager.Clear();
            // Any selection other than the text SNMP v1 maps to version 2c.
            objSnmpTrapManager.ProtocolVersion = (ctlProtocol.SelectedItem.Text == "SNMP v1") ?
                objConstants.nwSNMP_VERSION_V1 : objConstants.nwSNMP_VERSION_V2C;
            // Parsed before Initialize, so a non-numeric port throws a FormatException before the
            // manager is set up, and Shutdown is not reached.
            int nPort = int.Parse(ctlPort.Text);
            objSnmpTrapManager.Initialize();

            int nLastError = objSnmpTrapManager.LastError;
            if (nLastError == 0)
            {
                AxNetwork.SnmpTrap objSnmpTrap = new AxNetwork.SnmpTrapClass();
                AxNetwork.SnmpObject objObject = new AxNetwork.SnmpObjectClass();

                objSnmpTrap.Clear();
                objSnmpTrap.Host = ctlAgent.Text;
                objSnmpTrap.Community = ctlCommunity.Text;
                objSnmpTrap.Port = nPort;
                
                objObject.Clear();
                objObject.OID = ctlOID.Text;
                objObject.Type = GetTypeCode(ctlDataType.SelectedItem.Value);
                objObject.Value = ctlDataValue.Text;

                // AddObject and Send take ref object parameters, so each argument is first held in
                // a variable typed object.
                object objAddObject = objObject;
                objSnmpTrap.AddObject(ref objAddObject);

                nLastError = objSnmpTrap.LastError;

                if (nLastError == 0)
                {
                    object objObj = objSnmpTrap;
                    objSnmpTrapManager.Send(ref objObj);
                    // nLastError ends as the code of the first failing step among Initialize,
                    // AddObject and Send. The description is always looked up on the manager.
                    nLastError = objSnmpTrapManager.LastError;
                }
            }


            ctlResult.Text = string.Format("{0}: {1}", nLastError, objSnmpTrapManager.GetErrorDescription(nLastError));

            // Runs after the result is written, also when Initialize failed, so an error from
            // Shutdown does not change the displayed code.
            objSnmpTrapManager.Shutdown();
        }

        /// <summary>
        /// Maps a drop-down value to its type constant. Any string without a case, such as
        /// nwSNMP_TYPE_UNDEFINED itself or an empty string, keeps the undefined default.
        /// </summary>
        private int GetTypeCode(string strType)
        {
            int nType = objConstants.nwSNMP_TYPE_UNDEFINED;

            switch (strType)
            {
                case "nwSNMP_TYPE_INTEGER32":
                    nType = objConstants.nwSNMP_TYPE_INTEGER32;
                    break;
                case "nwSNMP_TYPE_BITS":
                    nType = objConstants.nwSNMP_TYPE_BITS;
                    break;
                case "nwSNMP_TYPE_OCTETSTRING":
                    nType = objConstants.nwSNMP_TYPE_OCTETSTRING;
                    break;
                case "nwSNMP_TYPE_NULL":
                    nType = objConstants.nwSNMP_TYPE_NULL;
                    break;
                case "nwSNMP_TYPE_OBJECTIDENTIFIER":
                    nType = objConstants.nwSNMP_TYPE_OBJECTIDENTIFIER;
                    break;
                case "nwSNMP_TYPE_SEQUENCE":
                    nType = objConstants.nwSNMP_TYPE_SEQUENCE;
                    break;
                case "nwSNMP_TYPE_IPADDRESS":
                    nType = objConstants.nwSNMP_TYPE_IPADDRESS;
                    break;
                case "nwSNMP_TYPE_COUNTER32":
                    nType = objConstants.nwSNMP_TYPE_COUNTER32;
                    break;
                case "nwSNMP_TYPE_GAUGE32":
                    nType = objConstants.nwSNMP_TYPE_GAUGE32;
                    break;
                case "nwSNMP_TYPE_TIMETICKS":
                    nType = objConstants.nwSNMP_TYPE_TIMETICKS;
                    break;
                case "nwSNMP_TYPE_OPAQUE":
                    nType = objConstants.nwSNMP_TYPE_OPAQUE;
                    break;
                case "nwSNMP_TYPE_COUNTER64":
                    nType = objConstants.nwSNMP_TYPE_COUNTER64;
                    break;
                case "nwSNMP_TYPE_UNSIGNED32":
                    nType = objConstants.nwSNMP_TYPE_UNSIGNED32;
                    break;
            }

            return nType;
        }
    }
}
