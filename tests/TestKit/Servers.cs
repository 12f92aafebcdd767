namespace TestKit;

/// <summary>Starts the Debian servers that tests need (tests/servers.sh) and maps demo names in /etc/hosts.</summary>
public static class Servers
{
    static readonly HashSet<string> started = new();

    /// <summary>Starts the named server of tests/servers.d once for this test run.</summary>
    public static void Start(string name) => StartOnce("server " + name, "bash tests/servers.sh start " + name);

    /// <summary>Runs a start command once for this test run under its key; throws with its output when it fails.</summary>
    internal static void StartOnce(string key, string command)
    {
        lock (started)
        {
            if (!started.Add(key))
                return;
            var output = Programs.Shell(command + "; echo exit=$?", 300);
            if (!output.TrimEnd().EndsWith("exit=0"))
            {
                started.Remove(key);
                throw new InvalidOperationException(key + " did not start:\n" + output);
            }
        }
    }

    public static void Stop(string name)
    {
        lock (started)
        {
            started.Remove("server " + name);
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
