using System.Diagnostics;

namespace TestKit;

/// <summary>Runs the project's console programs and scripts as a user does.</summary>
public static class Programs
{
    /// <summary>The checkout's root folder (the one holding AxNetwork.slnx).</summary>
    public static string Root { get; } = FindRoot();

    static string FindRoot()
    {
        var dir = AppContext.BaseDirectory;
        while (dir != null && !File.Exists(Path.Combine(dir, "AxNetwork.slnx")))
            dir = Path.GetDirectoryName(dir);
        return dir ?? throw new InvalidOperationException("AxNetwork.slnx not found above " + AppContext.BaseDirectory);
    }

    /// <summary>Runs a console program under Mono, types the given lines, and returns all it printed.</summary>
    public static string Run(string exe, params string[] input)
    {
        var psi = new ProcessStartInfo("mono", Path.Combine(Root, exe))
        {
            RedirectStandardInput = true, RedirectStandardOutput = true, RedirectStandardError = true,
            WorkingDirectory = Root,
        };
        psi.Environment["MONO_IOMAP"] = "all";
        return Start(psi, input, 120);
    }

    /// <summary>Runs a shell command line with bash and returns what it printed.</summary>
    public static string Shell(string command, int timeoutSeconds = 120)
    {
        var psi = new ProcessStartInfo("bash", new[] { "-c", command })
        {
            RedirectStandardInput = true, RedirectStandardOutput = true, RedirectStandardError = true,
            WorkingDirectory = Root,
        };
        return Start(psi, Array.Empty<string>(), timeoutSeconds);
    }

    static string Start(ProcessStartInfo psi, string[] input, int timeoutSeconds)
    {
        using var p = Process.Start(psi);
        var stdout = p.StandardOutput.ReadToEndAsync();
        var stderr = p.StandardError.ReadToEndAsync();
        foreach (var line in input)
            p.StandardInput.WriteLine(line);
        p.StandardInput.Close();
        if (!p.WaitForExit(timeoutSeconds * 1000))
        {
            p.Kill(true);
            throw new TimeoutException(psi.FileName + " " + psi.Arguments + " ran past " + timeoutSeconds + " s:\n" + stdout.Result);
        }
        return stdout.Result + stderr.Result;
    }
}
