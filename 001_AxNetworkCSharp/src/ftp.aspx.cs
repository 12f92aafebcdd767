/*
 * A web page that connects to an FTP server using the account, port and passive setting from the
 * form, optionally changes to a directory, and shows the server's replies along with a final error
 * code and its description. Page_Load fills the form with defaults only on the first request.
 * ctlSubmit_Click then drives objFtpServer through Clear, settings, Connect, ChangeDir and
 * Disconnect, reading LastError after each step that can fail.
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
    public class ftp : System.Web.UI.Page
    {
        protected HtmlForm Form1;
        protected Label ctlInfo;
        protected Label FTPServer;
        protected TextBox ctlFtpServer;
        protected TextBox ctlPort;
        protected CheckBox ctlPASV;
        protected Label FTPAccount;
        protected TextBox ctlFtpAccount;
        protected Label FTPPassword;
        protected TextBox ctlFtpPassword;
        protected Label ChangeDirectory;
        protected TextBox ctlDirectory;
        protected Button ctlSubmit;
        protected Label Result;
        protected TextBox ctlResult;
        protected Label Responselbl;
        protected TextBox ctlResponse;

        /// <summary>
        /// Created with each page instance, so every request works with a new component object and
        /// no connection carries over between postbacks.
        /// </summary>
        public AxNetwork.FtpServer objFtpServer = new AxNetwork.FtpServerClass();

        protected void Page_Load(object sender, EventArgs e)
        {
            if (!IsPostBack)
            {
                ctlInfo.Text = string.Format("Module [{0}]; Build [{1}]", objFtpServer.Module, objFtpServer.Build);

                ctlFtpServer.Text = "ftp.demo.example";
                ctlPort.Text = "21";
                ctlFtpAccount.Text = "anonymous";
                ctlFtpPassword.Text = "me@mydomain.dom";
                ctlPASV.Checked = true;
                ctlDirectory.Text = "/Samples/network-component/ASP.NET/axnetworkcsharp/";
                ctlResult.Text = string.Empty;
                ctlResponse.Text = string.Empty;
            }
        }

        protected void ctlSubmit_Click(object sender, EventArgs e)
        {
            ctlResult.Text = string.Empty;
            ctlResponse.Text = string.Empty;

            objFtpServer.Clear();
            objFtpServer.PassiveMode = ctlPASV.Checked;
            // int.Parse throws a FormatException on a non-numeric port before any connection is
            // tried.
            objFtpServer.HostPort = int.Parse(ctlPort.Text);
            objFtpServer.Connect(ctlFtpServer.Text, ctlFtpAccount.Text, ctlFtpPassword.Text);

            int nLastError = objFtpServer.LastError;
            if (nLastError == 0)
            {
                ctlResponse.Text = objFtpServer.LastResponse;

                if (ctlDirectory.Text != string.Empty)
                {
                    objFtpServer.ChangeDir(ctlDirectory.Text);
                    // nLastError now holds the directory change's code, so a failed change is what
                    // the result line reports, while the response box keeps only the connect
                    // reply.
                    nLastError = objFtpServer.LastError;

                    if (nLastError == 0)
                    {
                        ctlResponse.Text = string.Format("{0}\r\n{1}", ctlResponse.Text, objFtpServer.LastResponse);
                    }
                }

                // Reached only after a successful connect and after nLastError was read, so an
                // error from disconnecting never replaces the reported code.
                objFtpServer.Disconnect();
            }
            ctlResult.Text = string.Format("{0}: {1}", nLastError, objFtpServer.GetErrorDescription(nLastError));
        }
    }
}
