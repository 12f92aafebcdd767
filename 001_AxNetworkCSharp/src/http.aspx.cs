/*
 * Web page that fetches a URL with HTTP GET, optionally with an account and password, and shows
 * the body, status code and error. The first request shows the component's module and build and
 * fills in a sample URL. Submit resets the HttpEx object, sets the credentials and calls Get,
 * whose return value fills the response box. LastError and LastResponseCode are then read from
 * that same request.
 */
using System;

namespace AxNetworkCSharp
{
    public class http : System.Web.UI.Page
    {
        protected System.Web.UI.HtmlControls.HtmlForm form1;
        protected System.Web.UI.WebControls.Label ctlInfo;
        protected System.Web.UI.WebControls.Label WebSite;
        protected System.Web.UI.WebControls.TextBox ctlWebSite;
        protected System.Web.UI.WebControls.Label FTPServer;
        protected System.Web.UI.WebControls.TextBox ctlWebAccount;
        protected System.Web.UI.WebControls.Label Label8;
        protected System.Web.UI.WebControls.TextBox ctlWebPassword;
        protected System.Web.UI.WebControls.Button ctlSubmit;
        protected System.Web.UI.WebControls.Label Result;
        protected System.Web.UI.WebControls.TextBox ctlResult;
        protected System.Web.UI.WebControls.Label StatusCode;
        protected System.Web.UI.WebControls.TextBox ctlStatusCode;
        protected System.Web.UI.WebControls.Label Responselbl;
        protected System.Web.UI.WebControls.TextBox ctlResponse;

        protected void Page_Load(object sender, EventArgs e)
        {
            if (!IsPostBack)
            {
                // Initialize the display
                ctlInfo.Text = String.Format("Module [{0}]; Build [{1}]", objHttp.Module, objHttp.Build);
                ctlWebSite.Text = "http://www.sample.example/products";
                ctlWebAccount.Text = String.Empty;
                ctlWebPassword.Text = String.Empty;
                ctlResult.Text = String.Empty;
                ctlResponse.Text = String.Empty;
            }
        }

        protected void ctlSubmit_Click(object sender, EventArgs e)
        {
            ctlResult.Text = String.Empty;
            ctlResponse.Text = String.Empty;

            // Credentials are assigned after Clear, so this Get uses them; empty boxes pass empty
            // strings.
            objHttp.Clear();
            objHttp.WebAccount = ctlWebAccount.Text;
            objHttp.WebPassword = ctlWebPassword.Text;            
            ctlResponse.Text = objHttp.Get(ctlWebSite.Text);
            // The code is read right after Get, before GetErrorDescription or any other call, so
            // it belongs to this request.
            int lError = objHttp.LastError;
            ctlStatusCode.Text = objHttp.LastResponseCode.ToString();
            ctlResult.Text = String.Format("{0}: {1}", lError, objHttp.GetErrorDescription(lError));
        }
        /// <summary>
        /// Made anew with each page instance, so nothing set on it carries over to the next
        /// request.
        /// </summary>
        public AxNetwork.HttpEx objHttp = new AxNetwork.HttpEx();
    }
}
