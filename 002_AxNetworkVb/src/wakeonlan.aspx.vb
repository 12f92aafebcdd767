' Sends a Wake-on-LAN request to the MAC address typed by the user and shows the resulting error
' code and description.
Partial Public Class wakeonlan
    Inherits System.Web.UI.Page

    Private objWOL As New AxNetwork.WOL

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not (IsPostBack) Then
            ctlInfo.Text = String.Format("Module [{0}]; Build [{1}]", objWOL.Module, objWOL.Build)
            ctlMacAddress.Text = "00-10-4B-BA-7A-51"
            ctlResult.Text = ""
        End If
    End Sub

    Protected Sub ctlWakeup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlWakeup.Click
        ' The component is a page field created anew on every request; Clear runs before each
        ' WakeUp call.
        objWOL.Clear()
        objWOL.WakeUp(ctlMacAddress.Text)
        ctlResult.Text = String.Format("{0}: {1}", objWOL.LastError, objWOL.GetErrorDescription(objWOL.LastError))
    End Sub
End Class
