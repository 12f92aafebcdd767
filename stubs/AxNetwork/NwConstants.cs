// Small working replacement of the outside AxNetwork network component, which can't be had:
// written from its callers in this repository.
namespace AxNetwork
{
    /// <summary>The component's constants; callers read them from an instance.</summary>
    public class NwConstants
    {
        public int nwSOCKET_PROTOCOL_RAW { get { return 1; } }
        public int nwSOCKET_PROTOCOL_TELNET { get { return 2; } }
        public int nwSOCKET_CONNSTATE_DISCONNECTED { get { return 1; } }
        public int nwSOCKET_CONNSTATE_CONNECTED { get { return 3; } }

        // DNS record types: the numbers of the DNS protocol.
        public int nwDNS_TYPE_A { get { return 1; } }
        public int nwDNS_TYPE_NS { get { return 2; } }
        public int nwDNS_TYPE_CNAME { get { return 5; } }
        public int nwDNS_TYPE_SOA { get { return 6; } }
        public int nwDNS_TYPE_PTR { get { return 12; } }
        public int nwDNS_TYPE_MX { get { return 15; } }
        public int nwDNS_TYPE_AAAA { get { return 28; } }
        public int nwDNS_TYPE_ANY { get { return 255; } }

        public int nwSNMP_VERSION_V1 { get { return 1; } }
        public int nwSNMP_VERSION_V2C { get { return 2; } }

        // SNMP data types: the BER tags where SNMP has one.
        public int nwSNMP_TYPE_UNDEFINED { get { return 0; } }
        public int nwSNMP_TYPE_INTEGER32 { get { return 2; } }
        public int nwSNMP_TYPE_BITS { get { return 3; } }
        public int nwSNMP_TYPE_OCTETSTRING { get { return 4; } }
        public int nwSNMP_TYPE_NULL { get { return 5; } }
        public int nwSNMP_TYPE_OBJECTIDENTIFIER { get { return 6; } }
        public int nwSNMP_TYPE_SEQUENCE { get { return 48; } }
        public int nwSNMP_TYPE_IPADDRESS { get { return 64; } }
        public int nwSNMP_TYPE_COUNTER32 { get { return 65; } }
        public int nwSNMP_TYPE_GAUGE32 { get { return 66; } }
        public int nwSNMP_TYPE_TIMETICKS { get { return 67; } }
        public int nwSNMP_TYPE_OPAQUE { get { return 68; } }
        public int nwSNMP_TYPE_COUNTER64 { get { return 70; } }
        public int nwSNMP_TYPE_UNSIGNED32 { get { return 71; } }

        // Performance counters of the hypervisors (VMware, Xen, VERDE).
        public int nwVMWARE_CPU_USAGE { get { return 1; } }
        public int nwVMWARE_MEMORY_USAGE { get { return 2; } }
        public int nwVMWARE_MEMORY_USED { get { return 3; } }
        public int nwVMWARE_MEMORY_AVAILABLE { get { return 4; } }
        public int nwVMWARE_DISK_USAGE { get { return 5; } }
        public int nwVMWARE_DISK_USED { get { return 6; } }
        public int nwVMWARE_DISK_AVAILABLE { get { return 7; } }
        public int nwVMWARE_POWER_STATE { get { return 8; } }
        public int nwVMWARE_MACHINE_STATE { get { return 9; } }
        public int nwVMWARE_GUESTTOOLS { get { return 10; } }
    }

    public class NwConstantsClass : NwConstants { }
}
