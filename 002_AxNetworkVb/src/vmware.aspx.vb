' Lets a user connect to a VMware server with a host name, account and password, list its virtual
' machines and read a fixed set of performance counters for either the host or one chosen machine.
' Page fields are rebuilt on each request, so Page_Load restores them from the session on
' postback. The counter list and the DataTable rows are built once, in the same order, and
' refreshes pair them by index. The refresh and machine controls stay disabled until a connection
' succeeds.
Partial Public Class vmware
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Session keys under which each field below is kept between requests; the same key must be
    ''' used to store and to restore a value.
    ''' </summary>
    Private Const SESSION_OBJ_VMWARE As String = "objVMware"
    Private Const SESSION_OBJ_CONSTANTS As String = "objConstants"
    Private Const SESSION_LST_COUNTERS As String = "lstCounters"
    Private Const SESSION_LST_VMS As String = "lstVMs"
    Private Const SESSION_B_CONNECTED As String = "bConnected"
    Private Const SESSION_B_MONITORHOST As String = "bMonitorHost"
    Private Const SESSION_DATATABLE_COUNTERS As String = "dtCounters"

    ''' <summary>
    ''' These fields only hold the current request's copies; any change that must last past this
    ''' request has to be written back to its session key as well, as the handlers do with the two
    ''' flags.
    ''' </summary>
    Private lstCounters As List(Of VMwareCounter)
    Private lstVMs As List(Of String)
    Private objConstants As AxNetwork.NwConstants
    Private objVMware As AxNetwork.VMware
    Private dtCounters As DataTable
    Private bConnected As Boolean
    Private bMonitorHost As Boolean

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A first visit, or a postback whose session has expired, starts afresh and creates the
        ' session state. Later postbacks read it back, so every key set here must also be restored
        ' in the Else branch.
        If Not (IsPostBack) OrElse Session.Item(SESSION_OBJ_VMWARE) Is Nothing Then

            objConstants = New AxNetwork.NwConstants
            Session.Item(SESSION_OBJ_CONSTANTS) = objConstants

            bConnected = False
            Session.Item(SESSION_B_CONNECTED) = bConnected

            bMonitorHost = True
            Session.Item(SESSION_B_MONITORHOST) = bMonitorHost

            lstCounters = New List(Of VMwareCounter)
            Session.Item(SESSION_LST_COUNTERS) = lstCounters

            lstVMs = New List(Of String)
            Session.Item(SESSION_LST_VMS) = lstVMs

            dtCounters = New DataTable
            Session.Item(SESSION_DATATABLE_COUNTERS) = dtCounters

            objVMware = New AxNetwork.VMware
            ' The component is set up and cleared once here, and the same instance is then reused
            ' from the session by every later postback.
            objVMware.Initialize()
            objVMware.Clear()
            Session.Item(SESSION_OBJ_VMWARE) = objVMware

            ctlInfo.Text = String.Format("Module [{0}]; Build [{1}]", objVMware.Module, objVMware.Build)
            ctlHost.Text = "esx01"
            ctlUsername.Text = "root"
            ctlPassword.Text = String.Empty
            ctlResult.Text = String.Empty

            ' LoadCounters must run before ShowCounters, which builds one grid row per counter,
            ' and ShowCounters must run only once per session because it adds the columns to the
            ' table.
            LoadCounters()
            ShowCounters()
            ' Matches the initial bMonitorHost value of True so the radio buttons and the flag
            ' agree.
            rbHost.Checked = True
            UpdateControls()
        Else
            objVMware = CType(Session.Item(SESSION_OBJ_VMWARE), AxNetwork.VMware)
            lstCounters = CType(Session.Item(SESSION_LST_COUNTERS), List(Of VMwareCounter))
            lstVMs = CType(Session.Item(SESSION_LST_VMS), List(Of String))
            bConnected = CType(Session.Item(SESSION_B_CONNECTED), Boolean)
            bMonitorHost = CType(Session.Item(SESSION_B_MONITORHOST), Boolean)
            dtCounters = CType(Session.Item(SESSION_DATATABLE_COUNTERS), DataTable)
            objConstants = CType(Session.Item(SESSION_OBJ_CONSTANTS), AxNetwork.NwConstants)
        End If
    End Sub

    ''' <summary>
    ''' Each entry pairs a counter id with a label and a context string; from the labels, "0" and
    ''' "1" select a CPU or disk instance and an empty string means the overall value.
    ''' </summary>
    Private Sub LoadCounters()
        lstCounters.Add(New VMwareCounter(objConstants.nwVMWARE_CPU_USAGE, "CPU Usage Overall'(%)", ""))
        lstCounters.Add(New VMwareCounter(objConstants.nwVMWARE_CPU_USAGE, "CPU Usage CPU#0 (%)", "0"))
        lstCounters.Add(New VMwareCounter(objConstants.nwVMWARE_CPU_USAGE, "CPU Usage CPU#1 (%)", "1"))
        lstCounters.Add(New VMwareCounter(objConstants.nwVMWARE_MEMORY_USAGE, "Memory Usage (%)", ""))
        lstCounters.Add(New VMwareCounter(objConstants.nwVMWARE_MEMORY_USED, "Memory Used", ""))
        lstCounters.Add(New VMwareCounter(objConstants.nwVMWARE_MEMORY_AVAILABLE, "Memory Available", ""))
        lstCounters.Add(New VMwareCounter(objConstants.nwVMWARE_POWER_STATE, "Power State", ""))
        lstCounters.Add(New VMwareCounter(objConstants.nwVMWARE_MACHINE_STATE, "Machine State", ""))
        lstCounters.Add(New VMwareCounter(objConstants.nwVMWARE_GUESTTOOLS, "Guest Tools", ""))
        lstCounters.Add(New VMwareCounter(objConstants.nwVMWARE_DISK_USAGE, "Disk Usage (%)", "0"))
        lstCounters.Add(New VMwareCounter(objConstants.nwVMWARE_DISK_USED, "Disk Used (MB)", "0"))
        lstCounters.Add(New VMwareCounter(objConstants.nwVMWARE_DISK_AVAILABLE, "Disk Available (MB)", "0"))
    End Sub

    ''' <summary>
    ''' Row n of dtCounters belongs to lstCounters item n, which ctlRefreshCounters_Click relies on
    ''' when it writes values back; every value starts as "N/A".
    ''' </summary>
    Private Sub ShowCounters()
        dtCounters.Columns.Add("Display Name")
        dtCounters.Columns.Add("Context")
        dtCounters.Columns.Add("Value")

        Dim objCounter As VMwareCounter
        For Each objCounter In lstCounters
            dtCounters.Rows.Add(objCounter.m_strDescription, objCounter.m_strContext, "N/A")
        Next

        dgCounters.DataSource = dtCounters
        dgCounters.DataBind()
    End Sub

    Protected Sub ctlConnect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlConnect.Click
        ' One button toggles between connecting and disconnecting, based on the stored flag.
        If Not (bConnected) Then
            DoConnect()
        Else
            DoDisconnect()
        End If
    End Sub

    Private Sub DoConnect()
        objVMware.Server = ctlHost.Text
        objVMware.ServerAccount = ctlUsername.Text
        objVMware.ServerPassword = ctlPassword.Text
        objVMware.Connect()

        ' Shows the numeric error code and its description whether the connect succeeded or not.
        ctlResult.Text = String.Format("{0}: {1}", objVMware.LastError.ToString(), objVMware.GetErrorDescription(objVMware.LastError))

        ' The page counts as connected only when LastError is 0 after Connect.
        bConnected = (objVMware.LastError = 0)
        Session.Item(SESSION_B_CONNECTED) = bConnected

        If (objVMware.LastError = 0) Then
            LoadVirtualMachines()
        End If

        UpdateControls()
    End Sub

    ''' <summary>
    ''' Enumeration stops at the first call that leaves LastError non-zero, which ends the list.
    ''' </summary>
    Private Sub LoadVirtualMachines()
        Dim strMachine As String = String.Empty
        Dim strOS As String = String.Empty

        ctlVirtualMachines.Items.Clear()
        lstVMs.Clear()
        strMachine = objVMware.GetFirstVirtualMachine()
        While (objVMware.LastError = 0)
            strOS = objVMware.GetOperatingSystem(strMachine)
            ' lstVMs keeps the bare machine name, while the list box may show it with the OS
            ' appended; for a machine "A" with OS "B" the list shows "A - B" but lstVMs holds "A",
            ' so the indices of both must stay aligned.
            lstVMs.Add(strMachine)

            If (strOS.Length <> 0) Then
                strMachine = String.Format("{0} - {1}", strMachine, strOS)
            End If

            ctlVirtualMachines.Items.Add(strMachine)
            strMachine = objVMware.GetNextVirtualMachine()
        End While
        ctlVirtualMachines.SelectedIndex = 0
    End Sub

    Private Sub DoDisconnect()
        objVMware.Disconnect()

        ctlResult.Text = String.Format("{0}: {1}", objVMware.LastError.ToString(), objVMware.GetErrorDescription(objVMware.LastError))

        ' The flag is cleared even if Disconnect reports an error.
        bConnected = False
        Session.Item(SESSION_B_CONNECTED) = bConnected
        ctlVirtualMachines.Items.Clear()

        UpdateControls()
    End Sub

    Private Sub UpdateControls()
        If Not (bConnected) Then
            ctlConnect.Text = "Connect"
        Else
            ctlConnect.Text = "Disconnect"
        End If
        ctlHost.Enabled = Not (bConnected)
        ctlUsername.Enabled = Not (bConnected)
        ctlPassword.Enabled = Not (bConnected)

        rbHost.Enabled = bConnected
        rbVM.Enabled = bConnected
        ctlRefreshCounters.Enabled = bConnected
        ' The machine list is usable only when connected and in machine mode.
        ctlVirtualMachines.Enabled = bConnected And Not (bMonitorHost)
        dgCounters.Enabled = bConnected
    End Sub

    Protected Sub rbHost_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbHost.CheckedChanged
        bMonitorHost = True
        Session.Item(SESSION_B_MONITORHOST) = bMonitorHost

        UpdateControls()
    End Sub

    Protected Sub rbVM_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbVM.CheckedChanged
        bMonitorHost = False
        Session.Item(SESSION_B_MONITORHOST) = bMonitorHost

        UpdateControls()
    End Sub

    Protected Sub ctlRefreshCounters_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlRefreshCounters.Click
        Dim nData As Integer = 0

        ' In VM mode with no machine listed there is no machine to ask for.
        If Not (bConnected) OrElse (Not (bMonitorHost) AndAlso ctlVirtualMachines.SelectedIndex < 0) Then
            Return
        End If

        ' For each counter, the value is read either for the selected machine or, with an empty
        ' machine name, for the host.
        For nCounter As Integer = 0 To lstCounters.Count - 1
            Dim objCounter As VMwareCounter = lstCounters.Item(nCounter)
            Dim objRow As DataRow = dtCounters.Rows.Item(nCounter)
            Dim strDisplay As String = "N/A"

            If Not (bMonitorHost) Then
                nData = objVMware.GetPerfData(lstVMs.Item(ctlVirtualMachines.SelectedIndex), objCounter.m_nCounter, objCounter.m_strContext)
            Else
                nData = objVMware.GetPerfData(String.Empty, objCounter.m_nCounter, objCounter.m_strContext)
            End If

            ' An error is checked per counter, so one failing counter shows its error text in its
            ' own row and the loop goes on to the rest.
            If (objVMware.LastError <> 0) Then
                strDisplay = objVMware.GetErrorDescription(objVMware.LastError)
            Else
                strDisplay = objVMware.TranslatePerfData(objCounter.m_nCounter, nData)
            End If

            ' Column 2 is the "Value" column; the table lives in the session, so these values
            ' persist across postbacks.
            objRow.Item(2) = strDisplay
        Next

        dgCounters.DataSource = dtCounters
        dgCounters.DataBind()
    End Sub

    ''' <summary>
    ''' Holds one counter's numeric id, its display label and the context string passed to
    ''' GetPerfData.
    ''' </summary>
    Public Class VMwareCounter
        Public m_nCounter As Integer
        Public m_strDescription As String
        Public m_strContext As String

        Public Sub New(ByVal nCounter As Integer, ByVal strDescription As String, ByVal strContext As String)
            m_nCounter = nCounter
            m_strContext = strContext
            m_strDescription = strDescription
        End Sub
    End Class

End Class
