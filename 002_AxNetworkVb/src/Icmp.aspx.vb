Imports AxNetwork

Partial Public Class icmp
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' ASP.NET builds a new page object per request, so this component is created fresh on every
    ''' load and postback.
    ''' </summary>
    Private objIcmp As New AxNetwork.Icmp

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Defaults are written only on the first request; on postback the boxes keep what the user
        ' typed.
        If Not IsPostBack Then
            ctlInfo.Text = String.Format("Module [{0}]; Build [{1}]", objIcmp.Module, objIcmp.Build)
            ctlHost.Text = "www.netvendor.example"
            ctlTimeout.Text = "5000"
            ctlTtl.Text = "255"
            ctlResult.Text = String.Empty
            ctlReply.Text = String.Empty
        End If
    End Sub

    Protected Sub ctlPing_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlPing.Click
        ctlReply.Text = String.Empty

        objIcmp.Clear()

        ' Integer.Parse throws on empty or non-numeric text, so the TTL and timeout boxes must
        ' hold whole numbers.
        objIcmp.Ttl = Integer.Parse(ctlTtl.Text)

        objIcmp.Ping(ctlHost.Text, Integer.Parse(ctlTimeout.Text))

        ctlResult.Text = String.Format("{0}: {1}", objIcmp.LastError, objIcmp.GetErrorDescription(objIcmp.LastError))
        ' The reply line appears only when LastError is 0, e.g. LastDuration 12 and LastTtl 54
        ' give "time=12ms TTL=54".
        If objIcmp.LastError = 0 Then
            ctlReply.Text = String.Format("Reply from {0}: time={1}ms TTL={2}", ctlHost.Text, objIcmp.LastDuration, objIcmp.LastTtl)
        End If
    End Sub

End Class
