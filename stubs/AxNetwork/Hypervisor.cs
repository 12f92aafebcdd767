// Small working replacement of the outside AxNetwork network component, which can't be had:
// written from its callers in this repository. It talks to the plain stand-in hypervisor server
// (stubs/HypervisorServer) over TCP: one tab-separated request a line, one answer a line.
using System;
using System.IO;
using System.Linq;
using System.Net.Sockets;
using System.Text;

namespace AxNetwork
{
    /// <summary>The client that Xen, VMware and VERDE share.</summary>
    public class Hypervisor : Component
    {
        /// <summary>The stand-in server's port, used when ServerPort is 0.</summary>
        public const int DEFAULT_PORT = 17443;

        public const int ERR_CONNECT = 4101;
        public const int ERR_LOGIN = 4102;
        public const int ERR_NOT_CONNECTED = 4103;
        public const int ERR_NO_MORE_MACHINES = 4104;
        public const int ERR_NO_MORE_COUNTERS = 4105;
        public const int ERR_COUNTER = 4106;
        public const int ERR_MACHINE = 4107;
        public const int ERR_CONTEXT = 4108;
        public const int ERR_HOST_COUNTER = 4109;
        public const int ERR_ANSWER = 4110;

        // Indexed by counter id - 1 (the nwVMWARE_* constants): the server's name, description,
        // units, and whether a context (CPU or disk number) applies.
        static readonly string[,] counters =
        {
            { "cpu", "CPU usage", "%", "1" },
            { "memusage", "Memory usage", "%", "" },
            { "memused", "Memory used", "MB", "" },
            { "memfree", "Memory available", "MB", "" },
            { "diskusage", "Disk usage", "%", "1" },
            { "diskused", "Disk used", "MB", "1" },
            { "diskfree", "Disk available", "MB", "1" },
            { "power", "Power state", "", "" },
            { "machine", "Machine state", "", "" },
            { "tools", "Guest tools", "", "" },
        };
        protected const int FIRST_STATE = 8;
        // The state counters' words on the wire (a value is its index) and their display texts.
        static readonly string[][] stateWords =
        {
            new[] { "off", "on", "suspended" },
            new[] { "halted", "running", "paused" },
            new[] { "notinstalled", "notrunning", "running" },
        };
        static readonly string[][] stateNames =
        {
            new[] { "Powered off", "Powered on", "Suspended" },
            new[] { "Halted", "Running", "Paused" },
            new[] { "Not installed", "Not running", "Running" },
        };

        TcpClient tcp;
        StreamReader reader;
        StreamWriter writer;
        string[] machines = new string[0];
        int nextMachine;
        int nextCounter;

        public string Server { get; set; } = "";
        public string ServerAccount { get; set; } = "";
        public string ServerPassword { get; set; } = "";
        public bool ServerUseSSL { get; set; }
        public int ServerPort { get; set; }

        public Hypervisor()
        {
            AddErrors(ERR_CONNECT, "The hypervisor server could not be reached",
                ERR_LOGIN, "Logon refused: wrong account or password",
                ERR_NOT_CONNECTED, "Not connected to the hypervisor server",
                ERR_NO_MORE_MACHINES, "No more virtual machines",
                ERR_NO_MORE_COUNTERS, "No more counters",
                ERR_COUNTER, "No such counter",
                ERR_MACHINE, "No such virtual machine",
                ERR_CONTEXT, "No such context (CPU or disk number)",
                ERR_HOST_COUNTER, "The counter does not apply to the host",
                ERR_ANSWER, "The hypervisor server broke off or gave an answer that could not be read");
        }

        public void Initialize()
        {
            Close();
            Done("Initialize", 0);
        }

        public void Connect()
        {
            Close();
            try
            {
                tcp = new TcpClient(Server, ServerPort == 0 ? DEFAULT_PORT : ServerPort) { ReceiveTimeout = 10000, SendTimeout = 10000 };
                reader = new StreamReader(tcp.GetStream(), Encoding.UTF8);
                writer = new StreamWriter(tcp.GetStream(), new UTF8Encoding(false)) { NewLine = "\n", AutoFlush = true };
            }
            catch (SocketException)
            {
                Close();
                Done("Connect", ERR_CONNECT);
                return;
            }
            string[] answer;
            int error = Request(out answer, "LOGIN", ServerAccount, ServerPassword);
            if (error != 0)
                Close();
            Done("Connect", error);
        }

        public void Disconnect()
        {
            string[] answer;
            int error = Request(out answer, "QUIT");
            Close();
            Done("Disconnect", error);
        }

        public void Shutdown()
        {
            Close();
            Done("Shutdown", 0);
        }

        public string GetOperatingSystem(string vm)
        {
            string[] answer;
            Done("GetOperatingSystem", Request(out answer, "OS", vm));
            return LastError == 0 ? answer[0] : "";
        }

        public int GetFirstCounterID()
        {
            nextCounter = 1;
            return GetNextCounterID();
        }

        public int GetNextCounterID()
        {
            bool more = nextCounter >= 1 && nextCounter <= counters.GetLength(0);
            Done("GetNextCounterID", more ? 0 : ERR_NO_MORE_COUNTERS);
            return more ? nextCounter++ : 0;
        }

        public string GetCounterDescription(int counter) { return CounterField("GetCounterDescription", counter, 1); }
        public string GetCounterUnits(int counter) { return CounterField("GetCounterUnits", counter, 2); }
        public bool IsContextAllowed(int counter) { return CounterField("IsContextAllowed", counter, 3) == "1"; }

        public string TranslatePerfData(int counter, int value)
        {
            string units = CounterField("TranslatePerfData", counter, 2);
            if (LastError != 0)
                return "";
            return counter >= FIRST_STATE ? StateName(counter, value) : value + " " + units;
        }

        protected int PerfData(string vm, int counter, string context)
        {
            string name = CounterField("GetPerfData", counter, 0);
            if (LastError != 0)
                return 0;
            string[] answer;
            int value = 0;
            int error = Request(out answer, "PERF", vm, name, IsContextAllowed(counter) ? context : "");
            if (error == 0 && counter >= FIRST_STATE)
                value = Array.IndexOf(stateWords[counter - FIRST_STATE], answer[0]);
            else if (error == 0 && !int.TryParse(answer[0], out value))
                value = -1;
            Done("GetPerfData", value < 0 ? ERR_ANSWER : error);
            return value;
        }

        protected static string StateName(int counter, int value)
        {
            string[] names = stateNames[counter - FIRST_STATE];
            return value >= 0 && value < names.Length ? names[value] : value.ToString();
        }

        protected string FirstMachine()
        {
            string[] answer;
            int error = Request(out answer, "VMS");
            machines = error == 0 ? answer.Where(name => name != "").ToArray() : new string[0];
            nextMachine = 0;
            if (error != 0)
            {
                Done("GetFirstVirtualMachine", error);
                return "";
            }
            return NextMachine();
        }

        protected string NextMachine()
        {
            bool more = nextMachine < machines.Length;
            Done("GetNextVirtualMachine", more ? 0 : ERR_NO_MORE_MACHINES);
            return more ? machines[nextMachine++] : "";
        }

        /// <summary>A column of the counter table; sets LastError.</summary>
        string CounterField(string call, int counter, int column)
        {
            bool known = counter >= 1 && counter <= counters.GetLength(0);
            Done(call, known ? 0 : ERR_COUNTER);
            return known ? counters[counter - 1, column] : "";
        }

        /// <summary>Sends one request; answer holds the values after "OK". Returns an error code.</summary>
        int Request(out string[] answer, params string[] fields)
        {
            answer = null;
            if (tcp == null)
                return ERR_NOT_CONNECTED;
            string line;
            try
            {
                writer.WriteLine(string.Join("\t", fields));
                line = reader.ReadLine();
            }
            catch (IOException)
            {
                line = null;
            }
            if (line == null)
            {
                Close();
                return ERR_ANSWER;
            }
            string[] f = line.Split('\t');
            if (f[0] == "OK")
            {
                answer = f.Skip(1).DefaultIfEmpty("").ToArray();
                return 0;
            }
            switch (f[0] == "ERR" && f.Length > 1 ? f[1] : "")
            {
                case "login": return ERR_LOGIN;
                case "vm": return ERR_MACHINE;
                case "counter": return ERR_COUNTER;
                case "context": return ERR_CONTEXT;
                case "host": return ERR_HOST_COUNTER;
                default: return ERR_ANSWER;
            }
        }

        void Close()
        {
            if (tcp != null)
                tcp.Close();
            tcp = null;
            reader = null;
            writer = null;
        }
    }

    public class Xen : Hypervisor
    {
        public string GetFirstVirtualMachine() { return FirstMachine(); }
        public string GetNextVirtualMachine() { return NextMachine(); }
        public int GetPerfData(string vm, int counter, string context) { return PerfData(vm, counter, context); }
    }

    public class XenClass : Xen { }

    public class VMware : Hypervisor
    {
        public string GetFirstVirtualMachine() { return FirstMachine(); }
        public string GetNextVirtualMachine() { return NextMachine(); }
        public int GetPerfData(string vm, int counter, string context) { return PerfData(vm, counter, context); }
    }

    public class VMwareClass : VMware { }

    public class VERDE : Hypervisor
    {
        public string GetFirstImage() { return FirstMachine(); }
        public string GetNextImage() { return NextMachine(); }

        /// <summary>The figure as text; a state counter gives its state's name.</summary>
        public string GetPerfData(string image, int counter, string context)
        {
            int value = PerfData(image, counter, context);
            if (LastError != 0)
                return "";
            return counter >= FIRST_STATE ? StateName(counter, value) : value.ToString();
        }
    }

    public class VERDEClass : VERDE { }
}
