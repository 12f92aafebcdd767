/*
 * Copies one file over SCP between a remote host and the web server's temporary folder. The first
 * load fills in a default host, port, user and file paths. The download and upload handlers each
 * reset the client, copy every connection field from the form onto it, run one transfer, and then
 * show the protocol error text and the last error code with its description. A new client is
 * created with each request, so every click carries its own settings.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.IO;
using AxNetwork;

namespace AxNetworkCSharp
{
    public class ScpPage : System.Web.UI.Page
    {
        protected System.Web.UI.HtmlControls.HtmlForm form1;
        protected Label ctlInfo;
        protected Label RemoteHost;
        protected TextBox ctlHost;
        protected TextBox ctlPort;
        protected Label Userlbl;
        protected TextBox ctlUser;
        protected Label Password;
        protected TextBox ctlPassword;
        protected Label RemoteFileLinux;
        protected TextBox ctlRemoteFile;
        protected Label LocalFileWindows;
        protected TextBox ctlLocalFile;
        protected Button ctlGET;
        protected Button ctlPUT;
        protected Label Result;
        protected TextBox ctlResult;
        protected Label ProtocolError;
        protected TextBox ctlProtocolError;

        public Scp ScpClient = new Scp();

        protected void Page_Load(object sender, EventArgs e)
        {
            if (!IsPostBack)
            {
                ctlInfo.Text = String.Format("Module [{0}]; Build [{1}]", ScpClient.Module, ScpClient.Build);

                ctlHost.Text = "server.example";
                ctlPort.Text = "22";

                ctlUser.Text = "scpuser";
                ctlPassword.Text = "";

                ctlRemoteFile.Text = "/network-component/readme.txt";
                // This is only the default local path: the handlers keep just its file name, so
                // the temporary folder is the only folder ever used.
                ctlLocalFile.Text = Path.GetTempPath() + "readme.txt";

                ctlResult.Text = "";
            }
        }

        protected void ctlGET_Click(object sender, EventArgs e)
        {
            ScpClient.Clear();

            ScpClient.Host = ctlHost.Text;
            // int.Parse throws a FormatException when the port box does not hold a whole number,
            // before any connection is tried.
            ScpClient.Port = int.Parse(ctlPort.Text);
            ScpClient.UserName = ctlUser.Text;
            ScpClient.Password = ctlPassword.Text;
            ScpClient.AcceptHostKey = true;

            // The local file stays in the temporary folder: only its name is taken from the box.
            ScpClient.CopyToLocal(ctlRemoteFile.Text, Path.Combine(Path.GetTempPath(), Path.GetFileName(ctlLocalFile.Text)));

            // ProtocolError is shown as well as LastError, so the result boxes carry both the
            // numeric code and the protocol text.
            ctlProtocolError.Text = ScpClient.ProtocolError;
            ctlResult.Text = String.Format("{0}: {1}", ScpClient.LastError, ScpClient.GetErrorDescription(ScpClient.LastError));

        }

        protected void ctlPUT_Click(object sender, EventArgs e)
        {
            ScpClient.Clear();

            ScpClient.Host = ctlHost.Text;
            ScpClient.Port = int.Parse(ctlPort.Text);
            ScpClient.UserName = ctlUser.Text;
            ScpClient.Password = ctlPassword.Text;
            ScpClient.AcceptHostKey = true;

            // The upload reads from the same temporary-folder path the download writes to. For
            // example, a box holding C:\files\readme.txt resolves to readme.txt inside the temp
            // folder.
            ScpClient.CopyToRemote(Path.Combine(Path.GetTempPath(), Path.GetFileName(ctlLocalFile.Text)), 
                ctlRemoteFile.Text
                );

            ctlProtocolError.Text = ScpClient.ProtocolError;
            ctlResult.Text = String.Format("{0}: {1}", ScpClient.LastError, ScpClient.GetErrorDescription(ScpClient.LastError));
        }
    }
}
