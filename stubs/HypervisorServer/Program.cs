// Plain stand-in for the hypervisor servers (Xen, VMware ESXi, VERDE), which are not rebuilt.
namespace HypervisorServer
{
    static class Program
    {
        static void Main(string[] args) { }
    }
}
