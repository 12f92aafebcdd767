Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports AxNetwork


Partial Public Class RemoteShellPage
    Inherits Page


    ''' <summary>
    ''' Runs a shell command on a remote host through the AxNetwork RSh object and shows what it
    ''' printed. The first load shows the component's module and build and fills the form with
    ''' default values. Each click then copies the form values into the object, runs it, and shows
    ''' standard output, standard error and the error code with its description.
    ''' </summary>
    Private objRsh As RSh = New RShClass

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            ctlInfo.Text = String.Format("Module [{0}]; Build [{1}]", objRsh.Module, objRsh.Build)
            ctlHost.Text = "192.168.31.98"
            ctlCommand.Text = "/bin/ls -als $HOME"
            ctlTimeout.Text = "5000"
            ctlUser.Text = "root"
            ctlResult.Text = String.Empty
            ctlStdOut.Text = String.Empty
            ctlStdErr.Text = String.Empty
        End If
    End Sub


    Protected Sub ctlLookup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlLookup.Click
        ctlResult.Text = String.Empty
        ctlStdOut.Text = String.Empty
        ctlStdErr.Text = String.Empty

        objRsh.Clear()
        objRsh.Host = ctlHost.Text
        objRsh.UserName = ctlUser.Text
        objRsh.Command = ctlCommand.Text
        ' Integer.Parse throws on empty or non-numeric text, so a bad timeout stops the handler
        ' before Run is called.
        objRsh.ScriptTimeOut = Integer.Parse(ctlTimeout.Text)
        objRsh.Run()

        ' StdOut and StdErr are read only after Run returns, so they hold the output of this run.
        ctlStdOut.Text = objRsh.StdOut
        ctlStdErr.Text = objRsh.StdErr

        ctlResult.Text = String.Format("{0}: {1}", objRsh.LastError, objRsh.GetErrorDescription(objRsh.LastError))
    End Sub


End Class
