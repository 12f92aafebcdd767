' Debian's bind9 on 127.0.0.1:53 serves sample.example and 0.0.127.in-addr.arpa (tests/servers.d/bind9.sh).
Public Class DnsTests

    <Fact>
    Public Sub PageShowsAnAliasAndTheHostOfAnAddressWithTheirTtl()
        Servers.Start("bind9")
        Servers.MapHosts("ns1.nameserver.example")
        Dim page = WebPage.Open("002_AxNetworkVb", "dns.aspx")
        ' The page opens with ns1.nameserver.example already in ctlDnsServer, the same name given
        ' to MapHosts, so no server is typed before the lookups.
        Assert.Equal("ns1.nameserver.example", page("ctlDnsServer"))

        page.Set("ctlHost", "www.sample.example")
        page.Click("ctlLookup")
        Assert.Equal("0: Success", page("ctlResult"))
        ' Output may end lines in CRLF, so it is normalised to LF and trimmed to let one literal
        ' match on any platform.
        Assert.Equal("Type             : CNAME" & vbLf & "Name             : www.sample.example" & vbLf &
                     "Alias            : sample.example" & vbLf & "TTL              : 3600",
                     page("ctlQueryResults").Replace(vbCrLf, vbLf).Trim())

        page.Set("ctlHost", "127.0.0.10")
        page.Click("ctlLookup")
        Assert.Equal("0: Success", page("ctlResult"))
        Assert.Equal("Type             : PTR" & vbLf & "Name             : 10.0.0.127.in-addr.arpa" & vbLf &
                     "Host             : sample.example" & vbLf & "TTL              : 3600",
                     page("ctlQueryResults").Replace(vbCrLf, vbLf).Trim())
    End Sub

End Class
