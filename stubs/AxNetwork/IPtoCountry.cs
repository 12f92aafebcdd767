// Small working replacement of the outside AxNetwork network component, which can't be had:
// written from its callers in this repository. The GeoIP C library (libGeoIP.so.1) looks the
// address up in Debian's country database (geoip-database); nothing is sent to the address.
using System;
using System.Net;
using System.Net.Sockets;
using System.Runtime.InteropServices;

namespace AxNetwork
{
    public enum IPtoCountryErrors
    {
        ERR_NOERROR = 0,
        ERR_HOSTNOTRESOLVED = 1101,
        ERR_NOTINDATABASE = 1102,
        ERR_NODATABASE = 1103,
    }

    public interface IIPtoCountry
    {
        string Version { get; }
        string Build { get; }
        string Module { get; }
        string LicenseStatus { get; }
        string LicenseKey { get; }
        string LogFile { get; set; }
        int LastError { get; }
        string GetErrorDescription(int code);
        void Clear();
        string Host { get; set; }
        string CountryCode { get; }
        string CountryCodeEx { get; }
        string CountryName { get; }
        void Query();
    }

    public class IPtoCountry : Component, IIPtoCountry
    {
        const string GeoIP = "libGeoIP.so.1";
        const int GEOIP_STANDARD = 0;

        [DllImport(GeoIP)] static extern IntPtr GeoIP_new(int flags);
        [DllImport(GeoIP)] static extern void GeoIP_delete(IntPtr gi);
        [DllImport(GeoIP)] static extern int GeoIP_id_by_addr(IntPtr gi, string addr);
        [DllImport(GeoIP)] static extern IntPtr GeoIP_code_by_id(int id);
        [DllImport(GeoIP)] static extern IntPtr GeoIP_code3_by_id(int id);
        [DllImport(GeoIP)] static extern IntPtr GeoIP_name_by_id(int id);

        public IPtoCountry()
        {
            AddErrors((int)IPtoCountryErrors.ERR_HOSTNOTRESOLVED, "Host name could not be resolved to an IPv4 address",
                (int)IPtoCountryErrors.ERR_NOTINDATABASE, "The address has no country in the GeoIP database",
                (int)IPtoCountryErrors.ERR_NODATABASE, "The GeoIP country database could not be opened");
        }

        public string Host { get; set; }
        public string CountryCode { get; private set; }
        public string CountryCodeEx { get; private set; }
        public string CountryName { get; private set; }

        public override void Clear()
        {
            base.Clear();
            CountryCode = CountryCodeEx = CountryName = "";
        }

        public void Query()
        {
            CountryCode = CountryCodeEx = CountryName = "";
            IPAddress address = Resolve(Host ?? "", true);
            if (address == null)
            {
                Done("Query", (int)IPtoCountryErrors.ERR_HOSTNOTRESOLVED);
                return;
            }

            IntPtr gi;
            try { gi = GeoIP_new(GEOIP_STANDARD); }
            catch (DllNotFoundException) { gi = IntPtr.Zero; }
            if (gi == IntPtr.Zero)
            {
                Done("Query", (int)IPtoCountryErrors.ERR_NODATABASE);
                return;
            }
            int id = GeoIP_id_by_addr(gi, address.ToString());
            GeoIP_delete(gi);
            // Id 0 is the library's "no country" ("--").
            if (id <= 0)
            {
                Done("Query", (int)IPtoCountryErrors.ERR_NOTINDATABASE);
                return;
            }
            CountryCode = Marshal.PtrToStringAnsi(GeoIP_code_by_id(id));
            CountryCodeEx = Marshal.PtrToStringAnsi(GeoIP_code3_by_id(id));
            CountryName = Marshal.PtrToStringAnsi(GeoIP_name_by_id(id));
            Done("Query", 0);
        }
    }

    public class IPtoCountryClass : IPtoCountry { }
}
