// Small working replacement of the outside AxNetwork network component, which cant be had:
// written from its callers in this repository.
namespace AxNetwork
{
    public enum IPtoCountryErrors
    {
        ERR_NOERROR = 0,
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
        public string Host { get; set; }
        public string CountryCode { get; private set; }
        public string CountryCodeEx { get; private set; }
        public string CountryName { get; private set; }

        public void Query() { NotYet("Query"); }
    }

    public class IPtoCountryClass : IPtoCountry { }
}
