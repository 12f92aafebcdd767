''' <summary>
''' Tests TFTP against tftpd, whose served folder is read directly to check results. The put program
''' is given a missing file first, must say so and ask again, then uploads a 1024-byte file byte for
''' byte. The page downloads readme.txt, uploads it under a new name, then downloads to a typed
''' folder.
''' </summary>
Public Class TftpTests

    <Fact>
    Public Sub TftpPutProgramAsksAgainForAMissingFileThenUploadsIt()
        Servers.Start("tftpd")
        Servers.MapHosts("tftpserver.example")
        ' Two full blocks: the upload ends with an empty DATA block.
        Dim name = "tftp-put-" & Guid.NewGuid().ToString() & ".bin"
        Dim local = Path.Combine(Path.GetTempPath(), name)
        ' Mod 251 gives a pattern that does not repeat every 256 bytes, so a misplaced block shows
        ' up as different bytes.
        Dim content = Enumerable.Range(0, 1024).Select(Function(i) CByte(i Mod 251)).ToArray()
        File.WriteAllBytes(local, content)
        ' The program takes a Windows path; MONO_IOMAP maps its backslashes.
        Dim output = Programs.Run("004_TftpPutProgram/src/bin/Debug/TftpPutProgram.exe",
            "", local & ".missing", local.Replace("/", "\"), "")
        ' The missing path is refused and asked for again; the blank last answer takes the offered
        ' remote name.
        Assert.Contains("File: " & local & ".missing does not exist.", output)
        Assert.Contains("leave blank to use: /network-component/" & name, output)
        Assert.Contains("Put, result: 0: (Success)", output)
        Assert.Equal(content, File.ReadAllBytes("/tmp/axnetwork-servers/tftp/network-component/" & name))
    End Sub

    <Fact>
    Public Sub TftpPageGetsAndPutsAFile()
        Servers.Start("tftpd")
        Servers.MapHosts("tftp-server.example")
        Dim served = "/tmp/axnetwork-servers/tftp/network-component/"
        Dim page = WebPage.Open("002_AxNetworkVb", "tftp.aspx")
        ' A GUID in the name keeps each run's upload distinct on the server.
        Dim name = "tftp-vbpage-" & Guid.NewGuid().ToString() & ".txt"
        Dim local = Path.Combine(Path.GetTempPath(), name)
        page.Set("ctlLocalFile", local)
        ' No remote file is typed, so the GET fetches the page's default, which must equal
        ' readme.txt in the served folder.
        page.Click("ctlGET")
        Assert.Equal("0: Success", page("ctlResult"))
        Assert.Equal(File.ReadAllBytes(served & "readme.txt"), File.ReadAllBytes(local))
        page.Set("ctlRemoteFile", "/network-component/" & name)
        page.Click("ctlPUT")
        Assert.Equal("0: Success", page("ctlResult"))
        Assert.Equal(File.ReadAllBytes(local), File.ReadAllBytes(served & name))

        ' A local file typed in another folder stays in the temporary folder.
        File.Delete(local)
        page.Set("ctlLocalFile", "/srv/axnetwork-elsewhere/" & name)
        page.Click("ctlGET")
        Assert.Equal("0: Success", page("ctlResult"))
        Assert.True(File.Exists(local))
    End Sub

End Class
