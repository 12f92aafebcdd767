Imports AxNetwork

Partial Public Class iptocountry
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' A new page object is built per request, so this component starts fresh on each postback.
    ''' </summary>
    Private objIPtoCountry As New AxNetwork.IPtoCountry

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            ctlInfo.Text = String.Format("Module [{0}]; Build [{1}]", objIPtoCountry.Module, objIPtoCountry.Build)
            ctlHost.Text = "forum.netvendor.example"
            ctlResult.Text = String.Empty
            ctlCountryCode.Text = String.Empty
            ctlCountryCodeEx.Text = String.Empty
            ctlCountryName.Text = String.Empty
        End If
    End Sub


    Protected Sub ctlQuery_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlQuery.Click
        ' Labels keep their text across postbacks, so they are blanked first and a failed query
        ' never shows an earlier lookup's country.
        ctlCountryCode.Text = String.Empty
        ctlCountryCodeEx.Text = String.Empty
        ctlCountryName.Text = String.Empty

        objIPtoCountry.Clear()
        ' Query takes no argument, so the host must be set on the object before it is called.
        objIPtoCountry.Host = ctlHost.Text
        objIPtoCountry.Query()

        ' Country fields are copied only when LastError is 0.
        If objIPtoCountry.LastError = 0 Then
            ctlCountryCode.Text = objIPtoCountry.CountryCode
            ctlCountryCodeEx.Text = objIPtoCountry.CountryCodeEx
            ctlCountryName.Text = objIPtoCountry.CountryName
        End If

        ' The status line is written on success and failure alike, as "code: description".
        ctlResult.Text = String.Format("{0}: {1}", objIPtoCountry.LastError, objIPtoCountry.GetErrorDescription(objIPtoCountry.LastError))
    End Sub

End Class
