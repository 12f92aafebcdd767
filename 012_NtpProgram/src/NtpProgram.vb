' Prints the network component's version and license details, points its log at a file in the temp
' folder, then asks for a time server and queries it. When the query succeeds, it prints the
' server's date and time and its offset from the local clock. ReadInput supplies the server name
' and falls back to a default on a blank line.
Imports System.Threading
Imports System.IO

Module NtpProgram

    <STAThread()>
    Sub Main()
        Dim ntp As AxNetwork.Ntp = New AxNetwork.NtpClass()
        Dim strTimeServer As String, strFormat As String
        ' Five elements (indices 0 to 4), one per placeholder in the first format string.
        Dim arrArgs(4) As Object

        strFormat = "ActiveXperts Network Component {0}" + vbLf + "Build: {1}" + vbLf + _
                    "Module: {2}" + vbLf + "License Status: {3}" + vbLf + "License Key: {4}" + vbLf
        arrArgs(0) = ntp.Version
        arrArgs(1) = ntp.Build
        arrArgs(2) = ntp.Module
        arrArgs(3) = ntp.LicenseStatus
        arrArgs(4) = ntp.LicenseKey

        Console.WriteLine(strFormat, arrArgs)

        ntp.LogFile = Path.GetTempPath() + "Ntp.log"
        Console.WriteLine("Log file used: {0}" + vbLf, ntp.LogFile)

        strTimeServer = ReadInput("Enter a Time Server ", "ntp.example", False)

        ntp.GetTime(strTimeServer)
        Console.WriteLine("GetTime, result: {0}: ({1})", ntp.LastError.ToString(), _
                          ntp.GetErrorDescription(ntp.LastError))

        If (ntp.LastError = 0) Then
            strFormat = "Time on timeserver: {0}/{1}/{2} {3}:{4}:{5}"
            ' ReDim without Preserve makes six fresh elements, matching the six placeholders of
            ' the time format.
            ReDim arrArgs(5)
            arrArgs(0) = ntp.Year.ToString()
            arrArgs(1) = ntp.Month.ToString()
            arrArgs(2) = ntp.Day.ToString()
            arrArgs(3) = ntp.Hour.ToString()
            arrArgs(4) = ntp.Minute.ToString()
            arrArgs(5) = ntp.Second.ToString()
            Console.WriteLine(strFormat, arrArgs)
            Console.WriteLine("Difference between Time Server and Local Computer: {0} seconds", ntp.LocalOffsetSeconds.ToString())
        End If

        Console.WriteLine("")
        Console.WriteLine("Ready.")
        ' Keeps the console window visible for five seconds before the program ends.
        Thread.Sleep(5000)
    End Sub

    'reads a value from the console
    Private Function ReadInput(ByVal strTitle As String, ByVal strDefaultValue As String, ByVal bAllowEmpty As Boolean) As String
        Dim strLine As String = ""
        Dim strValue As String = ""
        If (strDefaultValue = "") Then
            Console.WriteLine("{0}:", strTitle)
        Else
            Console.WriteLine("{0}, leave blank to use: {1}", strTitle, strDefaultValue)
        End If
        Do
            Console.Write("  > ")
            strLine = Console.ReadLine()
            ' Nothing means input has ended; exiting here avoids reading Length on Nothing and
            ' looping forever.
            If strLine Is Nothing Then Exit Do
            If (strLine.Length > 0) Then
                strValue = strLine
            End If
        Loop While (strValue = "" And bAllowEmpty = False And strDefaultValue = "")
        If (strValue = "") Then
            ReadInput = strDefaultValue
        Else
            ReadInput = strValue
        End If
    End Function

End Module
