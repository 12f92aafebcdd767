/*
 * Sends a wake-up through the AxNetwork WOL component for the MAC address typed in the form, which
 * is seeded on the first load. It then shows the resulting error code with its description.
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
	public class wakeonlan : System.Web.UI.Page
	{
        protected System.Web.UI.HtmlControls.HtmlForm Form1;
        protected System.Web.UI.WebControls.Label ctlInfo;
        protected System.Web.UI.WebControls.Label MACAddress;
        protected System.Web.UI.WebControls.TextBox ctlMacAddress;
        protected System.Web.UI.WebControls.Button ctlWakeup;
        protected System.Web.UI.WebControls.Label Result;
        protected System.Web.UI.WebControls.TextBox ctlResult;

    /// <summary>
    /// A new instance comes with each page object, so each request has its own component.
    /// </summary>
    public WOL objWOL = new WOLClass();

    protected void Page_Load(object sender, EventArgs e)
		{			
            if (!IsPostBack)
            {				
                ctlInfo.Text = string.Format("Module [{0}]; Build [{1}]", 
                    objWOL.Module, 
                    objWOL.Build);
                ctlMacAddress.Text = "00-10-4B-BA-7A-51";
                
                ctlResult.Text = string.Empty;
            }			
        }

        protected void ctlWakeup_Click(object sender, System.EventArgs e)
        {
            objWOL.Clear();
            // The text is passed as typed, hyphen-separated in the default, and this page does no
            // parsing or checking of it.
            objWOL.WakeUp(ctlMacAddress.Text);
            ctlResult.Text = string.Format("{0}: {1}", objWOL.LastError, 
                objWOL.GetErrorDescription(objWOL.LastError));
        }
	}
}
