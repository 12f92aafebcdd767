Imports AxNetwork

Public Partial Class tftp
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' A new page instance, and so a new TftpServer, is created for every request, so settings from
    ''' an earlier click do not carry over.
    ''' </summary>
    Private objTftp As New TftpServer

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Defaults are filled in only on the first request; on postbacks the boxes keep what the
        ' user typed.
        If Not Me.IsPostBack Then
            ctlInfo.Text = String.Format("Module [{0}]; Build [{1}]", objTftp.Module, objTftp.Build)

            ctlHost.Text = "tftp-server.example"
            ctlPort.Text = "69"
            ctlRemoteFile.Text = "/network-component/readme.txt"
            ctlLocalFile.Text = System.IO.Path.GetTempPath + "readme.txt"

            ctlResult.Text = String.Empty
        End If
    End Sub

    Protected Sub ctlGET_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlGET.Click
        objTftp.Clear()
        ' Int32.Parse throws on a non-numeric or out-of-range port, so the request fails before
        ' any transfer starts.
        objTftp.HostPort = Int32.Parse(ctlPort.Text)
        objTftp.BinaryTransfer = True

        ' The local file stays in the temporary folder: only its name is taken from the box.
        objTftp.Get(ctlHost.Text, ctlRemoteFile.Text, System.IO.Path.Combine(System.IO.Path.GetTempPath, System.IO.Path.GetFileName(ctlLocalFile.Text)))

        ' Shows the component's LastError and its description as 'code: description'.
        ctlResult.Text = String.Format("{0}: {1}", objTftp.LastError, objTftp.GetErrorDescription(objTftp.LastError))
    End Sub

    Protected Sub ctlPUT_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlPUT.Click
        objTftp.Clear()
        objTftp.HostPort = Int32.Parse(ctlPort.Text)
        objTftp.BinaryTransfer = True

        ' Put takes the local source before the remote target, the reverse of Get's order.
        objTftp.Put(ctlHost.Text, System.IO.Path.Combine(System.IO.Path.GetTempPath, System.IO.Path.GetFileName(ctlLocalFile.Text)), ctlRemoteFile.Text)

        ctlResult.Text = String.Format("{0}: {1}", objTftp.LastError, objTftp.GetErrorDescription(objTftp.LastError))
    End Sub
End Class
