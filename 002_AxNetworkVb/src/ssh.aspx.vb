''' <summary>
''' Runs one remote command over SSH using connection settings typed into the form, then shows the
''' numeric result with its description plus the command's standard output and error. The first load
''' fills the form with defaults, taking both timeout values from the component itself. A Run click
''' clears earlier output, resets the component, copies every field into it and opens a session.
''' Only when that open reports 0 does it run the command, show its output and close the session.
''' </summary>
Public Class ssh
    Inherits System.Web.UI.Page

    ' Object reference
    Dim objSsh As New AxNetwork.Ssh

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not (IsPostBack) Then
            ctlInfo.Text = String.Format("Module [{0}]; Build [{1}]", objSsh.Module, objSsh.Build)

            ctlHost.Text = ""
            ctlPort.Text = "22"
            ctlUser.Text = ""
            ctlPassword.Text = ""
            ctlPrivateKeyFile.Text = String.Empty
            ' The timeout boxes start with the component's own current values, so the page's
            ' defaults follow whatever the component uses.
            ctlConnectTimeout.Text = objSsh.ConnectTimeout.ToString()

            ctlCommand.Text = "ls"
            ctlCommandTimeout.Text = objSsh.CommandTimeout.ToString()

            ' Clear output results
            ctlResult.Text = String.Empty
            ctlStdOut.Text = String.Empty
            ctlStdErr.Text = String.Empty
        End If
    End Sub

    Protected Sub ctlRun_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlRun.Click

        ' Clear output results
        ctlResult.Text = String.Empty
        ctlStdOut.Text = String.Empty
        ctlStdErr.Text = String.Empty
        objSsh.Clear()

        objSsh.Host = ctlHost.Text
        ' Integer.Parse raises an exception for an empty or non-numeric port or timeout box,
        ' ending the click before any session is opened.
        objSsh.Port = Integer.Parse(ctlPort.Text)
        objSsh.UserName = ctlUser.Text
        objSsh.Password = ctlPassword.Text
        objSsh.PrivateKeyFile = ctlPrivateKeyFile.Text
        objSsh.ConnectTimeout = Integer.Parse(ctlConnectTimeout.Text)
        objSsh.CommandTimeout = Integer.Parse(ctlCommandTimeout.Text)
        objSsh.OpenSession()

        ctlResult.Text = String.Format("{0}: {1}", objSsh.LastError, objSsh.GetErrorDescription(objSsh.LastError))

        If objSsh.LastError = 0 Then
            objSsh.Command = ctlCommand.Text
            objSsh.ExecuteCommand()

            ctlResult.Text = String.Format("{0}: {1}", objSsh.LastError, objSsh.GetErrorDescription(objSsh.LastError))
            ctlStdOut.Text = objSsh.StdOut
            ctlStdErr.Text = objSsh.StdErr

            ' CloseSession is reached only on the path where OpenSession reported 0.
            objSsh.CloseSession()
        End If

    End Sub
End Class
