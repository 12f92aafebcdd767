/*
 * A web page that looks up the country for a host typed into the form and shows its country code,
 * extended code, country name, and the lookup's error code with a description. Page_Load sets
 * defaults only on the first request. ctlQuery_Click runs Clear, Host and Query on objIPtoCountry
 * before reading its results.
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
    public class iptocountry : System.Web.UI.Page
    {
        protected HtmlForm Form1;
        protected Label ctlInfo;
        protected Label Host;
        protected TextBox ctlHost;
        protected Button ctlQuery;
        protected Label Result;
        protected TextBox ctlResult;
        protected Label CountryCode;
        protected TextBox ctlCountryCode;
        protected Label CountryCodeEx;
        protected TextBox ctlCountryCodeEx;
        protected Label CountryName;
        protected TextBox ctlCountryName;

        public AxNetwork.IPtoCountry objIPtoCountry = new AxNetwork.IPtoCountryClass();

        protected void Page_Load(object sender, EventArgs e)
        {
            if (!IsPostBack)
            {
                ctlInfo.Text = string.Format("Module [{0}]; Build [{1}]", objIPtoCountry.Module, objIPtoCountry.Build);

                ctlHost.Text = "forum.demo.example";
                ctlResult.Text = string.Empty;
                ctlCountryCode.Text = string.Empty;
                ctlCountryCodeEx.Text = string.Empty;
                ctlCountryName.Text = string.Empty;
            }
        }

        protected void ctlQuery_Click(object sender, EventArgs e)
        {
            // The three result boxes are emptied first, so a failed query leaves them blank
            // instead of showing the previous lookup.
            ctlCountryCode.Text = string.Empty;
            ctlCountryCodeEx.Text = string.Empty;
            ctlCountryName.Text = string.Empty;

            objIPtoCountry.Clear();
            objIPtoCountry.Host = ctlHost.Text;
            objIPtoCountry.Query();

            if (objIPtoCountry.LastError == 0)
            {
                ctlCountryCode.Text = objIPtoCountry.CountryCode;
                ctlCountryCodeEx.Text = objIPtoCountry.CountryCodeEx;
                ctlCountryName.Text = objIPtoCountry.CountryName;
            }
            // Read straight from LastError after Query, so this shows 0 when the result boxes were
            // filled and the lookup's own code otherwise.
            ctlResult.Text = string.Format("{0}: {1}", objIPtoCountry.LastError, objIPtoCountry.GetErrorDescription(objIPtoCountry.LastError));
        }
    }
}
