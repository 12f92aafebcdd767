/*
 * Pings a host through the AxNetwork Icmp component and shows the outcome. On the first load the
 * form is filled with defaults and with the component's module and build. Each Ping click reads
 * the TTL, host and timeout from the boxes and runs one ping. It then reports the error code with
 * its description, and when the code is 0 it also shows a reply line built from the component's
 * last duration and TTL.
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
	public class icmp : System.Web.UI.Page
	{
        protected System.Web.UI.HtmlControls.HtmlForm Form1;
        protected System.Web.UI.WebControls.Label ctlInfo;
        protected System.Web.UI.WebControls.Label Host;
        protected System.Web.UI.WebControls.TextBox ctlHost;
        protected System.Web.UI.WebControls.Label Timeout;
        protected System.Web.UI.WebControls.TextBox ctlTimeout;
        protected System.Web.UI.WebControls.Label TTL;
        protected System.Web.UI.WebControls.TextBox ctlTtl;
        protected System.Web.UI.WebControls.Button ctlPing;
        protected System.Web.UI.WebControls.Label Result;
        protected System.Web.UI.WebControls.TextBox ctlResult;
        protected System.Web.UI.WebControls.Label Reply;
        protected System.Web.UI.WebControls.TextBox ctlReply;

        /// <summary>
        /// ASP.NET builds a new page object for every request, so each request gets its own
        /// component instance.
        /// </summary>
        public AxNetwork.Icmp objIcmp = new AxNetwork.IcmpClass();

        protected void Page_Load(object sender, EventArgs e)
		{		
            // Defaults are written only on the first request, so the values a user posts back are
            // not overwritten.
            if (!IsPostBack)
            {
                
                ctlInfo.Text = string.Format("Module [{0}]; Build [{1}]", 
                    objIcmp.Module, 
                    objIcmp.Build);
                ctlHost.Text = "www.ping-target.example";
                ctlTimeout.Text = "5000";
                ctlTtl.Text = "255";
                ctlResult.Text = string.Empty;			
                ctlReply.Text = string.Empty;			
            }		
        }

        protected void ctlPing_Click(object sender, System.EventArgs e)
        {
            // The previous reply is emptied first, so a failed ping leaves the reply box blank
            // instead of showing an old reply.
            ctlReply.Text = string.Empty;			
            objIcmp.Clear();            
            // Int32.Parse throws FormatException on non-numeric TTL or timeout text, and nothing
            // here catches it.
            objIcmp.Ttl = Int32.Parse(ctlTtl.Text);
            objIcmp.Ping(ctlHost.Text, Int32.Parse(ctlTimeout.Text));
            
            ctlResult.Text = string.Format("{0}: {1}", objIcmp.LastError, 
                objIcmp.GetErrorDescription(objIcmp.LastError));
            // For example, a 12 ms reply with TTL 64 shows "Reply from <host>: time=12ms TTL=64".
            if (objIcmp.LastError == 0)
            {		
                ctlReply.Text = string.Format("Reply from {0}: time={1}ms TTL={2}", ctlHost.Text, objIcmp.LastDuration, 
                    objIcmp.LastTtl);		
            }		
        }
	}
}
