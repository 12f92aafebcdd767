Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class HttpPage
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Each page object creates its own HttpEx instance, so nothing from a previous request is kept
    ''' in it.
    ''' </summary>
    Dim objHttp As AxNetwork.HttpEx = New AxNetwork.HttpExClass()

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            ctlInfo.Text = String.Format("Module [{0}]; Build [{1}]", objHttp.Module, objHttp.Build)
            ctlWebSite.Text = "http://www.samples.example/products"

            ctlWebAccount.Text = String.Empty
            ctlWebPassword.Text = String.Empty

            ctlResult.Text = String.Empty
            ctlResponse.Text = String.Empty
        End If
    End Sub

    Protected Sub ctlSubmit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlSubmit.Click
        ctlResult.Text = String.Empty
        ctlResponse.Text = String.Empty

        objHttp.Clear()
        objHttp.WebAccount = ctlWebAccount.Text
        objHttp.WebPassword = ctlWebPassword.Text

        ' Get()
        Dim nErr As Integer = objHttp.LastError
        ' LastError is read after Clear and the credential settings, and the Get request is sent
        ' only while it is 0.
        If 0 = nErr Then
            ctlResponse.Text = objHttp.Get(ctlWebSite.Text)
            ' After Get, nErr takes Get's own error code, which the result line then shows.
            nErr = objHttp.LastError
        End If

        ' Display results
        ctlStatusCode.Text = objHttp.LastResponseCode.ToString()
        ' Reached whether or not Get ran, so an error from before the request is still reported
        ' here.
        ctlResult.Text = String.Format("{0}: {1}", nErr, objHttp.GetErrorDescription(nErr))
    End Sub

End Class
