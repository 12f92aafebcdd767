/*
 * Master page exposing one content placeholder for the pages built on it; its load handler does
 * nothing.
 */
using System;

namespace AxNetworkCSharp
{
    public class Layout : System.Web.UI.MasterPage
    {
        protected System.Web.UI.WebControls.ContentPlaceHolder container;

        protected void Page_Load(object sender, EventArgs e)
        {

        }
    }
}
