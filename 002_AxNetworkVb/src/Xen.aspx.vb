' Drives a web page that connects to a Xen server through the AxNetwork.Xen component, lists its
' virtual machines and reads a fixed set of performance counters for either the host or a chosen
' machine. Page_Load builds all working state on a first visit, or when the session no longer
' holds the component, and otherwise restores it from the session so that each handler works on
' the state left by earlier requests. A handler that changes a flag writes it back to its session
' key, and UpdateControls then enables or disables controls from the connection and monitor-mode
' flags. Counter reads rely on the table rows and the counter list sharing one order, which
' ShowCounters sets up once.
Imports System.Web.UI.WebControls
Partial Public Class Xen
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Pairs a component counter identifier with the label shown in the grid and the context string
    ''' passed to GetPerfData, which is "0" or "1" for the per-CPU entries and empty for overall
    ''' values.
    ''' </summary>
    Public Class XenCounter
        Public m_nCounter As Integer
        Public m_strDescription As String
        Public m_strContext As String

        Public Sub New(ByVal nCounter As Integer, ByVal strDescription As String, ByVal strContext As String)
            Me.m_nCounter = nCounter
            Me.m_strContext = strContext
            Me.m_strDescription = strDescription
        End Sub
    End Class

    ''' <summary>
    ''' Session keys under which each field below is kept between requests; Page_Load reads every
    ''' one of them back on a postback.
    ''' </summary>
    Private Const SESSION_OBJ_XEN As String = "objXen"
    Private Const SESSION_OBJ_CONSTANTS As String = "objConstants"
    Private Const SESSION_LST_COUNTERS As String = "lstCounters"
    Private Const SESSION_LST_VMS As String = "lstVMs"
    Private Const SESSION_B_CONNECTED As String = "bConnected"
    Private Const SESSION_B_MONITORHOST As String = "bMonitorHost"
    Private Const SESSION_DATATABLE_COUNTERS As String = "dtCounters"

    Dim lstCounters As IList(Of XenCounter)
    Dim lstVMs As List(Of String)

    Dim objConstants As AxNetwork.NwConstants
    Dim objXen As AxNetwork.Xen
    Dim dtCounters As DataTable

    Dim bConnected As Boolean
    Dim bMonitorHost As Boolean

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A first visit, or a postback whose session has expired, starts afresh.
        If Page.IsPostBack = False OrElse Session(SESSION_OBJ_XEN) Is Nothing Then
            ' Each object is put in the session as soon as it is created, so later postbacks can
            ' restore it.
            objConstants = New AxNetwork.NwConstants
            Session(SESSION_OBJ_CONSTANTS) = objConstants

            bConnected = False
            Session(SESSION_B_CONNECTED) = bConnected

            bMonitorHost = True
            Session(SESSION_B_MONITORHOST) = bMonitorHost

            lstCounters = New List(Of XenCounter)
            Session(SESSION_LST_COUNTERS) = lstCounters

            lstVMs = New List(Of String)
            Session(SESSION_LST_VMS) = lstVMs

            dtCounters = New DataTable
            Session(SESSION_DATATABLE_COUNTERS) = dtCounters

            objXen = New AxNetwork.Xen
            objXen.Initialize()
            objXen.Clear()
            Session(SESSION_OBJ_XEN) = objXen

            ctlInfo.Text = String.Format("Module [{0}]; Build [{1}]", objXen.Module, objXen.Build)

            ctlHost.Text = "xen02"
            ctlUsername.Text = "root"
            ctlPassword.Text = String.Empty
            ctlResult.Text = String.Empty

            ' LoadCounters must run before ShowCounters, because ShowCounters adds one table row
            ' per list entry, each showing N/A until a refresh.
            LoadCounters()
            ShowCounters()

            ' Host mode is the starting choice, matching the bMonitorHost flag set above.
            rbHost.Checked = True
            UpdateControls()
        Else
            ' The session check above ensures the component exists here, and the other keys were
            ' stored alongside it on the fresh start.
            objXen = DirectCast(Session(SESSION_OBJ_XEN), AxNetwork.Xen)
            lstCounters = DirectCast(Session(SESSION_LST_COUNTERS), IList(Of XenCounter))
            lstVMs = DirectCast(Session(SESSION_LST_VMS), List(Of String))
            bConnected = CType(Session(SESSION_B_CONNECTED), Boolean)
            bMonitorHost = CType(Session(SESSION_B_MONITORHOST), Boolean)
            dtCounters = DirectCast(Session(SESSION_DATATABLE_COUNTERS), DataTable)
            objConstants = DirectCast(Session(SESSION_OBJ_CONSTANTS), AxNetwork.NwConstants)

        End If
    End Sub

    ''' <summary>
    ''' Adds twelve counters in a fixed order, and that order becomes the row order that
    ''' ctlRefreshCounters_Click relies on.
    ''' </summary>
    Private Sub LoadCounters()
        lstCounters.Add(New XenCounter(objConstants.nwVMWARE_CPU_USAGE, "CPU Usage Overall'(%)", ""))
        lstCounters.Add(New XenCounter(objConstants.nwVMWARE_CPU_USAGE, "CPU Usage CPU#0 (%)", "0"))
        lstCounters.Add(New XenCounter(objConstants.nwVMWARE_CPU_USAGE, "CPU Usage CPU#1 (%)", "1"))
        lstCounters.Add(New XenCounter(objConstants.nwVMWARE_MEMORY_USAGE, "Memory Usage (%)", ""))
        lstCounters.Add(New XenCounter(objConstants.nwVMWARE_MEMORY_USED, "Memory Used", ""))
        lstCounters.Add(New XenCounter(objConstants.nwVMWARE_MEMORY_AVAILABLE, "Memory Available", ""))
        lstCounters.Add(New XenCounter(objConstants.nwVMWARE_POWER_STATE, "Power State", ""))
        lstCounters.Add(New XenCounter(objConstants.nwVMWARE_MACHINE_STATE, "Machine State", ""))
        lstCounters.Add(New XenCounter(objConstants.nwVMWARE_GUESTTOOLS, "Guest Tools", ""))
        lstCounters.Add(New XenCounter(objConstants.nwVMWARE_DISK_USAGE, "Disk Usage (%)", "0"))
        lstCounters.Add(New XenCounter(objConstants.nwVMWARE_DISK_USED, "Disk Used (MB)", "0"))
        lstCounters.Add(New XenCounter(objConstants.nwVMWARE_DISK_AVAILABLE, "Disk Available (MB)", "0"))
    End Sub

    ''' <summary>
    ''' Columns are added without checking for existing ones, so this runs only against the new
    ''' table made in Page_Load; the third column, index 2, later receives the read values.
    ''' </summary>
    Private Sub ShowCounters()
        Dim objCounter As XenCounter

        dtCounters.Columns.Add("Display Name")
        dtCounters.Columns.Add("Context")
        dtCounters.Columns.Add("Value")

        For Each objCounter In lstCounters
            dtCounters.Rows.Add(objCounter.m_strDescription, objCounter.m_strContext, "N/A")
        Next

        dgCounters.DataSource = dtCounters
        dgCounters.DataBind()
    End Sub

    Protected Sub ctlConnect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlConnect.Click
        ' One button serves both actions, chosen by the stored connection flag.
        If bConnected = False Then
            DoConnect()
        Else
            DoDisconnect()
        End If
    End Sub

    Private Sub DoConnect()
        objXen.Server = ctlHost.Text
        objXen.ServerAccount = ctlUsername.Text
        objXen.ServerPassword = ctlPassword.Text
        objXen.Connect()

        ' The result line shows the numeric LastError and its description, and only a LastError of
        ' 0 counts as connected, so a nonzero code leaves the host and login fields editable.
        ctlResult.Text = String.Format("{0}: {1}", objXen.LastError.ToString, objXen.GetErrorDescription(objXen.LastError))
        bConnected = (objXen.LastError = 0)
        Session(SESSION_B_CONNECTED) = bConnected

        If objXen.LastError = 0 Then
            LoadVirtualMachines()
        End If

        UpdateControls()
    End Sub

    ''' <summary>
    ''' Walks the component's enumeration: GetFirstVirtualMachine starts it and
    ''' GetNextVirtualMachine continues until LastError becomes nonzero. lstVMs keeps the bare names
    ''' while the list control shows the name with its operating system, so both share one index.
    ''' </summary>
    Private Sub LoadVirtualMachines()
        Dim strVirtualMachine As String = String.Empty
        Dim strDescription As String = String.Empty

        ctlVirtualMachines.Items.Clear()
        lstVMs.Clear()

        strVirtualMachine = objXen.GetFirstVirtualMachine()
        While objXen.LastError = 0
            strDescription = objXen.GetOperatingSystem(strVirtualMachine)
            lstVMs.Add(strVirtualMachine)
            ' The Length converts to True when it is nonzero, so an empty operating system leaves
            ' the name unchanged; a machine "vm1" with the system "Linux" is shown as "vm1 -
            ' Linux".
            If strDescription.Length Then
                strVirtualMachine = String.Format("{0} - {1}", strVirtualMachine, strDescription)
            End If
            ctlVirtualMachines.Items.Add(strVirtualMachine)
            strVirtualMachine = objXen.GetNextVirtualMachine()
        End While
        ctlVirtualMachines.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' The flag is cleared whatever Disconnect reports, and lstVMs is left as it is until the next
    ''' connect refills it.
    ''' </summary>
    Private Sub DoDisconnect()
        objXen.Disconnect()
        ctlResult.Text = String.Format("{0}: {1}", objXen.LastError.ToString, objXen.GetErrorDescription(objXen.LastError))
        bConnected = False
        Session(SESSION_B_CONNECTED) = bConnected
        ctlVirtualMachines.Items.Clear()

        UpdateControls()
    End Sub

    Private Sub UpdateControls()
        If Not bConnected Then
            ctlConnect.Text = "Connect"
        Else
            ctlConnect.Text = "Disconnect"
        End If
        ctlHost.Enabled = Not bConnected
        ctlUsername.Enabled = Not bConnected
        ctlPassword.Enabled = Not bConnected

        ' The mode radios, the refresh button and the grid are usable only while connected, and
        ' the machine list also needs VM mode.
        rbHost.Enabled = bConnected
        rbVM.Enabled = bConnected
        ctlRefreshCounters.Enabled = bConnected
        ctlVirtualMachines.Enabled = bConnected And Not bMonitorHost
        dgCounters.Enabled = bConnected
    End Sub

    Protected Sub rbHost_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbHost.CheckedChanged
        bMonitorHost = True
        Session(SESSION_B_MONITORHOST) = bMonitorHost
        UpdateControls()
    End Sub

    Protected Sub rbVM_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbVM.CheckedChanged
        bMonitorHost = False
        Session(SESSION_B_MONITORHOST) = bMonitorHost
        UpdateControls()
    End Sub

    Protected Sub ctlRefreshCounters_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlRefreshCounters.Click
        Dim nValue As Integer = 0
        Dim nIndex As Integer
        Dim objCounter As XenCounter
        Dim drCounter As DataRow
        Dim strFormattedValue As String

        ' In VM mode with no machine listed there is no machine to ask for.
        If bMonitorHost = False And ctlVirtualMachines.SelectedIndex < 0 Then
            Return
        End If

        ' Row nIndex of dtCounters is taken to hold counter nIndex of lstCounters, since
        ' ShowCounters built them in the same order.
        For nIndex = 0 To lstCounters.Count - 1
            objCounter = lstCounters.Item(nIndex)
            drCounter = dtCounters.Rows(nIndex)

            strFormattedValue = "N/A"
            If bMonitorHost = False Then
                ' lstVMs supplies the bare machine name at the selected index, while host mode
                ' passes an empty machine name.
                nValue = objXen.GetPerfData(lstVMs(ctlVirtualMachines.SelectedIndex), objCounter.m_nCounter, objCounter.m_strContext)
            Else
                nValue = objXen.GetPerfData(String.Empty, objCounter.m_nCounter, objCounter.m_strContext)
            End If

            ' A failed read puts the error description into the Value cell, and a successful one
            ' lets TranslatePerfData format the raw integer for that counter.
            If objXen.LastError <> 0 Then
                strFormattedValue = objXen.GetErrorDescription(objXen.LastError)
            Else
                strFormattedValue = objXen.TranslatePerfData(objCounter.m_nCounter, nValue)
            End If

            drCounter.Item(2) = strFormattedValue
        Next nIndex
        ' Rebinding pushes the updated Value column to the grid.
        dgCounters.DataSource = dtCounters
        dgCounters.DataBind()
    End Sub

End Class
