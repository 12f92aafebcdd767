/*
 * A web page that copies one file between a remote SFTP host and the server's temporary folder, in
 * either direction, using the host, port, user and password from the form. Both button handlers
 * repeat the same sequence on objSftp: Clear, set the connection properties, Connect, transfer
 * only if LastError is 0, show the code and description, then Disconnect. Page_Load fills in
 * defaults only on the first request.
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
    public class sftp : System.Web.UI.Page
    {
        protected HtmlForm form1;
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
        protected Button ctlCopyToLocal;
        protected Button ctlCopyToRemote;
        protected Label Result;
        protected TextBox ctlResult;

        public AxNetwork.SFtp objSftp = new AxNetwork.SFtpClass();

        protected void Page_Load(object sender, EventArgs e)
        {
            if (!IsPostBack)
            {
                ctlInfo.Text = string.Format("Module [{0}]; Build [{1}]", objSftp.Module, objSftp.Build);

                ctlHost.Text = "sftp.demo.example";
                ctlPort.Text = "22";
                ctlUser.Text = "demouser";
                ctlPassword.Text = "PASSWORD_PLACEHOLDER";
                ctlRemoteFile.Text = "/network-component/readme.txt";
                // GetTempPath returns a path ending in a directory separator, so plain
                // concatenation yields a full path to readme.txt inside the temporary folder.
                ctlLocalFile.Text = string.Format("{0}{1}", System.IO.Path.GetTempPath(), "readme.txt");
                ctlResult.Text = string.Empty;
            }
        }

        protected void ctlCopyToLocal_Click(object sender, EventArgs e)
        {
            objSftp.Clear();
            objSftp.Host = ctlHost.Text;
            // int.Parse throws a FormatException on a non-numeric port before Connect runs.
            objSftp.Port = int.Parse(ctlPort.Text);
            objSftp.UserName = ctlUser.Text;
            objSftp.Password = ctlPassword.Text;
            objSftp.AcceptHostKey = true;
            objSftp.Connect();

            if (objSftp.LastError == 0)
            {
                // The local file stays in the temporary folder: only its name is taken from the box.
                objSftp.GetFile(ctlRemoteFile.Text, System.IO.Path.Combine(System.IO.Path.GetTempPath(), System.IO.Path.GetFileName(ctlLocalFile.Text)));
            }
            // The result is formatted before Disconnect, so it shows the code from Connect or
            // GetFile. Disconnect runs whether or not the connection succeeded.
            ctlResult.Text = string.Format("{0}: {1}", objSftp.LastError, objSftp.GetErrorDescription(objSftp.LastError));
            objSftp.Disconnect();
        }

        protected void ctlCopyToRemote_Click(object sender, EventArgs e)
        {
            objSftp.Clear();
            objSftp.Host = ctlHost.Text;
            objSftp.Port = int.Parse(ctlPort.Text);
            objSftp.UserName = ctlUser.Text;
            objSftp.Password = ctlPassword.Text;
            objSftp.AcceptHostKey = true;
            objSftp.Connect();

            if (objSftp.LastError == 0)
            {   
                // Reads from the same temporary-folder path that the download writes, so a box
                // value such as C:\data\notes.txt still sends notes.txt from the temporary folder.
                objSftp.PutFile(System.IO.Path.Combine(System.IO.Path.GetTempPath(), System.IO.Path.GetFileName(ctlLocalFile.Text)), ctlRemoteFile.Text);
            }
            ctlResult.Text = string.Format("{0}: {1}", objSftp.LastError, objSftp.GetErrorDescription(objSftp.LastError));
            objSftp.Disconnect();
        }
    }
}
