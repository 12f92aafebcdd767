/*
 * Connects over SSH with the AxNetwork Ssh component and runs one command. The first load seeds
 * port 22 and the command, and takes both timeout defaults from the component itself. A click sets
 * the host, port, credentials, key file and timeouts, then calls OpenSession, and the result box
 * reports that step. Only when LastError is 0 does the code set the command and execute it. It
 * then overwrites the result box with the execution outcome, copies stdout and stderr, and calls
 * CloseSession. After a failed open the output boxes stay empty and CloseSession is not called.
 */
using System;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using AxNetwork;

namespace AxNetworkCSharp
{
	public class ssh : System.Web.UI.Page
	{
        protected System.Web.UI.HtmlControls.HtmlForm form1;
        protected System.Web.UI.WebControls.Label ctlInfo;
        protected System.Web.UI.WebControls.Label RemoteHost;
        protected System.Web.UI.WebControls.TextBox ctlHost;
        protected System.Web.UI.WebControls.TextBox ctlPort;
        protected System.Web.UI.WebControls.Label Userlbl;
        protected System.Web.UI.WebControls.TextBox ctlUser;
        protected System.Web.UI.WebControls.Label Password;
        protected System.Web.UI.WebControls.TextBox ctlPassword;
        protected System.Web.UI.WebControls.Label PrivateKeyFile;
        protected System.Web.UI.WebControls.TextBox ctlPrivateKeyFile;
        protected System.Web.UI.WebControls.Label Label1;
        protected System.Web.UI.WebControls.TextBox ctlConnectTimeout;
        protected System.Web.UI.WebControls.Label Runthiscommand;
        protected System.Web.UI.WebControls.TextBox ctlCommand;
        protected System.Web.UI.WebControls.Label CommandTimeout;
        protected System.Web.UI.WebControls.TextBox ctlCommandTimeout;
        protected System.Web.UI.WebControls.Button ctlRun;
        protected System.Web.UI.WebControls.Label Resultcode;
        protected System.Web.UI.WebControls.TextBox ctlResult;
        protected System.Web.UI.WebControls.Label StdOut;
        protected System.Web.UI.WebControls.TextBox ctlStdOut;
        protected System.Web.UI.WebControls.Label StdErr;
        protected System.Web.UI.WebControls.TextBox ctlStdErr;

        /// <summary>
        /// A new component instance comes with each page object, so each request starts with its
        /// own session object.
        /// </summary>
        public AxNetwork.Ssh objSsh = new AxNetwork.SshClass();

        protected void Page_Load(object sender, EventArgs e)
		{				
            if (!IsPostBack)
            {
                
                ctlInfo.Text = string.Format("Module [{0}]; Build [{1}]", 
                    objSsh.Module, 
                    objSsh.Build);
                ctlHost.Text = "";
                ctlPort.Text = "22";
                ctlUser.Text = "";
                ctlPassword.Text = "";
                ctlPrivateKeyFile.Text = string.Empty;
                // The timeout boxes start from the component's own values, so a user who leaves
                // them alone sends those same numbers back on the run.
                ctlConnectTimeout.Text = objSsh.ConnectTimeout.ToString();
                ctlCommand.Text = "ls";
                ctlCommandTimeout.Text = objSsh.CommandTimeout.ToString();
				
                ctlResult.Text = string.Empty;			
                ctlStdOut.Text = string.Empty;			
                ctlStdErr.Text = string.Empty;			
            }		
        }

        protected void ctlRun_Click(object sender, System.EventArgs e)
        {
            // All three outputs are emptied first, so an open that fails leaves no text from a
            // previous run.
            ctlResult.Text = string.Empty;			
            ctlStdOut.Text = string.Empty;			
            ctlStdErr.Text = string.Empty;			
			
            // Clear runs before any property is set, so everything assigned below is applied after
            // it.
            objSsh.Clear();
            objSsh.Host = ctlHost.Text;
            // The port and both timeouts go through Int32.Parse, which throws on non-numeric text
            // before OpenSession is reached.
            objSsh.Port = Int32.Parse(ctlPort.Text);
            objSsh.UserName = ctlUser.Text;
            objSsh.Password = ctlPassword.Text;
            // The password and key file are passed exactly as typed, and an empty key-file box
            // passes an empty string.
            objSsh.PrivateKeyFile = ctlPrivateKeyFile.Text;
            objSsh.ConnectTimeout = Int32.Parse(ctlConnectTimeout.Text);
            objSsh.CommandTimeout = Int32.Parse(ctlCommandTimeout.Text);
            objSsh.OpenSession();
			
            ctlResult.Text = string.Format("{0}: {1}", objSsh.LastError, 
                objSsh.GetErrorDescription(objSsh.LastError));
            // The command is set and run only after the session opened with error 0.
            if (objSsh.LastError == 0)
            {
                objSsh.Command = ctlCommand.Text;
                objSsh.ExecuteCommand();
				
                // This replaces the open-session result, so on success the box shows the outcome
                // of the command rather than of the connection.
                ctlResult.Text = string.Format("{0}: {1}", objSsh.LastError, 
                    objSsh.GetErrorDescription(objSsh.LastError));

                ctlStdOut.Text = objSsh.StdOut;
                ctlStdErr.Text = objSsh.StdErr;
				
                // CloseSession runs only inside the success branch, after the output has been
                // copied.
                objSsh.CloseSession();
            }
        }
	}
}
