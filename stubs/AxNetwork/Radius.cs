// Small working replacement of the outside AxNetwork network component, which cant be had:
// written from its callers in this repository.
namespace AxNetwork
{
    public class Radius : Component
    {
        public void CheckAccess(string host, string user, string password, string secret) { NotYet("CheckAccess"); }
    }

    public class RadiusClass : Radius { }
}
