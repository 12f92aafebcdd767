Imports AxNetwork
Imports System.Web.UI

Partial Public Class httppost
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' A new page object is built per request, so this component starts fresh on each postback.
    ''' </summary>
    Private objHttp As New AxNetwork.HttpEx

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            ctlInfo.Text = String.Format("Module [{0}]; Build [{1}]", objHttp.Module, objHttp.Build)
            ctlWebSite.Text = "http://echo.example/cgi-bin/echo.cgi"
            ctlPost.Text = "TXT_COMPANY_NAME=test&TXT_COMPANY_URL=test&TXT_COMPANY_EMAIL=test"
            ctlResult.Text = String.Empty
            ctlResponse.Text = String.Empty
        End If
    End Sub

    Protected Sub ctlSubmit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlSubmit.Click
        Dim lResult As Integer
        Dim sResponse As String

        ctlResult.Text = String.Empty
        ctlResponse.Text = String.Empty

        objHttp.Clear()

        ' LastError is checked right after Clear, and Post runs only if it is 0; lResult ends up
        ' holding the later of the two errors.
        lResult = objHttp.LastError
        If lResult = 0 Then
            ' The string Post returns is shown as is.
            sResponse = objHttp.Post(ctlWebSite.Text, ctlPost.Text)
            ctlResponse.Text = sResponse
            lResult = objHttp.LastError
        End If

        ' The status code is shown on every click, even when Post was skipped.
        ctlStatusCode.Text = objHttp.LastResponseCode.ToString()

        ctlResult.Text = String.Format("{0}: {1}", lResult, objHttp.GetErrorDescription(lResult))
    End Sub

End Class
