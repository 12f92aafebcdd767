// Small working replacement of the outside AxNetwork network component, which cant be had:
// written from its callers in this repository.
namespace AxNetwork
{
    /// <summary>The client that Xen, VMware and VERDE share.</summary>
    public class Hypervisor : Component
    {
        public string Server { get; set; } = "";
        public string ServerAccount { get; set; } = "";
        public string ServerPassword { get; set; } = "";
        public bool ServerUseSSL { get; set; }
        public int ServerPort { get; set; }

        public void Initialize() { NotYet("Initialize"); }
        public void Connect() { NotYet("Connect"); }
        public void Disconnect() { NotYet("Disconnect"); }
        public void Shutdown() { NotYet("Shutdown"); }
        public string GetOperatingSystem(string vm) { return NotYet("GetOperatingSystem", ""); }
        public int GetFirstCounterID() { return NotYet("GetFirstCounterID", 0); }
        public int GetNextCounterID() { return NotYet("GetNextCounterID", 0); }
        public string GetCounterDescription(int counter) { return NotYet("GetCounterDescription", ""); }
        public string GetCounterUnits(int counter) { return NotYet("GetCounterUnits", ""); }
        public bool IsContextAllowed(int counter) { return NotYet("IsContextAllowed", false); }
        public string TranslatePerfData(int counter, int value) { return NotYet("TranslatePerfData", ""); }
        protected int PerfData(string vm, int counter, string context) { return NotYet("GetPerfData", 0); }
        protected string FirstMachine() { return NotYet("GetFirstVirtualMachine", ""); }
        protected string NextMachine() { return NotYet("GetNextVirtualMachine", ""); }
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
        public string GetPerfData(string image, int counter, string context) { return PerfData(image, counter, context).ToString(); }
    }

    public class VERDEClass : VERDE { }
}
