Imports AxNetwork
Imports System.Web

Public Class SnmpPage
Inherits System.Web.UI.Page

    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents ctlInfo As System.Web.UI.WebControls.Label
    Protected WithEvents RemoteAgent As System.Web.UI.WebControls.Label
    Protected WithEvents ctlAgent As System.Web.UI.WebControls.TextBox
    Protected WithEvents ctlPort As System.Web.UI.WebControls.TextBox
    Protected WithEvents Community As System.Web.UI.WebControls.Label
    Protected WithEvents ctlCommunity As System.Web.UI.WebControls.TextBox
    Protected WithEvents Protocol As System.Web.UI.WebControls.Label
    Protected WithEvents ctlProtocol As System.Web.UI.WebControls.DropDownList
    Protected WithEvents OIDObjectID As System.Web.UI.WebControls.Label
    Protected WithEvents ObjectIdBox As System.Web.UI.WebControls.TextBox
    Protected WithEvents ctlGet As System.Web.UI.WebControls.Button
    Protected WithEvents ctlGetNext As System.Web.UI.WebControls.Button
    Protected WithEvents Result As System.Web.UI.WebControls.Label
    Protected WithEvents ctlResult As System.Web.UI.WebControls.TextBox
    Protected WithEvents DataType As System.Web.UI.WebControls.Label
    Protected WithEvents ctlDataType As System.Web.UI.WebControls.TextBox
    Protected WithEvents DataValue As System.Web.UI.WebControls.Label
    Protected WithEvents ctlDataValue As System.Web.UI.WebControls.TextBox
    Protected WithEvents NewDataValue As System.Web.UI.WebControls.Label
    Protected WithEvents ctlNewDataValue As System.Web.UI.WebControls.TextBox
    Protected WithEvents ctlSet As System.Web.UI.WebControls.Button

    ''' <summary>
    ''' The SNMP manager and constants object are created with the page instance, and ASP.NET builds
    ''' a new page for each request. So every click handler below configures, opens and closes the
    ''' manager within that one request, and nothing about the session carries over between
    ''' postbacks.
    ''' </summary>
    Private objSnmpManager As AxNetwork.SnmpManager = New AxNetwork.SnmpManager
    Private objConstants As AxNetwork.NwConstants = New AxNetwork.NwConstants

    ''' <summary>
    ''' Defaults are filled in only on the first request; on postbacks the controls keep what the
    ''' user typed through view state. The protocol item texts added here are the exact strings the
    ''' click handlers compare against, so renaming an item changes which protocol version they
    ''' choose.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not IsPostBack Then
            ctlInfo.Text = String.Format("Module [{0}]; Build [{1}]", _
                objSnmpManager.Module, objSnmpManager.Build)
            ctlAgent.Text = "localhost"
            ctlPort.Text = "161"
            ctlCommunity.Text = "public"
            ObjectIdBox.Text = "system.sysName.0"

            ctlProtocol.Items.Clear()
            ctlProtocol.Items.Add("SNMP v2c")
            ctlProtocol.Items.Add("SNMP v1")

            ctlResult.Text = String.Empty
            ctlDataType.Text = String.Empty
            ctlDataValue.Text = String.Empty
        End If
    End Sub


    ''' <summary>
    ''' Each step (Clear, set the protocol version, Initialize, Open, Get) runs only while LastError
    ''' is still 0. The first nonzero code is therefore the one reported. For example, if Open fails
    ''' with code N, Get is skipped and the result box shows "N: " followed by that code's
    ''' description. A clean run shows "0: " and its description.
    ''' </summary>
    Protected Sub ctlGet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlGet.Click


        objSnmpManager.Clear()

        ' Any selection other than the exact text "SNMP v1" falls through to version 2c.
        If (ctlProtocol.SelectedItem.Text = "SNMP v1") Then
            objSnmpManager.ProtocolVersion = objConstants.nwSNMP_VERSION_V1
        Else
            objSnmpManager.ProtocolVersion = objConstants.nwSNMP_VERSION_V2C
        End If

        objSnmpManager.Initialize()
        Dim nLastError As Integer = objSnmpManager.LastError

        If (nLastError = 0) Then
            ' Integer.Parse throws on an empty or non-numeric port, before any error code can be
            ' recorded.
            objSnmpManager.Open(ctlAgent.Text, ctlCommunity.Text, Integer.Parse(ctlPort.Text))
            nLastError = objSnmpManager.LastError
        End If

        Dim objSnmpObj As AxNetwork.SnmpObject = Nothing
        If (nLastError = 0) Then
            objSnmpObj = objSnmpManager.Get(ObjectIdBox.Text)
            nLastError = objSnmpManager.LastError
        End If

        If (nLastError = 0) Then
            ' The OID box is overwritten with the OID the agent returned, so the display reflects
            ' the agent's form of the identifier. The type box gets a name from GetTypeString,
            ' which ctlSet_Click later maps back through GetTypeNwConstant.
            ObjectIdBox.Text = objSnmpObj.OID
            ctlDataType.Text = Me.GetTypeString(objSnmpObj.Type)
            ctlDataValue.Text = objSnmpObj.Value
        End If

        ctlResult.Text = String.Format("{0}: {1}", nLastError, objSnmpManager.GetErrorDescription(nLastError))

        ' Close runs whether or not an earlier step failed.
        objSnmpManager.Close()

    End Sub

    ''' <summary>
    ''' A Get on the typed OID positions the manager first; GetNext takes no argument and continues
    ''' from there. Repeated clicks therefore walk forward, because each success writes the next OID
    ''' back into the box.
    ''' </summary>
    Protected Sub ctlGetNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlGetNext.Click
        Dim nLastError As Integer
        ' The typed OID is saved up front so the box keeps it when any step fails, and only a
        ' successful GetNext replaces it.
        Dim strOID As String = ObjectIdBox.Text


        If (ctlProtocol.SelectedItem.Text = "SNMP v1") Then
            objSnmpManager.ProtocolVersion = objConstants.nwSNMP_VERSION_V1
        Else
            objSnmpManager.ProtocolVersion = objConstants.nwSNMP_VERSION_V2C
        End If

        objSnmpManager.Initialize()
        nLastError = objSnmpManager.LastError
        If (nLastError = 0) Then
            objSnmpManager.Open(ctlAgent.Text, ctlCommunity.Text, Integer.Parse(ctlPort.Text))
            nLastError = objSnmpManager.LastError
        End If

        Dim objSnmpObj As AxNetwork.SnmpObject = Nothing
        If (nLastError = 0) Then
            objSnmpObj = objSnmpManager.Get(ObjectIdBox.Text)
            nLastError = objSnmpManager.LastError
        End If

        ' GetNext runs only if the preceding Get returned 0, so an OID the agent cannot Get cannot
        ' be used as a walk starting point here.
        If (nLastError = 0) Then
            objSnmpObj = objSnmpManager.GetNext()
            nLastError = objSnmpManager.LastError
        End If

        If (nLastError = 0) Then
            ctlDataType.Text = Me.GetTypeString(objSnmpObj.Type)
            ctlDataValue.Text = objSnmpObj.Value
            strOID = objSnmpObj.OID
        End If

        ObjectIdBox.Text = strOID
        ctlResult.Text = String.Format("{0}: {1}", nLastError, objSnmpManager.GetErrorDescription(nLastError))

        objSnmpManager.Close()
    End Sub

    ''' <summary>
    ''' This is the inverse of GetTypeString. It turns a type name shown in the data type box back
    ''' into its nwSNMP_TYPE constant. Any other text, including "UNKNOWN" or an empty box, returns
    ''' 0. The Set path therefore depends on a prior Get or GetNext having filled the type box. For
    ''' example, a Get that returned an octet string displays "nwSNMP_TYPE_OCTETSTRING", and Set
    ''' maps that text back to the same constant.
    ''' </summary>
    Private Function GetTypeNwConstant(ByVal strType As String) As Integer
        Select Case strType
            Case "nwSNMP_TYPE_INTEGER32"
                Return (objConstants.nwSNMP_TYPE_INTEGER32)
            Case "nwSNMP_TYPE_BITS"
                Return (objConstants.nwSNMP_TYPE_BITS)
            Case "nwSNMP_TYPE_OCTETSTRING"
                Return (objConstants.nwSNMP_TYPE_OCTETSTRING)
            Case "nwSNMP_TYPE_NULL"
                Return (objConstants.nwSNMP_TYPE_NULL)
            Case "nwSNMP_TYPE_OBJECTIDENTIFIER"
                Return (objConstants.nwSNMP_TYPE_OBJECTIDENTIFIER)
            Case "nwSNMP_TYPE_SEQUENCE"
                Return (objConstants.nwSNMP_TYPE_SEQUENCE)
            Case "nwSNMP_TYPE_IPADDRESS"
                Return (objConstants.nwSNMP_TYPE_IPADDRESS)
            Case "nwSNMP_TYPE_COUNTER32"
                Return (objConstants.nwSNMP_TYPE_COUNTER32)
            Case "nwSNMP_TYPE_GAUGE32"
                Return (objConstants.nwSNMP_TYPE_GAUGE32)
            Case "nwSNMP_TYPE_TIMETICKS"
                Return (objConstants.nwSNMP_TYPE_TIMETICKS)
            Case "nwSNMP_TYPE_OPAQUE"
                Return (objConstants.nwSNMP_TYPE_OPAQUE)
            Case "nwSNMP_TYPE_COUNTER64"
                Return (objConstants.nwSNMP_TYPE_COUNTER64)
            Case "nwSNMP_TYPE_UNSIGNED32"
                Return (objConstants.nwSNMP_TYPE_UNSIGNED32)
            Case Else
                Return (0)
        End Select
    End Function

    ''' <summary>
    ''' Each case compares against a constant read from objConstants at run time. Codes without a
    ''' case show "UNKNOWN", which GetTypeNwConstant in turn maps to 0.
    ''' </summary>
    Private Function GetTypeString(ByVal numType As Integer) As String
        Select Case numType
            Case objConstants.nwSNMP_TYPE_INTEGER32
                Return ("nwSNMP_TYPE_INTEGER32")
            Case objConstants.nwSNMP_TYPE_BITS
                Return ("nwSNMP_TYPE_BITS")
            Case objConstants.nwSNMP_TYPE_OCTETSTRING
                Return ("nwSNMP_TYPE_OCTETSTRING")
            Case objConstants.nwSNMP_TYPE_NULL
                Return ("nwSNMP_TYPE_NULL")
            Case objConstants.nwSNMP_TYPE_OBJECTIDENTIFIER
                Return ("nwSNMP_TYPE_OBJECTIDENTIFIER")
            Case objConstants.nwSNMP_TYPE_SEQUENCE
                Return ("nwSNMP_TYPE_SEQUENCE")
            Case objConstants.nwSNMP_TYPE_IPADDRESS
                Return ("nwSNMP_TYPE_IPADDRESS")
            Case objConstants.nwSNMP_TYPE_COUNTER32
                Return ("nwSNMP_TYPE_COUNTER32")
            Case objConstants.nwSNMP_TYPE_GAUGE32
                Return ("nwSNMP_TYPE_GAUGE32")
            Case objConstants.nwSNMP_TYPE_TIMETICKS
                Return ("nwSNMP_TYPE_TIMETICKS")
            Case objConstants.nwSNMP_TYPE_OPAQUE
                Return ("nwSNMP_TYPE_OPAQUE")
            Case objConstants.nwSNMP_TYPE_COUNTER64
                Return ("nwSNMP_TYPE_COUNTER64")
            Case objConstants.nwSNMP_TYPE_UNSIGNED32
                Return ("nwSNMP_TYPE_UNSIGNED32")
            Case Else
                Return ("UNKNOWN")
        End Select
    End Function

    Protected Sub ctlSet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlSet.Click

        objSnmpManager.Clear()

        ' This is the same "SNMP v1" text test as the other handlers, written as a single If
        ' expression.
        objSnmpManager.ProtocolVersion = If(ctlProtocol.SelectedItem.Text = "SNMP v1", objConstants.nwSNMP_VERSION_V1, objConstants.nwSNMP_VERSION_V2C)

        objSnmpManager.Initialize()
        Dim nLastError As Integer = objSnmpManager.LastError

        If (nLastError = 0) Then
            objSnmpManager.Open(ctlAgent.Text, ctlCommunity.Text, Integer.Parse(ctlPort.Text))
            nLastError = objSnmpManager.LastError
        End If

        'object class
        Dim objSnmpObj As AxNetwork.SnmpObject = New AxNetwork.SnmpObject

        'SetData
        objSnmpObj.Clear()
        ' The new value comes from the new-value box, while the OID and type come from the boxes
        ' the last Get or GetNext filled. A changed OID box with a stale type box sends the old
        ' type with the new OID.
        objSnmpObj.Value = ctlNewDataValue.Text
        objSnmpObj.OID = ObjectIdBox.Text
        objSnmpObj.Type = GetTypeNwConstant(ctlDataType.Text)

        ' The object is built even when Initialize or Open failed, but it is only sent if
        ' LastError is still 0.
        If (nLastError = 0) Then
            objSnmpManager.Set(objSnmpObj)

            nLastError = objSnmpManager.LastError
        End If

        If (nLastError = 0) Then
            ' After a successful Set, the boxes show the type and value from the local object that
            ' was sent, not a fresh read from the agent. Running Get again shows what the agent
            ' now holds.
            ctlDataType.Text = Me.GetTypeString(objSnmpObj.Type)
            ctlDataValue.Text = objSnmpObj.Value
        End If

        ctlResult.Text = String.Format("{0}: {1}", nLastError, objSnmpManager.GetErrorDescription(nLastError))

        ' The manager is closed on every path, matching the Get and GetNext handlers.
        objSnmpManager.Close()
    End Sub
End Class
