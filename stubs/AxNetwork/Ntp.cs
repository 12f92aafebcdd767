// Small working replacement of the outside AxNetwork network component, which cant be had:
// written from its callers in this repository.
namespace AxNetwork
{
    public class Ntp : Component
    {
        public int Year { get; private set; }
        public int Month { get; private set; }
        public int Day { get; private set; }
        public int Hour { get; private set; }
        public int Minute { get; private set; }
        public int Second { get; private set; }
        public int LocalOffsetSeconds { get; private set; }

        public void GetTime(string server) { NotYet("GetTime"); }
    }

    public class NtpClass : Ntp { }
}
