/*
 * Connects to a Xen server through AxNetwork and shows a table of performance counters for the
 * host or for one chosen virtual machine. Each request gets a new page object, so several values
 * are kept in Session and copied back into fields by Page_Load on every postback: the component,
 * the constants, the counter list, the VM name list, the data table and the two flags. The first
 * load builds these once, fills the counter list and the table in matching order, and binds the
 * grid. Connect toggles the session and fills the VM list on success. The radio buttons switch the
 * mode, and Refresh asks for each counter and writes the translated value or the error text into
 * the matching row.
 */
using System;
using System.Collections;
using System.Data;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using System.Collections.Generic;

using AxNetwork;

namespace AxNetworkCSharp
{
	public class XenMonitorPage : System.Web.UI.Page
	{
        protected System.Web.UI.HtmlControls.HtmlForm Form1;
        protected System.Web.UI.WebControls.Label ctlInfo;
        protected System.Web.UI.WebControls.Label XENHost;
        protected System.Web.UI.WebControls.TextBox ctlHost;
        protected System.Web.UI.WebControls.Label XENUsername;
        protected System.Web.UI.WebControls.TextBox ctlUsername;
        protected System.Web.UI.WebControls.Label XENPassword;
        protected System.Web.UI.WebControls.TextBox ctlPassword;
        protected System.Web.UI.WebControls.Button ctlConnect;
        protected System.Web.UI.WebControls.RadioButton rbHost;
        protected System.Web.UI.WebControls.RadioButton rbVM;
        protected System.Web.UI.WebControls.DropDownList ctlVirtualMachines;
        protected System.Web.UI.WebControls.Label Label1;
        protected System.Web.UI.WebControls.DataGrid dgCounters;
        protected System.Web.UI.WebControls.Button ctlRefreshCounters;
        protected System.Web.UI.WebControls.Label Resultlbl;
        protected System.Web.UI.WebControls.TextBox ctlResult;

        /// <summary>
        /// One grid row: the counter id passed to GetPerfData and TranslatePerfData, its label for
        /// the grid, and a context string passed unchanged as the third argument of GetPerfData.
        /// </summary>
        public class  XenCounter 
        {
            public int m_nCounter;
            public string m_strDescription;
            public string m_strContext;
    
            public XenCounter(int nCounter, string strDescription, string strContext)
            {
                m_nCounter = nCounter;
                m_strDescription = strDescription;
                m_strContext = strContext;
            }
        };

        /// <summary>
        /// Session keys; each one must match between where the first-load branch stores a value and
        /// where the restore branch casts it back.
        /// </summary>
        private const string SESSION_OBJ_XEN = "objXen";
        private const string SESSION_OBJ_CONSTANTS = "objConstants";
        private const string SESSION_LST_COUNTERS = "lstCounters";
        private const string SESSION_LST_VMS = "lstVMs";
        private const string SESSION_B_CONNECTED = "bConnected";
        private const string SESSION_B_MONITORHOST = "bMonitorHost";
        private const string SESSION_DATATABLE_COUNTERS = "dtCounters";
        
        /// <summary>
        /// These fields last for one request only and are refilled from Session at the start of
        /// each.
        /// </summary>
        private IList <XenCounter> lstCounters;
        private List<string> lstVMs;

        private NwConstants objConstants;
        private Xen objXen;
        private System.Data.DataTable dtCounters;
        private bool bConnected;
        private bool bMonitorHost;

        protected void Page_Load(object sender, EventArgs e)
        {		
            // A first visit, or a postback whose session has expired, starts afresh.
            if (!IsPostBack || Session[SESSION_OBJ_XEN] == null)
            {				
                //
                // NwConstants
                //
                objConstants = new NwConstantsClass();
                // The component, list and table objects are reached through these session entries
                // on later postbacks.
                Session[SESSION_OBJ_CONSTANTS] = objConstants;

                //
                // Connected flag
                //
                bConnected = false;
                // A bool is a value type, so Session holds its own boxed copy, and every later
                // change to bConnected or bMonitorHost is written back to Session explicitly.
                Session[SESSION_B_CONNECTED] = bConnected;

                //
                // Monitor host flag
                //
                bMonitorHost = true;
                Session[SESSION_B_MONITORHOST] = bMonitorHost;

                //
                // List with counters
                //
                lstCounters = new List<XenMonitorPage.XenCounter>();
                Session[SESSION_LST_COUNTERS] = lstCounters;

                //
                // List with translated VM names
                //
                lstVMs = new List<string>();
                Session[SESSION_LST_VMS] = lstVMs;

                //
                // Init DataTable
                //
                dtCounters = new DataTable();
                Session[SESSION_DATATABLE_COUNTERS] = dtCounters;

                // The Xen entry is stored last, and Page_Load tests only this entry to decide
                // whether to rebuild.
                objXen = new XenClass();
                Session[SESSION_OBJ_XEN] = objXen;

                // Initialize and then Clear are called once per session, right after creation and
                // before any Connect.
                objXen.Initialize();
                objXen.Clear();

                ctlInfo.Text = string.Format("Module [{0}]; Build [{1}]", objXen.Module, objXen.Build);

                ctlHost.Text = "xenhost.example";
                ctlUsername.Text = "root";
                ctlPassword.Text = string.Empty;
                ctlResult.Text = string.Empty;
                
                // LoadCounters must run before ShowCounters, because the rows are made from the
                // list. Both run only in this branch, where the table is new and has no columns
                // yet.
                LoadCounters();
                ShowCounters();

                rbHost.Checked = true;
                UpdateControls();
            }
            else
            {
                // Each cast relies on its key having been stored by the first-load branch of the
                // same session.
                objXen = (Xen)Session[SESSION_OBJ_XEN];
                lstCounters = (List<XenCounter>)Session[SESSION_LST_COUNTERS];
                lstVMs = (List<string>)Session[SESSION_LST_VMS];
                bConnected = (bool)Session[SESSION_B_CONNECTED];
                bMonitorHost = (bool)Session[SESSION_B_MONITORHOST];
                dtCounters = (DataTable)Session[SESSION_DATATABLE_COUNTERS];
                objConstants = (NwConstants)Session[SESSION_OBJ_CONSTANTS];
            }
        }

        /// <summary>
        /// The order of adds fixes the row index: counter i becomes row i of dtCounters, and the
        /// refresh depends on that match. Twelve counters are added, six listed under the host
        /// heading and six under the VM heading.
        /// </summary>
        private void LoadCounters()
        {	
            ///
            /// Host
            /// 
            lstCounters.Add(new XenCounter(objConstants.nwVMWARE_CPU_USAGE,     "CPU Usage Overall'(%)", ""));
            // The context is the string handed to GetPerfData with the counter; here "0" and "1"
            // go with the CPU#0 and CPU#1 labels.
            lstCounters.Add(new XenCounter(objConstants.nwVMWARE_CPU_USAGE,     "CPU Usage CPU#0 (%)",   "0"));
            lstCounters.Add(new XenCounter(objConstants.nwVMWARE_CPU_USAGE,     "CPU Usage CPU#1 (%)",   "1"));
            lstCounters.Add(new XenCounter(objConstants.nwVMWARE_MEMORY_USAGE,  "Memory Usage (%)",      ""));
            lstCounters.Add(new XenCounter(objConstants.nwVMWARE_MEMORY_USED,   "Memory Used",           ""));
            lstCounters.Add(new XenCounter(objConstants.nwVMWARE_MEMORY_AVAILABLE,  "Memory Available",  ""));

            /// 
            /// VMs 
            /// 
            lstCounters.Add(new XenCounter(objConstants.nwVMWARE_POWER_STATE,   "Power State",           ""));
            lstCounters.Add(new XenCounter(objConstants.nwVMWARE_MACHINE_STATE, "Machine State",         ""));
            lstCounters.Add(new XenCounter(objConstants.nwVMWARE_GUESTTOOLS,    "Guest Tools",           ""));
            lstCounters.Add(new XenCounter(objConstants.nwVMWARE_DISK_USAGE,    "Disk Usage (%)",           "0"));
            lstCounters.Add(new XenCounter(objConstants.nwVMWARE_DISK_USED,     "Disk Used (MB)",           "0"));
            lstCounters.Add(new XenCounter(objConstants.nwVMWARE_DISK_AVAILABLE, "Disk Available (MB)", "0"));
        }

        private void ShowCounters()
        {
            // Columns are added here, and a DataTable rejects a second column with the same name,
            // so this may run only once per table. Column 2, "Value", is the one the refresh
            // writes into.
            dtCounters.Columns.Add("Display Name");
            dtCounters.Columns.Add("Context");
            dtCounters.Columns.Add("Value");

            foreach (XenCounter counter in lstCounters)
            {
                // Each row starts with "N/A" as its value until a refresh replaces it.
                dtCounters.Rows.Add
                (    
                    counter.m_strDescription, 
                    counter.m_strContext, 
                    "N/A"
                );
            }

            dgCounters.DataSource = dtCounters;
            dgCounters.DataBind();
        }

        protected void ctlConnect_Click(object sender, System.EventArgs e)
        {	
            // One button both connects and disconnects, and the choice comes from the flag
            // restored from Session.
            if (!bConnected)
            {
                DoConnect();
            }
            else
            {
                DoDisconnect();
            }
        }

        private void DoConnect()
        {
            objXen.Server = ctlHost.Text;
            objXen.ServerAccount = ctlUsername.Text;
            objXen.ServerPassword = ctlPassword.Text;
            objXen.Connect();

            ctlResult.Text = string.Format("{0}: {1}", objXen.LastError.ToString(), objXen.GetErrorDescription(objXen.LastError));

            // The session counts as connected only when LastError is 0. The flag is stored at
            // once, so the next postback sees the new state.
            bConnected = (objXen.LastError == 0);
            Session[SESSION_B_CONNECTED] = bConnected; 
            
            if (objXen.LastError == 0)
            {	
                LoadVirtualMachines();
            }

            UpdateControls();
        }
        
        private void LoadVirtualMachines()
        {	
            string strVMName = string.Empty;
            string strOSName = string.Empty;

            // Both lists are emptied together, so dropdown item i and lstVMs[i] keep referring to
            // the same machine.
            ctlVirtualMachines.Items.Clear();
            lstVMs.Clear();

            strVMName = objXen.GetFirstVirtualMachine();
            // The loop ends once GetFirstVirtualMachine or GetNextVirtualMachine leaves a nonzero
            // LastError, and the name from that call is not added.
            while (objXen.LastError == 0)
            {
                strOSName = objXen.GetOperatingSystem(strVMName);
                // The plain name is stored before the OS suffix is added, because GetPerfData is
                // given the entry from lstVMs. For example, "vm1" with OS "Linux" shows as "vm1 -
                // Linux" in the dropdown while lstVMs keeps "vm1".
                lstVMs.Add(strVMName); 

                if (strOSName.Length > 0)
                {
                    // Add VM name and operating system
                    strVMName = string.Format("{0} - {1}", strVMName, strOSName);		
                }

                ctlVirtualMachines.Items.Add(strVMName);
                strVMName = objXen.GetNextVirtualMachine();
            }
            
            ctlVirtualMachines.SelectedIndex = 0;
        }		

        private void DoDisconnect()
        {	
            objXen.Disconnect();

            ctlResult.Text = string.Format("{0}: {1}", objXen.LastError.ToString(), objXen.GetErrorDescription(objXen.LastError));
            
            // The flag goes false whatever Disconnect reported. lstVMs is left as it is until the
            // next LoadVirtualMachines empties it.
            bConnected = false;
            Session[SESSION_B_CONNECTED] = bConnected; 
                        
            ctlVirtualMachines.Items.Clear();

            UpdateControls();
        }

        private void UpdateControls()
        {	
            
            // When connected, the button reads Disconnect and the credential boxes lock. The mode
            // buttons, Refresh and the grid are enabled only in that state.
            if (!bConnected)
            {
                ctlConnect.Text = "Connect";
            }
            else
            {
                ctlConnect.Text = "Disconnect";
            }


            ctlHost.Enabled = !bConnected;
            ctlUsername.Enabled = !bConnected;
            ctlPassword.Enabled = !bConnected;

            rbHost.Enabled = bConnected;
            rbVM.Enabled = bConnected;
            ctlRefreshCounters.Enabled = bConnected;
            
            // The VM dropdown is usable only while connected and in VM mode, for example connected
            // with rbVM chosen.
            ctlVirtualMachines.Enabled = (bConnected && (!bMonitorHost));
            
            dgCounters.Enabled = bConnected;            
        }

        protected void rbHost_CheckedChanged(object sender, System.EventArgs e)
        {	
            // Each radio handler only sets the mode flag, stores it and refreshes the enabled
            // state. The new mode takes effect at the next Refresh.
            bMonitorHost = true;
            Session[SESSION_B_MONITORHOST] = bMonitorHost;
            UpdateControls();
        }

        protected void rbVM_CheckedChanged(object sender, System.EventArgs e)
        {	
            bMonitorHost = false;
            Session[SESSION_B_MONITORHOST] = bMonitorHost;
            UpdateControls();
        }

        protected void ctlRefreshCounters_Click(object sender, System.EventArgs e)
        {	
            int nData = 0;
            string strData = "N/A";
            XenCounter counter;

            // In VM mode with no machine listed there is no machine to ask for.
            if (!bMonitorHost && ctlVirtualMachines.SelectedIndex < 0)
                return;

            // Loop through all counters.
            for (int i = 0; i < lstCounters.Count; i++)
            {
                // lstCounters[i] and dtCounters.Rows[i] describe the same counter because both
                // were built from the same list in the same order.
                counter = lstCounters[i];
			
                DataRow row = dtCounters.Rows[i];
			
                // VM mode passes the plain VM name at the selected dropdown index, and host mode
                // passes an empty string as the machine name.
                if (!bMonitorHost)
                {
                    // Get virtual machine information.
                    nData = objXen.GetPerfData(
                        lstVMs[ctlVirtualMachines.SelectedIndex], 
                        counter.m_nCounter, 
                        counter.m_strContext);
                }
                else
                {
                    // Get domain0 information.
                    nData = objXen.GetPerfData(
                        string.Empty, 
                        counter.m_nCounter, 
                        counter.m_strContext);
                }
			
                // LastError is checked after every call, so a failed counter shows the error
                // description in its own cell while the others still get values.
                if (objXen.LastError != 0)
                {
                    // Failed
                    strData = objXen.GetErrorDescription(objXen.LastError);
                }
                else
                {
                    // Retrieving succeeded.
                    strData = objXen.TranslatePerfData(counter.m_nCounter, nData);
                }
				
                // Column 2 is "Value". The label and context columns are never changed after
                // ShowCounters.
                row[2] = strData;
            }
			
            // The grid is bound again so that it renders the values just written into the table.
            dgCounters.DataSource = dtCounters;
            dgCounters.DataBind();

        }
           
	}
}
