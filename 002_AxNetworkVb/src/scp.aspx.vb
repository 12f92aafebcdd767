''' <summary>
''' Serves a web form that copies one file over SCP between a remote host and the server's temporary
''' folder, using one AxNetwork.Scp created for each page instance. Page_Load fills the boxes with
''' default connection values and shows the component's module and build, but only on the first
''' request. ctlGET_Click and ctlPUT_Click follow the same sequence: call Clear, copy host, port,
''' user name and password from the boxes, set AcceptHostKey to True, make one copy call, then write
''' LastError and its description to ctlResult. The local path is the temporary folder joined with
''' only the file name from ctlLocalFile. A non-numeric port makes Integer.Parse throw before any
''' copy starts.
''' </summary>
Public Class ScpPage
    Inherits System.Web.UI.Page

    Dim objScp As AxNetwork.Scp = New AxNetwork.Scp

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Not IsPostBack Then
            ctlInfo.Text = String.Format("Module [{0}]; Build [{1}]", objScp.Module, objScp.Build)
            ctlHost.Text = "scp-demo.example"
            ctlPort.Text = "22"
            ctlUser.Text = "demouser"
            ctlPassword.Text = String.Empty
            ctlRemoteFile.Text = "/network-component/readme.txt"
            ctlLocalFile.Text = String.Format("{0}{1}", System.IO.Path.GetTempPath, "readme.txt")
            ctlResult.Text = String.Empty
        End If

    End Sub

    Protected Sub ctlGET_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlGET.Click

        objScp.Clear()
        objScp.Host = ctlHost.Text
        objScp.Port = Integer.Parse(ctlPort.Text)
        objScp.UserName = ctlUser.Text
        objScp.Password = ctlPassword.Text
        objScp.AcceptHostKey = True
        ' The local file stays in the temporary folder: only its name is taken from the box.
        objScp.CopyToLocal(ctlRemoteFile.Text, System.IO.Path.Combine(System.IO.Path.GetTempPath, System.IO.Path.GetFileName(ctlLocalFile.Text)))
        ctlResult.Text = String.Format("{0}: {1}", objScp.LastError, objScp.GetErrorDescription(objScp.LastError))
    End Sub

    Protected Sub ctlPUT_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlPUT.Click

        objScp.Clear()
        objScp.Host = ctlHost.Text
        objScp.Port = Integer.Parse(ctlPort.Text)
        objScp.UserName = ctlUser.Text
        objScp.Password = ctlPassword.Text
        objScp.AcceptHostKey = True
        objScp.CopyToRemote(System.IO.Path.Combine(System.IO.Path.GetTempPath, System.IO.Path.GetFileName(ctlLocalFile.Text)), ctlRemoteFile.Text)
        ctlResult.Text = String.Format("{0}: {1}", objScp.LastError, objScp.GetErrorDescription(objScp.LastError))

    End Sub
End Class
