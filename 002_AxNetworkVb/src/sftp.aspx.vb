''' <summary>
''' Serves a web form that downloads one file over SFTP into the server's temporary folder, using
''' one AxNetwork.SFtp created for each page instance. Page_Load fills in defaults and the
''' component's module and build only on the first request. ctlCopy_Click calls Clear, sets the
''' connection values from the boxes with AcceptHostKey set to True, and calls Connect. GetFile runs
''' only if LastError is 0 after connecting. The final LastError code and its description are shown,
''' and Disconnect is called whether or not the connection succeeded.
''' </summary>
Public Class SftpPage
    Inherits System.Web.UI.Page

    Dim objSftp As AxNetwork.SFtp = New AxNetwork.SFtp

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Not IsPostBack Then
            ctlInfo.Text = String.Format("Module [{0}]; Build [{1}]", objSftp.Module, objSftp.Build)
            ctlHost.Text = String.Empty
            ctlPort.Text = "22"
            ctlUser.Text = "root"
            ctlPassword.Text = String.Empty
            ctlRemoteFile.Text = String.Empty
            ctlLocalFile.Text = String.Empty
            ctlResult.Text = String.Empty
        End If

    End Sub

    Protected Sub ctlCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlCopy.Click
        objSftp.Clear()
        objSftp.Host = ctlHost.Text
        objSftp.Port = Integer.Parse(ctlPort.Text)
        objSftp.UserName = ctlUser.Text
        objSftp.Password = ctlPassword.Text
        objSftp.AcceptHostKey = True

        objSftp.Connect()

        If objSftp.LastError = 0 Then
            ' The local file stays in the temporary folder: only its name is taken from the box.
            objSftp.GetFile(ctlRemoteFile.Text, System.IO.Path.Combine(System.IO.Path.GetTempPath, System.IO.Path.GetFileName(ctlLocalFile.Text)))
        End If

        ctlResult.Text = String.Format("{0}: {1}", objSftp.LastError, objSftp.GetErrorDescription(objSftp.LastError))

        objSftp.Disconnect()
    End Sub
End Class
