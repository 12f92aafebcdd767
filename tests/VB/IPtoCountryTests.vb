' The country comes from Debian's GeoIP database (geoip-database); only look-ups, nothing is sent.
Public Class IPtoCountryTests

    <Fact>
    Public Sub PageShowsTheCountryOfAnAddress()
        Servers.Start("geoip")
        Dim page = WebPage.Open("002_AxNetworkVb", "IpToCountry.aspx")
        page.Set("ctlHost", "8.8.8.8")
        page.Click("ctlQuery")
        Assert.Equal("0: Success", page("ctlResult"))
        Assert.Equal("US", page("ctlCountryCode"))
        Assert.Equal("USA", page("ctlCountryCodeEx"))
        Assert.Equal("United States", page("ctlCountryName"))
    End Sub

End Class
