' Prompts for a POP3 host, account and password, optionally puts the AEmailLib Pop3 object into
' secure mode on port 995, connects, and prints the header fields of each message in the inbox.
' After every library call the program prints pop3.LastError and its description, and a value of 0
' lets the next step run. All input goes through ReadInput, which repeats its prompt until it gets
' a non-empty line unless empty answers are allowed.
Imports System.IO

Module Pop3Program

<STAThread()> _
Sub Main()

    Dim iTotal, iMsg As Integer
    Dim pop3 As AEmailLib.Pop3 = New AEmailLib.Pop3Class
    Dim header As AEmailLib.EMailMessage = Nothing
    Dim EConst As AEmailLib.EMailConstants = New AEmailLib.EMailConstantsClass

    iMsg = 0 : iTotal = 0

    ' The log path is set before any server call, and the same path is printed below so the user
    ' can find the file.
    pop3.LogFile = String.Format("{0}{1}", Path.GetTempPath, "Pop3Log.txt")
    Console.WriteLine("ActiveXperts ActiveEmail Toolkit: Build: " & pop3.Build & "; Module: " & pop3.Module)
    Console.WriteLine(String.Empty)
    Console.WriteLine("Log file can be found here:")
    Console.WriteLine(pop3.LogFile)
    Console.WriteLine(String.Empty)

    Dim strHostName, strAccount, strPassword, strTemp As String

    strHostName = ReadInput("Enter POP3 server (IP address or host name): ", False)
    strAccount = ReadInput("Enter POP3 account: ", False)
    strPassword = ReadInput("Enter POP3 password: ", False)

    Do
        ' The answer is upper-cased, so "y", "yes" and "No" are all accepted, and any other first
        ' letter asks again.
        strTemp = ReadInput("Is " & strHostName & " a secure POP3 server (y/n)?", False).ToUpper
    Loop While Not (strTemp.StartsWith("Y") Or strTemp.StartsWith("N"))

    If strTemp.StartsWith("Y") Then
        ' This runs before Connect, and an "N" answer leaves the Pop3 object's defaults unchanged.
        pop3.SetSecure(995)
        Console.WriteLine("SetSecure, result: " & pop3.LastError.ToString & " (" & pop3.GetErrorDescription(pop3.LastError) & ")")
    End If

    pop3.Connect(strHostName, strAccount, strPassword)
    Console.WriteLine("Connect, result: " & pop3.LastError.ToString & " (" & pop3.GetErrorDescription(pop3.LastError) & ")")

    If (pop3.LastError = 0) Then

        iTotal = pop3.CountMessages
        Console.WriteLine("CountMessages, result: " & pop3.LastError.ToString & " (" & pop3.GetErrorDescription(pop3.LastError) & ")")
        Console.WriteLine("#Messages in inbox: " & iTotal.ToString)
        Console.WriteLine("Listing messages...")

        ' Message numbers run from 1 to iTotal, so with an empty inbox (iTotal = 0) the loop body
        ' never runs.
        For iMsg = 1 To iTotal

            header = pop3.GetEmailHeader(iMsg)
            Console.WriteLine("GetEmailHeader, result: " & pop3.LastError.ToString & " (" & pop3.GetErrorDescription(pop3.LastError) & ")")

            ' A failed header read skips only that message, and the loop moves on to the next
            ' number.
            If (pop3.LastError = 0) Then
                Console.WriteLine("MessageID        : " & header.ID)
                Console.WriteLine("   From          : " + header.FromAddress)
                Console.WriteLine("   From Name     : " + header.FromName)
                Console.WriteLine("   To            : " + header.ToAddress)
                Console.WriteLine("   Subject       : " + header.Subject)
                Console.WriteLine("   Date          : " + header.Date)
                Console.WriteLine(String.Empty)
            End If

        Next
    End If

    ' This line is reached whether or not Connect succeeded.
    pop3.Disconnect()
    Console.WriteLine("Disconnected.")
    Console.WriteLine("Ready.")
    Console.WriteLine("Press <ENTER> to continue.")
    Console.ReadLine()
End Sub

Private Function ReadInput(ByVal strTitle, ByVal bAllowEmpty) As String

    Dim strInput As String = String.Empty
    Dim strTemp As String = String.Empty

    Console.WriteLine(strTitle)

    Do
        Console.Write("  > ")
        strInput = Console.ReadLine

        ' strTemp keeps only a non-empty line, so a bare Enter prompts again when bAllowEmpty is
        ' False and returns String.Empty when it is True.
        If strInput.Length > 0 Then
            strTemp = strInput
        End If
    Loop While Not ((strTemp <> String.Empty) Or (bAllowEmpty))

    ReadInput = strTemp
End Function
End Module
