/*
 * Backs the default web page; its load handler is empty and does no work.
 */
using System;

namespace AxNetworkCSharp
{
    public class _Default : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {

        }
    }
}
