/*
 * Monitors a virtual machine host. The user connects with host, account and password, chooses
 * either the host itself or one listed virtual machine, and refreshes a grid of performance
 * counters. ASP.NET builds a new page object for each request, so all state (the VMware object,
 * constants, counter list, machine names, grid table and two flags) is created once and kept in
 * Session, and Page_Load copies it back into fields on every later postback. The counter list and
 * the grid rows share one order, and the refresh handler relies on that index match.
 */
using System;
using System.Collections.Generic;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using AxNetwork;
using System.Data;

namespace AxNetworkCSharp
{
    public class vmware : System.Web.UI.Page
    {
        /// <summary>
        /// These Session keys are shared by the writes in Page_Load and the handlers and by the
        /// reads on postback; each side must use the same constant.
        /// </summary>
        const string SESSION_OBJ_VMWARE = "objVMware";
        const string SESSION_OBJ_CONSTANTS = "objConstants";
        const string SESSION_LST_COUNTERS = "lstCounters";
        const string SESSION_LST_VMS = "lstVMs";
        const string SESSION_B_CONNECTED = "bConnected";
        const string SESSION_B_MONITORHOST = "bMonitorHost";
        const string SESSION_DATATABLE_COUNTERS = "dtCounters";

        protected System.Web.UI.HtmlControls.HtmlForm Form1;
        protected Label ctlInfo;
        protected Label ESXiHost;
        protected TextBox ctlHost;
        protected Label ESXiUsername;
        protected TextBox ctlUsername;
        protected Label ESXiPassword;
        protected TextBox ctlPassword;
        protected Button ctlConnect;
        protected RadioButton rbHost;
        protected RadioButton rbVM;
        protected DropDownList ctlVirtualMachines;
        protected Label Label1;
        protected DataGrid dgCounters;
        protected Button ctlRefreshCounters;
        protected Label Resultlbl;
        protected TextBox ctlResult;

        //---------------------------------------------------------------------
        public class VMwareCounter
        {
            public int m_nCounter;
            public String m_strDescription;
            public String m_strContext;
        //---------------------------------------------------------------------
            public VMwareCounter( 
                int nCounter, 
                String strDescription, 
                String strContext 
                )
            {
                m_nCounter = nCounter;
                m_strDescription = strDescription;
                m_strContext = strContext;
            }
        }

        /// <summary>
        /// Kept in Session and indexed in step with the rows of dtCounters.
        /// </summary>
        private IList<VMwareCounter> lstCounters;
        /// <summary>
        /// Holds bare machine names in the same order as the drop-down items, whose text may carry
        /// an operating system suffix. The refresh handler looks names up here by the drop-down's
        /// selected index.
        /// </summary>
        private List<string> lstVMs;

        private NwConstants objConstants = null;
        private VMware objVMware = null;
        private DataTable dtCounters = null;
        /// <summary>
        /// Both flags are copied into Session whenever they change, because the fields themselves
        /// are lost at the end of each request.
        /// </summary>
        private bool bConnected = false;
        private bool bMonitorHost = false;

        //---------------------------------------------------------------------
        protected void Page_Load(object sender, EventArgs e)
        {
            // A first visit, or a postback whose session has expired, starts afresh.
            if (!IsPostBack || Session[SESSION_OBJ_VMWARE] == null)
            {
                objConstants = new NwConstantsClass();
                Session[SESSION_OBJ_CONSTANTS] = objConstants;
                bConnected = false;
                Session[SESSION_B_CONNECTED] = bConnected;
                // Host monitoring is the default mode, matching rbHost being checked below.
                bMonitorHost = true;
                Session[SESSION_B_MONITORHOST] = bMonitorHost;

                lstCounters = new List<VMwareCounter>();
                Session[SESSION_LST_COUNTERS] = lstCounters;

                lstVMs = new List<string>();
                Session[SESSION_LST_VMS] = lstVMs;                

                dtCounters = new DataTable();
                Session[SESSION_DATATABLE_COUNTERS] = dtCounters;

                //-------------------------------------------------------------
                objVMware = new VMwareClass();
                objVMware.Initialize();

                //-------------------------------------------------------------
                objVMware.Clear();

                // From here on, every postback in this session uses this same object, including
                // its connection.
                Session[SESSION_OBJ_VMWARE] = objVMware;

                ctlInfo.Text = String.Format("Module [{0}]; Build [{1}]", objVMware.Module, objVMware.Build);

                ctlHost.Text = "esx01";
                ctlUsername.Text = "root";
                ctlPassword.Text = "";
                ctlResult.Text = "";

                // LoadCounters must run before ShowCounters, which turns the filled list into grid
                // rows.
                LoadCounters();
                ShowCounters();

                rbHost.Checked = true;

                UpdateControls();

            }
            else
            {
                // A session that holds the VMware object is taken to hold all the other keys too,
                // since the fresh-start branch writes them together; the casts depend on that.
                objVMware = (VMware)Session[SESSION_OBJ_VMWARE];
                lstCounters = (List<VMwareCounter>)Session[SESSION_LST_COUNTERS];
                bConnected = (bool)Session[SESSION_B_CONNECTED];
                bMonitorHost = (bool)Session[SESSION_B_MONITORHOST];
                dtCounters = (DataTable)Session[SESSION_DATATABLE_COUNTERS];
                objConstants = (NwConstants)Session[SESSION_OBJ_CONSTANTS];
                lstVMs = (List<string>)Session[SESSION_LST_VMS];
            }
        }

        //---------------------------------------------------------------------
        private void LoadCounters()
        {
            lstCounters.Add(new VMwareCounter(
                objConstants.nwVMWARE_CPU_USAGE,
                "CPU Usage Overall'(%)",
                ""));

            lstCounters.Add(new VMwareCounter(
                objConstants.nwVMWARE_CPU_USAGE,
                "CPU Usage CPU#0 (%)",
                "0"));

            lstCounters.Add(new VMwareCounter(
                objConstants.nwVMWARE_CPU_USAGE,
                "CPU Usage CPU#1 (%)",
                "1"));

            lstCounters.Add(new VMwareCounter(
                objConstants.nwVMWARE_MEMORY_USAGE,
                "Memory Usage (%)",
                ""));

            lstCounters.Add(new VMwareCounter(
                objConstants.nwVMWARE_MEMORY_USED,
                "Memory Used",
                ""));

            lstCounters.Add(new VMwareCounter(
                objConstants.nwVMWARE_MEMORY_AVAILABLE,
                "Memory Available",
                ""));

            lstCounters.Add(new VMwareCounter(
                objConstants.nwVMWARE_POWER_STATE,
                "Power State",
                ""));
            
            lstCounters.Add(new VMwareCounter(
                objConstants.nwVMWARE_MACHINE_STATE,
                "Machine State",
                ""));

            lstCounters.Add(new VMwareCounter(
                objConstants.nwVMWARE_GUESTTOOLS,
                "Guest Tools",
                ""));
            
            lstCounters.Add(new VMwareCounter(
                objConstants.nwVMWARE_DISK_USAGE,
                "Disk Usage (%)",
                "0"));
            
            lstCounters.Add(new VMwareCounter(
                objConstants.nwVMWARE_DISK_USED,
                "Disk Used (MB)",
                "0"));

            lstCounters.Add(new VMwareCounter(
                objConstants.nwVMWARE_DISK_AVAILABLE,
                "Disk Available (MB)",
                "0"));
        }


        //---------------------------------------------------------------------
        private void ShowCounters()
        {
            // This runs only from the fresh-start branch, right after a new DataTable is created.
            // Adding the same column names to the same table again would throw a
            // DuplicateNameException.
            dtCounters.Columns.Add("Display Name");
            dtCounters.Columns.Add("Context");
            dtCounters.Columns.Add("Value");

            foreach (VMwareCounter counter in lstCounters)
            {
                // Each row gets the description, the context and "N/A" until a refresh fills
                // column 2, the Value column.
                dtCounters.Rows.Add(counter.m_strDescription, counter.m_strContext, "N/A");
            }

            dgCounters.DataSource = dtCounters;
            dgCounters.DataBind();
        }


        //---------------------------------------------------------------------
        private void DoConnect()
        {
            objVMware.Server = ctlHost.Text;
            objVMware.ServerAccount = ctlUsername.Text;
            objVMware.ServerPassword = ctlPassword.Text;

            objVMware.Connect();
            ctlResult.Text = String.Format("{0}: {1}", objVMware.LastError.ToString(), objVMware.GetErrorDescription(objVMware.LastError));

            // The connected flag follows the Connect result, so a failed attempt leaves the login
            // boxes enabled for another try.
            bConnected = (objVMware.LastError == 0 );
            Session[SESSION_B_CONNECTED] = bConnected;

            if (objVMware.LastError == 0)
            {
                LoadVirtualMachines();
            }

            UpdateControls();
        }

        //---------------------------------------------------------------------
        private void LoadVirtualMachines()
        {
            string strVM = string.Empty;
            string strOS = string.Empty;

            ctlVirtualMachines.Items.Clear();
            lstVMs.Clear();

            // The loop treats a nonzero LastError as the end of the list. An error on the first
            // call leaves both lists empty.
            strVM = objVMware.GetFirstVirtualMachine();
            while (objVMware.LastError == 0)
            {
                strOS = objVMware.GetOperatingSystem(strVM);
                // The bare name goes into lstVMs before strVM is extended for display. For
                // example, a machine web1 with OS text os1 is shown as "web1 - os1" but stored as
                // "web1"; an empty OS string leaves the shown name bare.
                lstVMs.Add(strVM);
                
                if (strOS.Length > 0)
                    strVM = String.Format("{0} - {1}", strVM, strOS);
                
                ctlVirtualMachines.Items.Add(strVM);


                strVM = objVMware.GetNextVirtualMachine();
            }

            ctlVirtualMachines.SelectedIndex = 0;
        }

        //---------------------------------------------------------------------
        private void DoDisconnect()
        {
            objVMware.Disconnect();
            ctlResult.Text = String.Format("{0}: {1}", objVMware.LastError.ToString(), objVMware.GetErrorDescription(objVMware.LastError));
            
            // The flag is cleared whatever Disconnect reported. lstVMs is not cleared here;
            // LoadVirtualMachines empties it on the next successful connect.
            bConnected = false;
            Session[SESSION_B_CONNECTED] = bConnected;

            ctlVirtualMachines.Items.Clear();

            UpdateControls();
        }

        //---------------------------------------------------------------------
        private void UpdateControls()
        {
            if (!bConnected)
                ctlConnect.Text = "Connect";
            else
                ctlConnect.Text = "Disconnect";

            ctlHost.Enabled = !bConnected;
            ctlUsername.Enabled = !bConnected;
            ctlPassword.Enabled = !bConnected;

            rbHost.Enabled = bConnected;
            rbVM.Enabled = bConnected;

            ctlRefreshCounters.Enabled = bConnected;
            ctlVirtualMachines.Enabled = bConnected && !bMonitorHost; 
            dgCounters.Enabled = bConnected;
        }

        //---------------------------------------------------------------------
        protected void ctlConnect_Click(object sender, EventArgs e)
        {
            // The one button toggles: its text, set by UpdateControls, shows which way the next
            // click goes.
            if (!bConnected)
                DoConnect();
            else
                DoDisconnect();
        }

        //---------------------------------------------------------------------
        protected void rbHost_CheckedChanged(object sender, EventArgs e)
        {
            // The mode is stored in Session because the refresh handler runs in a later request.
            bMonitorHost = true;
            Session[SESSION_B_MONITORHOST] = bMonitorHost;
            UpdateControls();
        }

        //---------------------------------------------------------------------
        protected void rbVM_CheckedChanged(object sender, EventArgs e)
        {
            bMonitorHost = false;
            Session[SESSION_B_MONITORHOST] = bMonitorHost;
            UpdateControls();
        }

        //---------------------------------------------------------------------
        //---------------------------------------------------------------------
        protected void ctlRefreshCounters_Click(object sender, EventArgs e)
        {
            // In VM mode with no machine listed there is no machine to ask for.
            if (!bConnected || (!bMonitorHost && ctlVirtualMachines.SelectedIndex < 0))
                return;

            int val = 0;
            string strValue = "N/A";

            // Row i of dtCounters belongs to lstCounters[i], because ShowCounters added the rows
            // in list order.
            for (int i = 0; i < lstCounters.Count; i++)
            {
                VMwareCounter performanceCounter = lstCounters[i];
                DataRow row = dtCounters.Rows[i];

                // VM mode passes the bare name from lstVMs at the selected index; host mode passes
                // an empty machine name.
                if (!bMonitorHost)
                    val = objVMware.GetPerfData(lstVMs[ctlVirtualMachines.SelectedIndex], performanceCounter.m_nCounter, performanceCounter.m_strContext);
                else
                    val = objVMware.GetPerfData(string.Empty, performanceCounter.m_nCounter, performanceCounter.m_strContext);

                // A failed counter shows its error text in its own row and the loop goes on, so
                // one failure does not stop the other counters.
                if (objVMware.LastError != 0)
                {
                    strValue = objVMware.GetErrorDescription(objVMware.LastError);
                }
                else
                {
                    strValue = objVMware.TranslatePerfData(performanceCounter.m_nCounter, val);
                }

                // Column 2 is the Value column, the third one added in ShowCounters.
                row[2] = strValue;
            }

            // The table is bound again so the new values are rendered in this response.
            dgCounters.DataSource = dtCounters;
            dgCounters.DataBind();
        }
    }
}
