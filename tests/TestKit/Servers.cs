namespace TestKit;

/// <summary>Starts the Debian servers that tests need (tests/servers.sh) and maps demo names in /etc/hosts.</summary>
public static class Servers
{
    static readonly HashSet<string> started = new();

    /// <summary>Starts the named server of tests/servers.d once for this test run.</summary>
    public static void Start(string name)
    {
        lock (started)
        {
            if (!started.Add(name))
                return;
            var output = Programs.Shell("bash tests/servers.sh start " + name + "; echo exit=$?", 300);
            if (!output.TrimEnd().EndsWith("exit=0"))
                throw new InvalidOperationException("server " + name + " did not start:\n" + output);
        }
    }

    public static void Stop(string name)
    {
        lock (started)
        {
            started.Remove(name);
            Programs.Shell("bash tests/servers.sh stop " + name);
        }
    }

    /// <summary>Maps each name to 127.0.0.1 in /etc/hosts, unless it is mapped already.</summary>
    public static void MapHosts(params string[] names)
    {
        lock (started)
            Programs.Shell("bash tests/servers.sh hosts " + string.Join(" ", names));
    }
}
