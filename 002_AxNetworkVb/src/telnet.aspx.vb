''' <summary>
''' Connects to a telnet host through the component's TCP object, reads its greeting, sends one
''' command and appends the reply, then shows the final error code and description. nLastError holds
''' the first failure, so once any step fails every later send or receive is skipped. The pauses and
''' Disconnect still run whatever happened.
''' </summary>
Public Class telnet
    Inherits System.Web.UI.Page

    ' Object reference
    Dim objTcp As New AxNetwork.Tcp
    Dim objConstants As New AxNetwork.NwConstants

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not (IsPostBack) Then
            ctlInfo.Text = String.Format("Module [{0}]; Build [{1}]", objTcp.Module, objTcp.Build)
            ctlHost.Text = "telnet.example"
            ctlPort.Text = "23"
            ctlCommand.Text = "library"

            ' Clear output results
            ctlResult.Text = String.Empty
            ctlReceived.Text = String.Empty
        End If
    End Sub

    Protected Sub ctlConnect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlConnect.Click
        Dim nLastError As Integer

        ctlResult.Text = String.Empty
        ctlReceived.Text = String.Empty

        objTcp.Clear()

        ' The protocol is set before Connect so the connection is made as telnet.
        objTcp.Protocol = objConstants.nwSOCKET_PROTOCOL_TELNET

        objTcp.Connect(ctlHost.Text, Integer.Parse(ctlPort.Text))
        nLastError = objTcp.LastError

        If nLastError = 0 Then
            ctlReceived.Text = objTcp.ReceiveString()
            nLastError = objTcp.LastError
        End If

        ' This pause gives the host time to send more before the command goes out, and it runs
        ' even after a failure.
        objTcp.Sleep(3000)

        If nLastError = 0 Then
            objTcp.SendString(ctlCommand.Text)
            nLastError = objTcp.LastError
        End If

        objTcp.Sleep(3000)

        If nLastError = 0 Then
            ' The reply is appended after the greeting, separated by a line break.
            ctlReceived.Text = ctlReceived.Text + vbCrLf + objTcp.ReceiveString()
            nLastError = objTcp.LastError
        End If

        ' Reports the first failing step's code rather than the component's state after the final
        ' call.
        ctlResult.Text = String.Format("{0}, {1}", nLastError, objTcp.GetErrorDescription(nLastError))
        objTcp.Disconnect()
    End Sub

End Class
