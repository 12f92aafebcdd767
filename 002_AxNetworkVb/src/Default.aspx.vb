' Code-behind for a page that does nothing when it loads.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class _Default
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
