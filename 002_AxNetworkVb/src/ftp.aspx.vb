Partial Public Class FtpPage
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' A fresh FtpServer instance comes with each page object, so no connection is kept from one
    ''' request to the next.
    ''' </summary>
    Dim objFtpServer As AxNetwork.FtpServer = New AxNetwork.FtpServerClass()

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            ctlInfo.Text = String.Format("Module [{0}]; Build [{1}]", objFtpServer.Module, objFtpServer.Build)

            ctlFtpServer.Text = "ftp.samples.example"
            ctlPort.Text = "21"
            ctlFtpAccount.Text = "anonymous"
            ctlFtpPassword.Text = "me@mydomain.dom"
            ctlPASV.Checked = True
            ctlDirectory.Text = "/Samples/network-component/ASP.NET/axnetworkcsharp/"
            ctlResult.Text = String.Empty
            ctlResponse.Text = String.Empty
        End If
    End Sub

    Protected Sub ctlSubmit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlSubmit.Click
        ctlResult.Text = String.Empty
        ctlResponse.Text = String.Empty

        objFtpServer.Clear()
        objFtpServer.PassiveMode = ctlPASV.Checked
        ' Int32.Parse throws on empty or non-numeric text, so the port box must hold a whole
        ' number such as 21.
        objFtpServer.HostPort = Int32.Parse(ctlPort.Text)

        objFtpServer.Connect(ctlFtpServer.Text, ctlFtpAccount.Text, ctlFtpPassword.Text)
        Dim nErr As Integer = objFtpServer.LastError
        If 0 = nErr Then
            ctlResponse.Text = objFtpServer.LastResponse
            If ctlDirectory.Text <> "" Then
                objFtpServer.ChangeDir(ctlDirectory.Text)
                ' nErr is overwritten with the ChangeDir result, so a failed directory change is
                ' what the result line reports even though the login worked.
                nErr = objFtpServer.LastError
                If 0 = nErr Then
                    ctlResponse.Text += vbCrLf & objFtpServer.LastResponse
                End If
            End If
            ' Disconnect is reached only after a successful connect, whether or not the directory
            ' change succeeded.
            objFtpServer.Disconnect()
        End If

        ' Runs in every case, so a failed connect still shows its code and description here.
        ctlResult.Text = String.Format("{0}: {1}", nErr, objFtpServer.GetErrorDescription(nErr))
    End Sub

End Class
