Public Class ProgramStartTests

    <Fact>
    Public Sub NtpProgramPrintsItsHeader()
        Dim output = Programs.Run("012_NtpProgram/src/bin/Debug/NtpProgram.exe", "nothing-here.invalid")
        Assert.Contains("License Status: No license registered", output)
        Assert.Contains("GetTime", output)
    End Sub

End Class
