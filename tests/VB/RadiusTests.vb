' The VB radius page against Debian's freeradius.
Public Class RadiusTests

    <Fact>
    Public Sub RadiusPageAcceptsTheDemoUserOnRadiusExample()
        Servers.Start("freeradius")
        Servers.MapHosts("radius.example")
        Dim page = WebPage.Open("002_AxNetworkVb", "radius.aspx")
        ' The page opens with radius.example as host, the name mapped above, so only password and
        ' shared secret are typed.
        Assert.Equal("radius.example", page("ctlHost"))
        page.Set("ctlPassword", "<DEMO_PASSWORD>")
        page.Set("ctlSecret", "<RADIUS_SECRET>")
        page.Click("ctlCheckAccess")
        Assert.Equal("0: Success", page("ctlResult"))
    End Sub

End Class
