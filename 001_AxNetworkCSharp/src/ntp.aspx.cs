/*
 * A web page that asks a time server for the current time and shows it in UTC, together with the
 * offset between the server and the local clock. Page_Load sets defaults only on the first
 * request. ctlQuery_Click calls Clear and GetTime, then formats the date fields when LastError is
 * 0.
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
    public class ntp : System.Web.UI.Page
    {
        protected HtmlForm Form1;
        protected Label ctlInfo;
        protected Label TimeServer;
        protected TextBox ctlTimeServer;
        protected Button ctlQuery;
        protected Label ResultCode;
        protected TextBox ctlResult;
        protected Label TimeInfo;
        protected TextBox ctlTimeInfo;

        public AxNetwork.Ntp objNtp = new AxNetwork.NtpClass();

        protected void Page_Load(object sender, EventArgs e)
        {
            if (!IsPostBack)
            {
                ctlInfo.Text = string.Format("Module [{0}]; Build [{1}]", objNtp.Module, objNtp.Build);
                ctlTimeServer.Text = "ntp.demo.example";
                ctlResult.Text = string.Empty;
                ctlTimeInfo.Text = string.Empty;
            }
        }

        protected void ctlQuery_Click(object sender, EventArgs e)
        {
            objNtp.Clear();
            objNtp.GetTime(ctlTimeServer.Text);

            int nLastError = objNtp.LastError;
            if (nLastError == 0)
            {
                // Each custom numeric format pads its field and appends a literal separator, so
                // month 3 gives "03/", hour 9 gives "09:" and second 7 gives "07".
                ctlTimeInfo.Text = string.Format("{0}{1}{2} {3}{4}{5} UTC\r\n",
                    objNtp.Year.ToString("0000/"),
                    objNtp.Month.ToString("00/"),
                    objNtp.Day.ToString("00"),
                    objNtp.Hour.ToString("00:"),
                    objNtp.Minute.ToString("00:"),
                    objNtp.Second.ToString("00"));
                // The offset goes on a second line, after the CRLF that ends the time line.
                ctlTimeInfo.Text += string.Format("Difference between Time Server and Local Computer: {0} seconds", objNtp.LocalOffsetSeconds);
            }
            ctlResult.Text = string.Format("{0}: {1}", nLastError, objNtp.GetErrorDescription(nLastError));
        }
    }
}
