Imports System.IO
Imports System.Threading

Module TftpPutProgram

    Sub Main()
        Dim TftpServer As New AxNetwork.TftpServer
        'Initiate the variables required to get a user input.
        Dim strLocalFileName As String
        Dim strRemoteFileName As String
        Dim strHost As String
        Console.WriteLine("ActiveXperts Network Component {0}" + vbLf + "Build: {1}" + vbLf + "Module: {2}" + vbLf + "License Status: {3}" + vbLf + "License Key: {4}" + vbLf, _
                           TftpServer.Version, _
                           TftpServer.Build, _
                           TftpServer.Module, _
                           TftpServer.LicenseStatus, _
                           TftpServer.LicenseKey)

        'The log file is important for being able to detect any problems.
        'Setup the log file name and location. The user executing this program must have permissions to write in this directory.
        TftpServer.LogFile = Path.GetTempPath() + "Tftp.log"
        Console.WriteLine("Log file used: {0}" + vbLf, TftpServer.LogFile)

        'Read user input for the remote host.
        strHost = ReadInput("Enter a host name or IP address", "tftpserver.example", True)

        'Read user input for local file to transfer to the remote system.
        strLocalFileName = ""
        ' File.Exists("") is False, so the loop always prompts at least once and repeats until an
        ' existing local file is named.
        While File.Exists(strLocalFileName) = False
            If strLocalFileName <> "" Then
                Console.WriteLine(String.Format("File: {0} does not exist.", strLocalFileName))
            End If
            strLocalFileName = ReadInput("Enter the filename on the localcomputer", "", False)
        End While

        Dim strOnlyFileName As String = ""

        'Get only the filename for the default value of the 3rd parameter. Checking if the
        '2nd parameter contains back slashes.
        If strLocalFileName.Contains("\") Then
            ' Only backslashes are treated as separators. For example, "C:\data\a.txt" gives
            ' "a.txt" and the default "/network-component/a.txt".
            strOnlyFileName = strLocalFileName.Substring(strLocalFileName.LastIndexOf("\") + 1)
        Else
            strOnlyFileName = strLocalFileName
        End If

        'Ask user the remote file name and store name on the TFTP server.
        Dim strDefaultRemoteName As String = String.Format("/network-component/{0}", strOnlyFileName)
        strRemoteFileName = ReadInput("Enter the filename on the remote TFTP host", strDefaultRemoteName, True)

        'Set the hostport to the default 69. Make a Put request to the host.
        TftpServer.HostPort = 69
        ' LogFile and HostPort are set before Put so that they apply to this transfer. The outcome
        ' is then read from LastError.
        TftpServer.Put(strHost, strLocalFileName, strRemoteFileName)

        'Simply display the result of the operation.
        Console.WriteLine("Put, result: {0}: ({1})", TftpServer.LastError.ToString(), TftpServer.GetErrorDescription(TftpServer.LastError))

        Console.WriteLine("Ready.")
        'Make a pause so the user can read the result.
        Thread.Sleep(3000)
    End Sub

    ''' <summary>
    ''' Prompts for one value and returns the typed text, or strDefaultValue when the line is blank.
    ''' This can return "" only if bAllowEmpty is True and the default is empty.
    ''' </summary>
    Private Function ReadInput(ByVal strTitle As String, ByVal strDefaultValue As String, ByVal bAllowEmpty As Boolean) As String
        Dim strInput As String
        Dim strReadLine As String = ""
        REM Check if we have a default value or if empty input is allowed.
        If strDefaultValue = "" Then
            Console.WriteLine("{0}:", strTitle)
        Else
            Console.WriteLine("{0}, leave blank to use: {1}", strTitle, strDefaultValue)
        End If
        Do
            Console.Write("  > ")
            strInput = Console.ReadLine()
            If strInput.Length > 0 Then strReadLine = strInput
        Loop While (strReadLine = "" AndAlso (Not (bAllowEmpty) AndAlso strDefaultValue = ""))
        If strReadLine = "" Then
            ReadInput = strDefaultValue
        Else
            ReadInput = strReadLine
        End If
    End Function
End Module
