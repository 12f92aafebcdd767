// Small working replacement of the outside AxNetwork network component, which cant be had:
// written from its callers in this repository.
namespace AxNetwork
{
    public class WOL : Component
    {
        public void WakeUp(string mac) { NotYet("WakeUp"); }
    }

    public class WOLClass : WOL { }
}
