/*
 * Runs one command on a remote host through the AxNetwork RSh component and shows what came back.
 * The first load shows the module and build and seeds the host, command, timeout and user boxes.
 * Each click empties the three output boxes and calls Clear. It then sets the host, user name,
 * command and script timeout from the form, calls Run, and copies standard output, standard error
 * and the error code with its description into the page. The form has no password box, and only a
 * user name is handed to the component.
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
	public class rsh : System.Web.UI.Page
	{
        protected System.Web.UI.HtmlControls.HtmlForm Form1;
        protected System.Web.UI.WebControls.Label ctlInfo;
        protected System.Web.UI.WebControls.Label RemoteHost;
        protected System.Web.UI.WebControls.TextBox ctlHost;
        protected System.Web.UI.WebControls.Label Runthiscommand;
        protected System.Web.UI.WebControls.TextBox ctlCommand;
        protected System.Web.UI.WebControls.Label Commandtimeout;
        protected System.Web.UI.WebControls.TextBox ctlTimeout;
        protected System.Web.UI.WebControls.Label Userlbl;
        protected System.Web.UI.WebControls.TextBox ctlUser;
        protected System.Web.UI.WebControls.Button ctlLookup;
        protected System.Web.UI.WebControls.Label Resultcode;
        protected System.Web.UI.WebControls.TextBox ctlResult;
        protected System.Web.UI.WebControls.Label StdOut;
        protected System.Web.UI.WebControls.TextBox ctlStdOut;
        protected System.Web.UI.WebControls.Label StdErr;
        protected System.Web.UI.WebControls.TextBox ctlStdErr;

        /// <summary>
        /// A new instance is created with each page object, so each request gets a fresh component.
        /// </summary>
        public AxNetwork.RSh objRSh = new AxNetwork.RShClass();

        protected void Page_Load(object sender, EventArgs e)
		{		
            // Seeding happens only on the first request, so the values a user types survive
            // postbacks.
            if (!IsPostBack)
            {				
                ctlInfo.Text = string.Format("Module [{0}]; Build [{1}]", 
                    objRSh.Module, 
                    objRSh.Build);
                ctlHost.Text = "192.168.31.98";
                ctlCommand.Text = "/bin/ls -als $HOME";
                ctlTimeout.Text = "5000";
                ctlUser.Text = "root";	
                ctlResult.Text = string.Empty;			
                ctlStdOut.Text  = string.Empty;			
                ctlStdErr.Text = string.Empty;			
            }
		}

		protected void ctlLookup_Click(object sender, System.EventArgs e)
		{			
            // The outputs are emptied before the run, so nothing from an earlier command stays
            // visible if this one writes nothing.
            ctlResult.Text = string.Empty;			
            ctlStdOut.Text  = string.Empty;			
            ctlStdErr.Text = string.Empty;			
			
			// Clear is called before any property is set, so the settings below are applied after
			// it.
			objRSh.Clear();
			objRSh.Host = ctlHost.Text;
			objRSh.UserName = ctlUser.Text;
			objRSh.Command = ctlCommand.Text;
			// Int32.Parse throws on non-numeric timeout text before Run is reached, and the
			// exception is not caught.
			objRSh.ScriptTimeOut = Int32.Parse(ctlTimeout.Text);			
			objRSh.Run();
			
            // Output is copied whatever LastError is, so on failure the boxes show whatever the
            // component holds in StdOut and StdErr.
            ctlStdOut.Text = objRSh.StdOut;
            ctlStdErr.Text = objRSh.StdErr;
			ctlResult.Text = string.Format("{0}: {1}", objRSh.LastError, objRSh.GetErrorDescription(objRSh.LastError));
		}
	}
}
