''' <summary>
''' Runs the POP3 console program against dovecot with scripted console input. One run answers the
''' secure-server question with an invalid reply first, must be asked again, then lists both inbox
''' headers after SetSecure succeeds. The other gives a wrong password on the plain port and expects
''' the error code, no SetSecure and no listing.
''' </summary>
Public Class Pop3Tests

    Const Exe As String = "006_Pop3Program/src/bin/Debug/Pop3Program.exe"

    <Fact>
    Public Sub Pop3ProgramListsBothHeadersOverTlsAfterAskingAgain()
        Servers.Start("dovecot")
        ' The arguments are the lines typed at the prompts in order; "maybe" is neither y nor n,
        ' so the secure question comes again and "y" answers it.
        Dim output = Programs.Run(Exe, "127.0.0.1", "pop3user", "pop3pass", "maybe", "y", "")
        ' Splitting on the prompt gives one piece more than there are prompts, so Length - 1
        ' counts how often it was asked: 2.
        Assert.Equal(2, output.Split(New String() {"a secure POP3 server (y/n)?"}, StringSplitOptions.None).Length - 1)
        Assert.Contains("SetSecure, result: 0 (Success)", output)
        Assert.Contains("#Messages in inbox: 2", output)
        Assert.Contains("MessageID        : <msg1@mail.example>", output)
        Assert.Contains("   From          : alice@mail.example", output)
        Assert.Contains("   From Name     : Alice Sender", output)
        Assert.Contains("   To            : pop3user@mail.example", output)
        Assert.Contains("   Subject       : Test message 2", output)
        Assert.Contains("   Date          : Mon, 02 Jan 2024 10:00:00 +0000", output)
    End Sub

    <Fact>
    Public Sub WrongPasswordOnPlainPortShowsTheErrorAndListsNothing()
        Servers.Start("dovecot")
        Dim output = Programs.Run(Exe, "127.0.0.1", "pop3user", "wrong", "n", "")
        Assert.DoesNotContain("SetSecure", output)
        Assert.Contains("Connect, result: 1102 (The POP3 server rejected the account or password)", output)
        Assert.DoesNotContain("#Messages", output)
        Assert.Contains("Ready.", output)
    End Sub

End Class
