Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Class WakeOnLanTests

    <Fact>
    Public Sub WakeOnLanPageSendsTheMagicPacket()
        ' The page driver starts the site with AXNETWORK_WOL_BROADCAST=127.0.0.1; the C# tests
        ' listen on the same port, so this waits while they hold it.
        Dim udp As UdpClient = Nothing
        For i = 0 To 120
            Try
                udp = New UdpClient(New IPEndPoint(IPAddress.Loopback, 9))
                Exit For
            Catch ex As SocketException
                Thread.Sleep(500)
            End Try
        Next
        Using udp
            udp.Client.ReceiveTimeout = 10000
            Dim page = WebPage.Open("002_AxNetworkVb", "wakeonlan.aspx")
            page.Set("ctlMacAddress", "00:10:4b:ba:7a:51")
            page.Click("ctlWakeup")
            Assert.Equal("0: Success", page("ctlResult"))
            Dim from As IPEndPoint = Nothing
            Dim packet = udp.Receive(from)
            Dim mac As Byte() = {&H0, &H10, &H4B, &HBA, &H7A, &H51}
            Assert.Equal(Enumerable.Repeat(CByte(&HFF), 6).Concat(Enumerable.Repeat(mac, 16).SelectMany(Function(b) b)), packet)
        End Using
    End Sub

End Class
