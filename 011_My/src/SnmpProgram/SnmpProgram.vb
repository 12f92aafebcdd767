' Runs an interactive console SNMP walk. It prompts for an agent host, a community and an optional
' MIB file, then drives one SnmpManager through Initialize, an optional LoadMibFile, Open, Get, a
' GetNext loop, Close and Shutdown. Each manager call reports its outcome through LastError, which
' Main reads right after the step to decide whether to go on, with zero meaning success. ReadInput
' supplies the prompted values with defaults, and PrintSnmpObject and GetTypeString format each
' retrieved object. The module-level constants object serves both Main, for the protocol version,
' and GetTypeString, for the type codes.
Imports AxNetwork

Namespace SnmpProgram
Module SnmpProgram

    ''' <summary>
    ''' Created once when the module loads and read by both Main and GetTypeString, so every
    ''' constant comes from this one instance.
    ''' </summary>
    Private g_objConstants As NwConstants = New NwConstantsClass()

    <STAThread()> _
    Sub Main()
        ' Create component instances.
        Dim objSnmpManager As SnmpManager = New SnmpManagerClass()
        Dim objSnmpObject As SnmpObject = New SnmpObjectClass()

        ' Some variables.
        Dim strMibFile As String = ""
        Dim strAgent As String = ""
        Dim strCommunity As String = ""
        Dim strOID As String = ""

        ' Print component info. 
        Dim strActiveXpertsInfo As String = _
            "ActiveXperts Network Component {0}" + vbLf + _
            "Build: {1}" + vbLf + _
            "Module: {2}" + vbLf + _
            "License Status: {3}" + vbLf + _
            "License Key: {4}" + vbLf

        ' The five manager properties fill placeholders {0} to {4} of the format text in the order
        ' given.
        Console.WriteLine(strActiveXpertsInfo, _
                                          objSnmpManager.Version, _
                                          objSnmpManager.Build, _
                                          objSnmpManager.Module, _
                                          objSnmpManager.LicenseStatus, _
                                          objSnmpManager.LicenseKey)

        ' Query SNMP agent.
        strAgent = ReadInput("Enter SNMP (remote) host", "localhost", False)
        strCommunity = ReadInput("Enter community", "public", False)

        ' Load MIB file.
        strMibFile = ReadInput("Enter MIB file (optional)", "", True)

        Console.WriteLine("Agent: {0}", strAgent)
        Console.WriteLine("Community: {0}", strCommunity)
        Console.WriteLine("MIB File: {0}", strMibFile)

        ' Set protocol version.
        objSnmpManager.ProtocolVersion = g_objConstants.nwSNMP_VERSION_V2C

        ' Initialize.
        objSnmpManager.Initialize()
        Console.WriteLine("Initialize, result: {0}: ({1})", _
                          objSnmpManager.LastError.ToString(), _
                          objSnmpManager.GetErrorDescription(objSnmpManager.LastError))

        ' Check error code.
        If objSnmpManager.LastError <> 0 Then
            ' Initialize failed, so the program pauses five seconds to keep the console readable,
            ' then returns without opening, closing or shutting down.
            System.Threading.Thread.Sleep(5000)
            Exit Sub
        End If

        ' Load MIB file.
        If strMibFile <> "" Then
            ' Skipped when the MIB prompt was left blank, because ReadInput then returns its empty
            ' default.
            objSnmpManager.LoadMibFile(strMibFile)
        End If

        ' Open (connect).
        objSnmpManager.Open(strAgent, strCommunity, 161)
        Console.WriteLine("Open, result: {0}: ({1})", _
                          objSnmpManager.LastError.ToString(), _
                          objSnmpManager.GetErrorDescription(objSnmpManager.LastError))

        ' Close runs only after a successful Open, while Shutdown below runs on this path either
        ' way, pairing it with the successful Initialize.
        If objSnmpManager.LastError = 0 Then

            ' Loop through SNMP table.
            strOID = "system.sysName.0"
            ' The walk starts at this OID, and a failure here is reported once with the loop
            ' skipped.
            objSnmpObject = objSnmpManager.Get(strOID)

            If objSnmpManager.LastError <> 0 Then
                Console.WriteLine("Get, result: {0}: ({1})", _
                                  objSnmpManager.LastError.ToString(), _
                                  objSnmpManager.GetErrorDescription(objSnmpManager.LastError))
            Else

                ' Each pass prints the current object and then fetches the next one. The loop ends
                ' at the first call that leaves LastError nonzero, and the object from that
                ' failing call is not printed.
                While objSnmpManager.LastError = 0
                    PrintSnmpObject(objSnmpObject)
                    objSnmpObject = objSnmpManager.GetNext()
                End While

            End If

            ' Close.
            objSnmpManager.Close()
            Console.WriteLine("Close, result: {0}: ({1})", _
                              objSnmpManager.LastError.ToString(), _
                              objSnmpManager.GetErrorDescription(objSnmpManager.LastError))

        End If

        ' Shutdown.
        objSnmpManager.Shutdown()
        Console.WriteLine("Shutdown, result: {0}: ({1})", _
                          objSnmpManager.LastError.ToString(), _
                          objSnmpManager.GetErrorDescription(objSnmpManager.LastError))

        Console.WriteLine("Ready.")

        ' Wait about 5 seconds so window isn't closed immediately.
        System.Threading.Thread.Sleep(5000)

    End Sub

    ' Read user input.
    Private Function ReadInput(ByVal strTitle As String, ByVal strDefaultValue As String, ByVal bAllowEmpty As Boolean) As String
        Dim strReadLine As String
        Dim strReturn As String = ""

        ' With no default the prompt is the bare title, otherwise it tells the user that a blank
        ' line picks the default.
        If strDefaultValue = "" Then
            Console.WriteLine("{0}:", strTitle)
        Else
            Console.WriteLine("{0}, leave blank to use: {1}", strTitle, strDefaultValue)
        End If

        ' The loop repeats only while nothing has been entered, empty input is not allowed and
        ' there is no default. For the community prompt with default "public", a blank line gives
        ' "" = "" AndAlso (True AndAlso False), which is False, so the loop exits and "public" is
        ' returned.
        Do
            Console.Write("  > ")
            strReadLine = Console.ReadLine()
            ' Nothing means input has ended, so the loop stops and the default is returned.
            If strReadLine Is Nothing Then Exit Do
            If strReadLine.Length > 0 Then
                strReturn = strReadLine
            End If
        Loop While strReturn = "" AndAlso (Not bAllowEmpty AndAlso strDefaultValue = "")

        If strReturn = "" Then
            Return strDefaultValue
        End If

        Return strReturn
    End Function


    ' Print the properties of an SnmpObject.
    Private Sub PrintSnmpObject(ByVal objSnmpObject As SnmpObject)
        Console.WriteLine("OID : {0}", objSnmpObject.OID)
        Console.WriteLine("   Name : {0}", objSnmpObject.OIDName)
        Console.WriteLine("   Value : {0}", objSnmpObject.Value)
        ' Type is a numeric code, which GetTypeString turns into its constant name.
        Console.WriteLine("   Type  : {0}", GetTypeString(objSnmpObject.Type))
    End Sub


    ' Get type as string.
    Private Function GetTypeString(ByVal numType As Integer) As String
        Dim strType As String = ""

        ' The cases are property values, evaluated at run time and tested in order, so the first
        ' matching constant wins, and any code not listed yields "UNKNOWN".
        Select Case numType
            Case g_objConstants.nwSNMP_TYPE_INTEGER32
                strType = "nwSNMP_TYPE_INTEGER32"
            Case g_objConstants.nwSNMP_TYPE_BITS
                strType = "nwSNMP_TYPE_BITS"
            Case g_objConstants.nwSNMP_TYPE_OCTETSTRING
                strType = "nwSNMP_TYPE_OCTETSTRING"
            Case g_objConstants.nwSNMP_TYPE_NULL
                strType = "nwSNMP_TYPE_NULL"
            Case g_objConstants.nwSNMP_TYPE_OBJECTIDENTIFIER
                strType = "nwSNMP_TYPE_OBJECTIDENTIFIER"
            Case g_objConstants.nwSNMP_TYPE_SEQUENCE
                strType = "nwSNMP_TYPE_SEQUENCE"
            Case g_objConstants.nwSNMP_TYPE_IPADDRESS
                strType = "nwSNMP_TYPE_IPADDRESS"
            Case g_objConstants.nwSNMP_TYPE_COUNTER32
                strType = "nwSNMP_TYPE_COUNTER32"
            Case g_objConstants.nwSNMP_TYPE_GAUGE32
                strType = "nwSNMP_TYPE_GAUGE32"
            Case g_objConstants.nwSNMP_TYPE_TIMETICKS
                strType = "nwSNMP_TYPE_TIMETICKS"
            Case g_objConstants.nwSNMP_TYPE_OPAQUE
                strType = "nwSNMP_TYPE_OPAQUE"
            Case g_objConstants.nwSNMP_TYPE_COUNTER64
                strType = "nwSNMP_TYPE_COUNTER64"
            Case g_objConstants.nwSNMP_TYPE_UNSIGNED32
                strType = "nwSNMP_TYPE_UNSIGNED32"
            Case Else
                strType = "UNKNOWN"
        End Select

        Return strType
    End Function

End Module
End Namespace
