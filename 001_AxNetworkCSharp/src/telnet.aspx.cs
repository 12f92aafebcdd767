/*
 * Web page that opens a telnet-mode TCP session to a host and port, reads the greeting, sends one
 * command, reads the reply and then disconnects. The first request shows the component's module
 * and build and fills in a sample host, port and command. Each step after Connect runs only while
 * lError is still 0, so the code shown at the end comes from the first step that failed, or is 0
 * if none did.
 */
using System;

namespace AxNetworkCSharp
{
    public class telnet : System.Web.UI.Page
    {
        protected System.Web.UI.HtmlControls.HtmlForm Form1;
        protected System.Web.UI.WebControls.Label ctlInfo;
        protected System.Web.UI.WebControls.Label Host;
        protected System.Web.UI.WebControls.TextBox ctlHost;
        protected System.Web.UI.WebControls.TextBox ctlPort;
        protected System.Web.UI.WebControls.Label Command;
        protected System.Web.UI.WebControls.TextBox ctlCommand;
        protected System.Web.UI.WebControls.Button ctlConnect;
        protected System.Web.UI.WebControls.Label Resultcode;
        protected System.Web.UI.WebControls.TextBox ctlResult;
        protected System.Web.UI.WebControls.Label Received;
        protected System.Web.UI.WebControls.TextBox ctlReceived;

        protected void Page_Load(object sender, EventArgs e)
        {
            if (!IsPostBack)
            {
                // Initialize the display
                ctlInfo.Text = String.Format("Module [{0}]; Build [{1}]", objTcp.Module, objTcp.Build);
                ctlHost.Text = "telnet.sample.example";
                ctlPort.Text = "23"; 
                ctlCommand.Text = "library";
                ctlResult.Text = String.Empty;
                ctlReceived.Text = String.Empty;
            }
        }

        protected void ctlConnect_Click(object sender, EventArgs e)
        {
            ctlResult.Text = String.Empty;
            ctlReceived.Text = String.Empty;

            // Connect
            objTcp.Clear();
            // The protocol is set before Connect so the session is opened in telnet mode.
            objTcp.Protocol = objConstants.nwSOCKET_PROTOCOL_TELNET;
            objTcp.Connect(ctlHost.Text, int.Parse(ctlPort.Text));
            int lError = objTcp.LastError;
            if (lError == 0)
            {
                // Get logon
                ctlReceived.Text = objTcp.ReceiveString();
                lError = objTcp.LastError;
            }
            // This pause, and the one after sending, run whether or not an earlier step failed, so
            // even a failed connect waits through both.
            objTcp.Sleep(3000);

            if (lError == 0)
            {
                // Send command
                objTcp.SendString(ctlCommand.Text);
                lError = objTcp.LastError;
            }
            objTcp.Sleep(3000);

            if (lError == 0)
            {
                // Get response
                ctlReceived.Text = ctlReceived.Text + "\r\n" + objTcp.ReceiveString();
                lError = objTcp.LastError;
            }

            ctlResult.Text = String.Format("{0}, {1}", lError, objTcp.GetErrorDescription(lError));
            // Disconnect runs on every path, after the result has been written, including when
            // Connect itself failed.
            objTcp.Disconnect();
        }
        public AxNetwork.Tcp objTcp = new AxNetwork.Tcp();
        public AxNetwork.NwConstants objConstants = new AxNetwork.NwConstants();
    }
}
