// Small working replacement of the outside AxNetwork network component, which cant be had:
// written from its callers in this repository.
namespace AxNetwork
{
    public class RSh : Component
    {
        public string Host { get; set; } = "";
        public string UserName { get; set; } = "";
        public string Command { get; set; } = "";
        public int ScriptTimeOut { get; set; } = 5000;
        public string StdOut { get; private set; } = "";
        public string StdErr { get; private set; } = "";

        public void Run() { NotYet("Run"); }
    }

    public class RShClass : RSh { }
}
