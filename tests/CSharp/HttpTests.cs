/*
 * Open is the shared setup. It starts the web server, maps the given host name and returns a
 * freshly loaded page, so each test begins from the page's preset values. Each test then submits
 * the form and checks the status code, the result text and the body.
 */
namespace CSharpTests;

/// <summary>The C# http and httppost pages against Debian's nginx.</summary>
public class HttpTests
{
    static WebPage Open(string name, string host)
    {
        Servers.Start("nginx");
        Servers.MapHosts(host);
        return WebPage.Open("001_AxNetworkCSharp", name);
    }

    [Fact]
    public void HttpPageGetsThePageBehindBasicAuthentication()
    {
        // The page's preset URL is used, and only the credentials are typed.
        var page = Open("http.aspx", "www.sample.example");
        page.Set("ctlWebAccount", "demo");
        page.Set("ctlWebPassword", "demo-password");
        page.Click("ctlSubmit");
        Assert.Equal("200", page["ctlStatusCode"]);
        Assert.Equal("0: Success", page["ctlResult"]);
        Assert.Contains("<h1>Products</h1>", page["ctlResponse"]);
    }

    [Fact]
    public void HttpPageGivenAUrlWhereNothingListensShowsTheError()
    {
        var page = Open("http.aspx", "www.sample.example");
        // Nothing listens on port 1, so the connection fails before any HTTP exchange. The page
        // then reports status 0 together with the connect error code.
        page.Set("ctlWebSite", "http://www.sample.example:1/products");
        page.Click("ctlSubmit");
        Assert.Equal("0", page["ctlStatusCode"]);
        Assert.Equal("14003: Cannot connect to the web server", page["ctlResult"]);
    }

    [Fact]
    public void HttpPostPageShowsTheFormDataThatTheServerReceived()
    {
        var page = Open("httppost.aspx", "echo.university.example");
        page.Set("ctlPostData", "TXT_COMPANY_NAME=Typed+in+a+test&TXT_COMPANY_URL=none");
        page.Click("ctlSubmit");
        Assert.Equal("200", page["ctlStatusCode"]);
        Assert.Equal("0: Success", page["ctlResult"]);
        // The echo host sends back the posted body unchanged, so the response must equal the typed
        // form data exactly.
        Assert.Equal("TXT_COMPANY_NAME=Typed+in+a+test&TXT_COMPANY_URL=none", page["ctlResponse"]);
    }
}
