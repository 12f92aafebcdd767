Imports System.Globalization
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports System.Threading.Tasks

Public Class NtpTests

    ''' <summary>
    ''' Each test passes one argument: empty for the default server, or a server name or address.
    ''' </summary>
    Const NtpProgram = "012_NtpProgram/src/bin/Debug/NtpProgram.exe"

    <Fact>
    Public Sub NtpProgramPrintsTheServersTimeAndOffset()
        Servers.Start("chrony")
        Dim output = Programs.Run(NtpProgram, "")
        Assert.Contains("GetTime, result: 0: (Success)", output)
        ' chrony serves this machine's own clock: the same time, no difference.
        Dim shown = DateTime.ParseExact(Regex.Match(output, "Time on timeserver: (\S+ \S+)").Groups(1).Value,
            "yyyy/M/d H:m:s", CultureInfo.InvariantCulture)
        ' The printed time is compared with UtcNow, so it must be UTC; the range lets it be up to
        ' a second ahead or ten seconds behind, covering whole-second output and the program's run
        ' time.
        Assert.InRange((DateTime.UtcNow - shown).TotalSeconds, -1, 10)
        Assert.Contains("Difference between Time Server and Local Computer: 0 seconds", output)
    End Sub

    <Fact>
    Public Sub TimePageShowsTheServersTimeAndOffset()
        Servers.Start("chrony")
        Servers.MapHosts("time.example")
        Dim page = WebPage.Open("002_AxNetworkVb", "TimePage.aspx")
        page.Click("ctlQuery")
        Assert.Equal("0: Success", page("ctlResult"))
        ' Only the zero-padded date is checked; the trailing space requires the time to follow it.
        Assert.Contains(DateTime.UtcNow.ToString("yyyy/MM/dd "), page("ctlTimeInfo"))
        Assert.Contains("Difference between Time Server and Local Computer: 0 seconds", page("ctlTimeInfo"))
    End Sub

    <Fact>
    Public Sub NtpProgramShowsTheErrorForANameThatDoesNotResolve()
        Dim output = Programs.Run(NtpProgram, "nothing-here.invalid")
        Assert.Contains("GetTime, result: 1401: (The time server's name does not resolve)", output)
        Assert.DoesNotContain("Time on timeserver", output)
    End Sub

    ''' <summary>A server on 127.0.0.2 answers with the given first byte (leap, version, mode), stratum,
    ''' reference id and clock offset; only a synchronised server-mode reply gives a time.</summary>
    <Theory>
    <InlineData(&H24, 2, "LOCL", 100, "0: (Success)", "Local Computer: 100 seconds")>
    <InlineData(&H23, 2, "LOCL", 0, "1404: (The answer is not in server mode)", Nothing)>
    <InlineData(&HE4, 2, "LOCL", 0, "1405: (The time server is not synchronised)", Nothing)>
    <InlineData(&H24, 0, "RATE", 0, "1406: (The time server sent a kiss-o'-death: RATE)", Nothing)>
    Public Sub NtpProgramUsesOnlyASynchronisedServerReply(first As Integer, stratum As Integer, refId As String,
                                                         offset As Integer, result As String, difference As String)
        Dim udp As New UdpClient(New IPEndPoint(IPAddress.Parse("127.0.0.2"), 123))
        ' Receive gives up after 20 seconds if the program never sends, so the task cannot hang
        ' the test.
        udp.Client.ReceiveTimeout = 20000
        ' The reply is built in a background task so the program can run meanwhile; Using closes
        ' the socket after one reply.
        Dim server = Task.Run(Sub()
                                  Using udp
                                      Dim client As IPEndPoint = Nothing
                                      Dim request = udp.Receive(client)
                                      ' An NTP packet is 48 bytes, indices 0 to 47.
                                      Dim reply(47) As Byte
                                      ' Byte 0 holds leap (top 2 bits), version (next 3) and mode
                                      ' (low 3): &H24 is leap 0, version 4, mode 4; &H23 has mode
                                      ' 3; &HE4 has leap 3.
                                      reply(0) = CByte(first)
                                      ' Stratum 0 marks a kiss-o'-death reply, whose reference id
                                      ' carries the code, here RATE.
                                      reply(1) = CByte(stratum)
                                      ' The reference id fills bytes 12 to 15; four ASCII
                                      ' characters are copied, so refId needs at least four.
                                      Text.Encoding.ASCII.GetBytes(refId, 0, 4, reply, 12)
                                      ' The request's transmit timestamp (bytes 40 to 47) is
                                      ' echoed as the originate timestamp (24 to 31) so the client
                                      ' can match the reply.
                                      Array.Copy(request, 40, reply, 24, 8)
                                      ' NTP counts seconds from the epoch built here; offset moves
                                      ' the server's clock, e.g. 100 puts it 100 seconds ahead,
                                      ' which the program reports as the difference.
                                      Dim seconds = (DateTime.UtcNow.AddSeconds(offset) - New DateTime(1900, 1, 1)).TotalSeconds
                                      ' Whole seconds fill the high 32 bits and the fraction,
                                      ' scaled to 2^32, the low 32: 0.5 seconds becomes
                                      ' &H7FFFFFFF.
                                      Dim stamp = CULng(Math.Floor(seconds)) << 32 Or CULng(Math.Floor((seconds - Math.Floor(seconds)) * 4294967295.0))
                                      ' Bytes go out big-endian into both the receive (32 to 39)
                                      ' and transmit (40 to 47) timestamps; i = 0 takes the top
                                      ' byte with a shift of 56.
                                      For i = 0 To 7
                                          reply(32 + i) = CByte((stamp >> (56 - 8 * i)) And &HFFUL)
                                          reply(40 + i) = reply(32 + i)
                                      Next
                                      udp.Send(reply, 48, client)
                                  End Using
                              End Sub)
        Dim output = Programs.Run(NtpProgram, "127.0.0.2")
        ' Waiting after the program exits makes a failure inside the server task, such as a
        ' receive timeout, fail the test.
        server.Wait()
        Assert.Contains("GetTime, result: " & result, output)
        If difference Is Nothing Then
            Assert.DoesNotContain("Time on timeserver", output)
        Else
            Assert.Contains(difference, output)
        End If
    End Sub

End Class
