' Pings and traces go to this machine's loopback only; ICMP needs root (a raw socket).
Public Class IcmpTests

    <Fact>
    Public Sub PingPageShowsTheReply()
        Dim page = WebPage.Open("002_AxNetworkVb", "Icmp.aspx")
        page.Set("ctlHost", "localhost")
        page.Click("ctlPing")
        Assert.Equal("0: Success", page("ctlResult"))
        ' Time and TTL vary between runs, so only their digit form is checked.
        Assert.Matches("^Reply from localhost: time=\d+ms TTL=\d+$", page("ctlReply"))
    End Sub

    <Fact>
    Public Sub TraceRoutePageShowsEachHopByAddressWhenNamesAreNotAsked()
        Dim page = WebPage.Open("002_AxNetworkVb", "traceroute.aspx")
        page.Set("ctlHost", "localhost")
        ' Five hops bound the trace; localhost answers at the first hop, so one line, #1, is
        ' expected.
        page.Set("ctlMaxHops", "5")
        page.Click("ctlTraceRoute")
        Assert.Equal("0: Success", page("ctlResult"))
        Assert.Matches("^#1, IP: 127\.0\.0\.1 \[ 127\.0\.0\.1 \], Time: \d+ms\.\s*$", page("ctlRoute"))
    End Sub

    <Fact>
    Public Sub TraceRoutePageShowsTheErrorAndNoRouteForAnUnknownHost()
        Dim page = WebPage.Open("002_AxNetworkVb", "traceroute.aspx")
        page.Set("ctlHost", "nothing-here.invalid")
        page.Click("ctlTraceRoute")
        Assert.Equal("1501: Host name could not be resolved to an IPv4 address", page("ctlResult"))
        ' The .invalid top-level name never resolves in DNS, so the route box must stay empty.
        Assert.Equal("", page("ctlRoute"))
    End Sub

End Class
