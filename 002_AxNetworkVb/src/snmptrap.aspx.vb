''' <summary>
''' Renders a form for sending one SNMP trap and sends it when the Get button is clicked. Page_Load
''' fills in defaults only on the first request, so postbacks keep what the user typed. The click
''' handler resets the trap manager, picks the protocol version and initializes the manager. It then
''' builds one trap carrying one variable binding, sends it and shows the result code with its
''' description. Each step runs only while the result code is still 0, and Shutdown is called at the
''' end of the handler.
''' </summary>
Public Class snmptrap
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' These are page fields, so a new manager and constants object are created for each request,
    ''' and both handlers and GetTypeCode share them.
    ''' </summary>
    Dim objSnmpTrapManager As AxNetwork.SnmpTrapManager = New AxNetwork.SnmpTrapManagerClass
    Dim objConstants As AxNetwork.NwConstants = New AxNetwork.NwConstantsClass

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The text of these dropdown entries is what GetTypeCode later matches to get the numeric
        ' type code.
        Dim arrTypes() As String = {"nwSNMP_TYPE_UNDEFINED", "nwSNMP_TYPE_INTEGER32", "nwSNMP_TYPE_BITS", "nwSNMP_TYPE_OCTETSTRING", "nwSNMP_TYPE_NULL", _
                                    "nwSNMP_TYPE_OBJECTIDENTIFIER", "nwSNMP_TYPE_SEQUENCE", "nwSNMP_TYPE_IPADDRESS", "nwSNMP_TYPE_COUNTER32", _
                                    "nwSNMP_TYPE_GAUGE32", "nwSNMP_TYPE_TIMETICKS", "nwSNMP_TYPE_OPAQUE", "nwSNMP_TYPE_COUNTER64", "nwSNMP_TYPE_UNSIGNED32", "nwSNMP_TYPE_COUNTER64"}
        Dim strType As String

        ' On postback, view state restores the user's entries, so the defaults must not overwrite
        ' them.
        If (False = IsPostBack) Then
            ctlInfo.Text = String.Format("Module [{0}]; Build [{1}]", objSnmpTrapManager.Module, objSnmpTrapManager.Build)

            ctlAgent.Text = "localhost"
            ctlPort.Text = "162"
            ctlCommunity.Text = "public"

            ctlProtocol.Items.Clear()
            ctlProtocol.Items.Add("SNMP v2c")
            ctlProtocol.Items.Add("SNMP v1")

            ctlOID.Text = "system.sysDescr.0"

            ctlDataType.Items.Clear()
            For Each strType In arrTypes
                ctlDataType.Items.Add(strType)
            Next
            ' Preselects the string type so that it fits the default OID and its text value.
            ctlDataType.SelectedValue = "nwSNMP_TYPE_OCTETSTRING"
            ctlDataValue.Text = "A system description"

            ctlResult.Text = String.Empty
        End If
    End Sub

    Protected Sub ctlGet_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ctlGet.Click
        Dim nReturn As Integer
        Dim objTrap As AxNetwork.SnmpTrap
        Dim objObject As AxNetwork.SnmpObject

        'Reset the SnmpTrapManager object
        objSnmpTrapManager.Clear()

        'Which SNMP version do we use?
        If (ctlProtocol.SelectedItem.Text = "SNMP v1") Then
            objSnmpTrapManager.ProtocolVersion = objConstants.nwSNMP_VERSION_V1
        Else
            ' Any item whose text is not exactly "SNMP v1" lands here, so v2c is the fallback.
            objSnmpTrapManager.ProtocolVersion = objConstants.nwSNMP_VERSION_V2C
        End If

        ' An empty or non-numeric port throws FormatException here, before Initialize, instead of
        ' producing a result code.
        Dim nPort As Integer = Integer.Parse(ctlPort.Text)
        objSnmpTrapManager.Initialize()
        ' LastError holds the result code of the last call. Only 0 lets the following steps run,
        ' so the first failing step's code is the one displayed.
        nReturn = objSnmpTrapManager.LastError

        'Trap object
        If (nReturn = 0) Then
            objTrap = New AxNetwork.SnmpTrapClass
            objObject = New AxNetwork.SnmpObjectClass

            objTrap.Clear()
            objTrap.Host = ctlAgent.Text
            objTrap.Community = ctlCommunity.Text
            ' The port was parsed before Initialize, so for example "162" arrives here as 162.
            objTrap.Port = nPort

            objObject.Clear()
            objObject.OID = ctlOID.Text
            objObject.Type = GetTypeCode(ctlDataType.SelectedItem.Value)
            ' The value is always the raw text box string, whatever type was chosen.
            objObject.Value = ctlDataValue.Text

            objTrap.AddObject(objObject) 'Pass-by-reference

            ' The trap's own LastError after AddObject decides whether Send runs.
            nReturn = objTrap.LastError
        End If

        'Send the trap
        If (nReturn = 0) Then
            objSnmpTrapManager.Send(objTrap) 'Pass-by-reference

            nReturn = objSnmpTrapManager.LastError
        End If

        'Show the results
        ctlResult.Text = String.Format("{0}: {1}", nReturn, objSnmpTrapManager.GetErrorDescription(nReturn))

        ' Runs whether or not an earlier step failed, after the result text has been built. On
        ' success that text reads "0: " followed by the manager's description of code 0.
        objSnmpTrapManager.Shutdown()
    End Sub

    Private Function GetTypeCode(ByVal strType As String) As Integer
        Select Case strType
            Case "nwSNMP_TYPE_INTEGER32"
                Return objConstants.nwSNMP_TYPE_INTEGER32
            Case "nwSNMP_TYPE_BITS"
                Return objConstants.nwSNMP_TYPE_BITS
            Case "nwSNMP_TYPE_OCTETSTRING"
                Return objConstants.nwSNMP_TYPE_OCTETSTRING
            Case "nwSNMP_TYPE_NULL"
                Return objConstants.nwSNMP_TYPE_NULL
            Case "nwSNMP_TYPE_OBJECTIDENTIFIER"
                Return objConstants.nwSNMP_TYPE_OBJECTIDENTIFIER
            Case "nwSNMP_TYPE_SEQUENCE"
                Return objConstants.nwSNMP_TYPE_SEQUENCE
            Case "nwSNMP_TYPE_IPADDRESS"
                Return objConstants.nwSNMP_TYPE_IPADDRESS
            Case "nwSNMP_TYPE_COUNTER32"
                Return objConstants.nwSNMP_TYPE_COUNTER32
            Case "nwSNMP_TYPE_GAUGE32"
                Return objConstants.nwSNMP_TYPE_GAUGE32
            Case "nwSNMP_TYPE_TIMETICKS"
                Return objConstants.nwSNMP_TYPE_TIMETICKS
            Case "nwSNMP_TYPE_OPAQUE"
                Return objConstants.nwSNMP_TYPE_OPAQUE
            Case "nwSNMP_TYPE_COUNTER64"
                Return objConstants.nwSNMP_TYPE_COUNTER64
            Case "nwSNMP_TYPE_UNSIGNED32"
                Return objConstants.nwSNMP_TYPE_UNSIGNED32
            Case Else
                ' Any text not listed above falls through to this branch, including
                ' "nwSNMP_TYPE_UNDEFINED" itself, so the object gets the undefined type code.
                Return objConstants.nwSNMP_TYPE_UNDEFINED
        End Select
    End Function

End Class
