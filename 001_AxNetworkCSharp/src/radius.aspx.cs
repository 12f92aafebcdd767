/*
 * A web form that checks whether a user name and password are accepted by a RADIUS server. The
 * first load fills in defaults and shows the component's module and build. The button passes host,
 * user, password and secret to CheckAccess and shows the resulting error code with its
 * description.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using AxNetwork;

namespace AxNetworkCSharp
{
    public class radius : System.Web.UI.Page
    {
        protected System.Web.UI.HtmlControls.HtmlForm Form1;
        protected Label ctlInfo;
        protected Label host;
        protected TextBox ctlHost;
        protected Label user;
        protected TextBox ctlUser;
        protected Label password;
        protected TextBox ctlPassword;
        protected Label secret;
        protected TextBox ctlSecret;
        protected Button ctlCheckAccess;
        protected Label Result;
        protected TextBox ctlResult;

        /// <summary>
        /// ASP.NET builds a new page object for every request, so this object is created again on
        /// each request and nothing carries over between clicks.
        /// </summary>
        private Radius objRadius = new Radius();

        //---------------------------------------------------------------------
        protected void Page_Load(object sender, EventArgs e)
        {
            if (!IsPostBack)
            {
                ctlInfo.Text = String.Format("Module [{0}]; Build [{1}]", objRadius.Module, objRadius.Build);

                ctlHost.Text = "server.example";
                ctlSecret.Text = "<RADIUS_SHARED_SECRET>";
                ctlUser.Text = "demo";
            }
        }
        //---------------------------------------------------------------------
        protected void ctlCheckAccess_Click(object sender, EventArgs e)
        {
            objRadius.CheckAccess(ctlHost.Text, ctlUser.Text, ctlPassword.Text, ctlSecret.Text);
            // CheckAccess reports its outcome through LastError, so the code is read only after
            // the call returns.
            ctlResult.Text = String.Format("{0}: {1}", objRadius.LastError, objRadius.GetErrorDescription(objRadius.LastError));
        }
    }
}
