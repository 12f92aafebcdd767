' The VB http and Mailer (http post) pages against Debian's nginx.
Public Class HttpTests

    ''' <summary>
    ''' Every test calls this first: it starts nginx, maps the given host name and opens the named
    ''' page of the VB site.
    ''' </summary>
    Private Shared Function Open(name As String, host As String) As WebPage
        Servers.Start("nginx")
        Servers.MapHosts(host)
        Return WebPage.Open("002_AxNetworkVb", name)
    End Function

    <Fact>
    Public Sub HttpPageGetsAPage()
        Dim page = Open("http.aspx", "www.samples.example")
        page.Set("ctlWebSite", "http://www.samples.example/network-component/demopage/")
        page.Click("ctlSubmit")
        Assert.Equal("200", page("ctlStatusCode"))
        Assert.Equal("0: Success", page("ctlResult"))
        Assert.Contains("<h1>Demo page</h1>", page("ctlResponse"))
    End Sub

    <Fact>
    Public Sub HttpPageGivenAWrongPasswordShows401()
        ' No ctlWebSite is typed here, so the request goes to whatever address the page opens
        ' with.
        Dim page = Open("http.aspx", "www.samples.example")
        page.Set("ctlWebAccount", "demo")
        page.Set("ctlWebPassword", "wrong")
        page.Click("ctlSubmit")
        Assert.Equal("401", page("ctlStatusCode"))
        ' The result number ends in the HTTP status, 401.
        Assert.Equal("14401: The web server answered with status 401 (Unauthorized)", page("ctlResult"))
    End Sub

    <Fact>
    Public Sub MailerPagePostsTheTypedFormData()
        Dim page = Open("Mailer.aspx", "echo.example")
        page.Set("ctlPost", "TXT_COMPANY_NAME=Typed+in+a+test&TXT_COMPANY_URL=none")
        page.Click("ctlSubmit")
        Assert.Equal("200", page("ctlStatusCode"))
        Assert.Equal("0: Success", page("ctlResult"))
        ' The response equals the posted text exactly, so the form data reached echo.example
        ' unchanged and came back as sent.
        Assert.Equal("TXT_COMPANY_NAME=Typed+in+a+test&TXT_COMPANY_URL=none", page("ctlResponse"))
    End Sub

End Class
