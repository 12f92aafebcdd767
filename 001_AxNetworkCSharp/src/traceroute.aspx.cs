/*
 * Web page that traces the route to a host and lists each hop's number, IP, host name and response
 * time. Max hops must parse as an integer before any trace starts. The checkbox decides whether
 * host names are resolved. FindFirstHop starts the trace and FindNextHop continues it until
 * LastError becomes nonzero. The result line shows only the code from the first hop.
 */
using System;

namespace AxNetworkCSharp
{
    public class traceroute : System.Web.UI.Page
    {
        protected System.Web.UI.HtmlControls.HtmlForm Form1;
        protected System.Web.UI.WebControls.Label ctlInfo;
        protected System.Web.UI.WebControls.Label host;
        protected System.Web.UI.WebControls.TextBox ctlHost;
        protected System.Web.UI.WebControls.Label maxhops;
        protected System.Web.UI.WebControls.TextBox ctlMaxHops;
        protected System.Web.UI.WebControls.CheckBox ctlResolveHostname;
        protected System.Web.UI.WebControls.Button ctlTraceRoute;
        protected System.Web.UI.WebControls.Label Result;
        protected System.Web.UI.WebControls.TextBox ctlResult;
        protected System.Web.UI.WebControls.Label Label1;
        protected System.Web.UI.WebControls.TextBox ctlRoute;

        protected void Page_Load(object sender, EventArgs e)
        {
            if (!IsPostBack)
            {
                // Initialize the display
                ctlInfo.Text = String.Format("Module [{0}]; Build [{1}]", objTraceRoute.Module, objTraceRoute.Build);
                ctlHost.Text = "www.sample.example";
                ctlMaxHops.Text = "30";
            }
        }

        protected void ctlTraceRoute_Click(object sender, EventArgs e)
        {
            int lMaxHops = 0;
            // Text such as "30a" fails TryParse, shows "-1: Max Hops must be numeric." and returns
            // before any trace.
            if (!int.TryParse(ctlMaxHops.Text, out lMaxHops))
            {
                ctlResult.Text = String.Format("{0}: {1}", "-1", "Max Hops must be numeric.");
                return;
            }
            
            // Trace up to the maximum number of hops
            objTraceRoute.MaxHops = lMaxHops;

            // Resolve the hostname if requested
            objTraceRoute.ResolveHostName = ctlResolveHostname.Checked;

            // Find the first hop
            AxNetwork.TraceHop objTraceHop = (AxNetwork.TraceHop) objTraceRoute.FindFirstHop(ctlHost.Text);

            // Display the results of the first hop
            ctlResult.Text = String.Format("{0}: {1}", objTraceRoute.LastError, objTraceRoute.GetErrorDescription(objTraceRoute.LastError));
            // The route box keeps its text across postbacks, so it is emptied here, after the
            // first hop's result is shown, so that each trace starts fresh.
            ctlRoute.Text = "";

            // Print the route
            while (objTraceRoute.LastError == 0)
            {
                ctlRoute.Text = ctlRoute.Text + String.Format("#{0}, IP: {1} [ {2} ], Time: {3}ms.\r\n",
                            objTraceHop.Hop, objTraceHop.IP, objTraceHop.Host, objTraceHop.ResponseTime);
                
                // When this call leaves LastError nonzero the loop ends without printing that hop;
                // the result line still shows the first hop's code.
                objTraceHop = (AxNetwork.TraceHop)objTraceRoute.FindNextHop();
            }
        }

        /// <summary>
        /// Has no access modifier, so it is private; it is made anew with each page instance.
        /// </summary>
        AxNetwork.TraceRoute objTraceRoute = new AxNetwork.TraceRoute();
    }
}
