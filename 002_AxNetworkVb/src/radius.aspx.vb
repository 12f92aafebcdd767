Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports AxNetwork

Partial Public Class radius
    Inherits Page

    ''' <summary>
    ''' Checks a user's login against a RADIUS server through the AxNetwork Radius object. The first
    ''' load fills in host, secret and user, and leaves the password empty. On each click one
    ''' CheckAccess call is made, and the result is shown only as LastError and its description.
    ''' </summary>
    Private objRadius As AxNetwork.Radius = New RadiusClass


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            ctlInfo.Text = String.Format("Module [{0}]; Build [{1}]", objRadius.Module, objRadius.Build)
            ctlHost.Text = "radius.example"
            ctlSecret.Text = "YOUR_RADIUS_SECRET"
            ctlUser.Text = "demo"
        End If
    End Sub


    Protected Sub ctlCheckAccess_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlCheckAccess.Click
        objRadius.CheckAccess(ctlHost.Text, ctlUser.Text, ctlPassword.Text, ctlSecret.Text)

        ' The code and its description come from LastError, as set by the CheckAccess call just
        ' before.
        ctlResult.Text = String.Format("{0}: {1}", objRadius.LastError, objRadius.GetErrorDescription(objRadius.LastError))
    End Sub


End Class
