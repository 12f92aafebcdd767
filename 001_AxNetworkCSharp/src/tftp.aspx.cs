/*
 * Web page that downloads or uploads one file over TFTP, using a host, port, remote path and local
 * file name. The first request shows the component's module and build and fills in sample values,
 * with the local path placed in the server's temporary folder. The GET and PUT handlers share the
 * same setup: Clear, then the port and binary mode, then the transfer. Each shows LastError with
 * its description. The local file is always built from the temporary folder plus only the
 * file-name part of the box.
 */
using System;

namespace AxNetworkCSharp
{
    public class tftp : System.Web.UI.Page
    {
        protected System.Web.UI.HtmlControls.HtmlForm form1;
        protected System.Web.UI.WebControls.Label ctlInfo;
        protected System.Web.UI.WebControls.Label RemoteHost;
        protected System.Web.UI.WebControls.TextBox ctlHost;
        protected System.Web.UI.WebControls.TextBox ctlPort;
        protected System.Web.UI.WebControls.Label RemoteFileTFTP;
        protected System.Web.UI.WebControls.TextBox ctlRemoteFile;
        protected System.Web.UI.WebControls.Label LocalFileWindows;
        protected System.Web.UI.WebControls.TextBox ctlLocalFile;
        protected System.Web.UI.WebControls.Button ctlGET;
        protected System.Web.UI.WebControls.Button ctlPUT;
        protected System.Web.UI.WebControls.Label Resultcode;
        protected System.Web.UI.WebControls.TextBox ctlResult;

        protected void Page_Load(object sender, EventArgs e)
        {
            if (!IsPostBack)
            {
                // Initialize the display
                ctlInfo.Text = String.Format("Module [{0}]; Build [{1}]", objTftp.Module, objTftp.Build);
                ctlHost.Text = "tftp.sample.example";
                // 69 is the standard TFTP port.
                ctlPort.Text = "69";
                ctlRemoteFile.Text = "/network-component/readme.txt";
                ctlLocalFile.Text = System.IO.Path.GetTempPath() + "readme.txt";
                ctlResult.Text = String.Empty;
            }
        }

        protected void ctlGET_Click(object sender, EventArgs e)
        {
            objTftp.Clear();
            // The port is parsed from the box on every click, so a changed port takes effect on
            // the next transfer.
            objTftp.HostPort = int.Parse(ctlPort.Text);
            objTftp.BinaryTransfer = true;
            // The local file stays in the temporary folder: only its name is taken from the box.
            objTftp.Get(ctlHost.Text, ctlRemoteFile.Text, System.IO.Path.Combine(System.IO.Path.GetTempPath(), System.IO.Path.GetFileName(ctlLocalFile.Text)));
            // LastError is read twice, and both reads come after Get with no other call between
            // them.
            ctlResult.Text = String.Format("{0}: {1}", objTftp.LastError, objTftp.GetErrorDescription(objTftp.LastError));
        }

        protected void ctlPUT_Click(object sender, EventArgs e)
        {
            objTftp.Clear();
            objTftp.HostPort = int.Parse(ctlPort.Text);
            objTftp.BinaryTransfer = true;
            // Uploads read from the temporary folder in the same way, so a box holding
            // "C:\data\report.txt" or "..\report.txt" sends <temp>\report.txt.
            objTftp.Put(ctlHost.Text, System.IO.Path.Combine(System.IO.Path.GetTempPath(), System.IO.Path.GetFileName(ctlLocalFile.Text)), ctlRemoteFile.Text);
            ctlResult.Text = String.Format("{0}: {1}", objTftp.LastError, objTftp.GetErrorDescription(objTftp.LastError));
        }
        public AxNetwork.TftpServer objTftp = new AxNetwork.TftpServer();
    }
}
