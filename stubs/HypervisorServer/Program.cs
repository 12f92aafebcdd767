// Plain stand-in for the hypervisor servers (Xen, VMware ESXi, VERDE), which are not rebuilt.
// It listens on a loopback address, lets the one account of its settings file log on, and answers
// for the virtual machines of that file and for this machine as the host (CPU from /proc/stat,
// memory from /proc/meminfo, disks from the file system with df).
//   mono HypervisorServer.exe [settings file]   (default: hypervisor.conf beside the program)
// Protocol: one request a line, one answer a line, fields split by tabs.
//   LOGIN account password | VMS | OS vm | PERF vm counter context | QUIT
//   answers "OK" followed by the values, or "ERR", a reason word and a text.
//   An empty vm in PERF means the host. Counters: cpu, memusage, memused, memfree, diskusage,
//   diskused, diskfree (percent or MB), power, machine, tools (state words). A context picks a
//   CPU or disk by number; empty means all CPUs or the first disk.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace HypervisorServer
{
    class VirtualMachine
    {
        public string Name, OS, Power, Machine, Tools;
        public int[] Cpus;
        public long MemoryMB, MemoryUsedMB, DiskMB, DiskUsedMB;
    }

    class Answer : Exception
    {
        public Answer(string reason, string text) : base("ERR\t" + reason + "\t" + text) { }
    }

    static class Program
    {
        static readonly Dictionary<string, string> settings = new Dictionary<string, string>();
        static readonly List<VirtualMachine> machines = new List<VirtualMachine>();
        static string[] hostDisks;
        // CPU usage in percent of each /proc/stat line ("cpu", "cpu0", ...), measured each second.
        static volatile Dictionary<string, int> cpuUsage = new Dictionary<string, int>();

        static void Main(string[] args)
        {
            string file = args.Length > 0 ? args[0] : Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "hypervisor.conf");
            foreach (string line in File.ReadAllLines(file))
            {
                int eq = line.IndexOf('=');
                if (line.StartsWith("#") || eq < 0)
                    continue;
                string key = line.Substring(0, eq).Trim(), value = line.Substring(eq + 1).Trim();
                if (key == "VM")
                    machines.Add(ParseMachine(value.Split(';')));
                else
                    settings[key] = value;
            }
            hostDisks = settings["HostDisks"].Split(',');

            new Thread(MeasureCpu) { IsBackground = true }.Start();
            var listener = new TcpListener(IPAddress.Parse(settings["Listen"]), int.Parse(settings["Port"]));
            listener.Start();
            Console.WriteLine("Hypervisor stand-in listening on {0}", listener.LocalEndpoint);
            while (true)
            {
                TcpClient client = listener.AcceptTcpClient();
                new Thread(() => Serve(client)) { IsBackground = true }.Start();
            }
        }

        static VirtualMachine ParseMachine(string[] f)
        {
            return new VirtualMachine
            {
                Name = f[0], OS = f[1], Power = f[2], Machine = f[3], Tools = f[4],
                Cpus = f[5].Split(',').Select(int.Parse).ToArray(),
                MemoryMB = long.Parse(f[6]), MemoryUsedMB = long.Parse(f[7]),
                DiskMB = long.Parse(f[8]), DiskUsedMB = long.Parse(f[9]),
            };
        }

        static void Serve(TcpClient client)
        {
            using (client)
            using (var reader = new StreamReader(client.GetStream(), Encoding.UTF8))
            using (var writer = new StreamWriter(client.GetStream(), new UTF8Encoding(false)) { NewLine = "\n", AutoFlush = true })
            {
                bool loggedOn = false;
                try
                {
                    string line;
                    while ((line = reader.ReadLine()) != null)
                    {
                        string[] f = line.Split('\t');
                        string answer;
                        try
                        {
                            if (f[0] == "QUIT")
                            {
                                writer.WriteLine("OK");
                                return;
                            }
                            if (f[0] == "LOGIN" && f.Length == 3)
                            {
                                loggedOn = f[1] == settings["Account"] && f[2] == settings["Password"];
                                if (!loggedOn)
                                    throw new Answer("login", "wrong account or password");
                                answer = "OK";
                            }
                            else if (!loggedOn)
                                throw new Answer("auth", "log on first");
                            else if (f[0] == "VMS")
                                answer = "OK\t" + string.Join("\t", machines.Select(m => m.Name));
                            else if (f[0] == "OS" && f.Length == 2)
                                answer = "OK\t" + Find(f[1]).OS;
                            else if (f[0] == "PERF" && f.Length == 4)
                                answer = "OK\t" + (f[1] == "" ? HostFigure(f[2], f[3]) : MachineFigure(Find(f[1]), f[2], f[3]));
                            else
                                throw new Answer("request", "unknown request");
                        }
                        catch (Answer a)
                        {
                            answer = a.Message;
                        }
                        writer.WriteLine(answer);
                    }
                }
                catch (IOException) { }
            }
        }

        static VirtualMachine Find(string name)
        {
            VirtualMachine vm = machines.FirstOrDefault(m => m.Name == name);
            if (vm == null)
                throw new Answer("vm", "no such virtual machine");
            return vm;
        }

        static string MachineFigure(VirtualMachine vm, string counter, string context)
        {
            switch (counter)
            {
                case "cpu":
                    if (context == "")
                        return ((int)vm.Cpus.Average()).ToString();
                    return vm.Cpus[Context(context, vm.Cpus.Length)].ToString();
                case "memusage": return Percent(vm.MemoryUsedMB, vm.MemoryMB);
                case "memused": return vm.MemoryUsedMB.ToString();
                case "memfree": return (vm.MemoryMB - vm.MemoryUsedMB).ToString();
                case "power": return vm.Power;
                case "machine": return vm.Machine;
                case "tools": return vm.Tools;
            }
            Context(context, 1);
            return DiskFigure(counter, vm.DiskUsedMB, vm.DiskMB - vm.DiskUsedMB);
        }

        static string HostFigure(string counter, string context)
        {
            switch (counter)
            {
                case "cpu":
                    int usage;
                    if (cpuUsage.TryGetValue("cpu" + context, out usage))
                        return usage.ToString();
                    throw new Answer("context", "no such CPU");
                case "memusage":
                case "memused":
                case "memfree":
                    Dictionary<string, long> mem = File.ReadAllLines("/proc/meminfo").Select(l => l.Split(':'))
                        .ToDictionary(p => p[0], p => long.Parse(p[1].Trim().Split(' ')[0]) / 1024);
                    long total = mem["MemTotal"], free = mem["MemAvailable"];
                    return counter == "memusage" ? Percent(total - free, total) : (counter == "memused" ? total - free : free).ToString();
                // The host answers, so it is powered on and running; guest tools belong to guests.
                case "power": return "on";
                case "machine": return "running";
                case "tools": throw new Answer("host", "the host has no guest tools");
            }
            // df, as Mono's DriveInfo counts the blocks kept for root as free.
            var df = Process.Start(new ProcessStartInfo("df", "-Pm " + hostDisks[Context(context, hostDisks.Length)])
                { RedirectStandardOutput = true, UseShellExecute = false });
            string[] f = df.StandardOutput.ReadToEnd().Split('\n')[1].Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
            df.WaitForExit();
            return DiskFigure(counter, long.Parse(f[2]), long.Parse(f[3]));
        }

        /// <summary>A disk's figures as df shows them: usage is used of used and free.</summary>
        static string DiskFigure(string counter, long usedMB, long freeMB)
        {
            switch (counter)
            {
                case "diskusage": return Percent(usedMB, usedMB + freeMB);
                case "diskused": return usedMB.ToString();
                case "diskfree": return freeMB.ToString();
            }
            throw new Answer("counter", "no such counter");
        }

        /// <summary>The number a context names (empty: 0), below count.</summary>
        static int Context(string context, int count)
        {
            int n;
            if (context == "")
                return 0;
            if (!int.TryParse(context, out n) || n < 0 || n >= count)
                throw new Answer("context", "no such CPU or disk");
            return n;
        }

        static string Percent(long part, long whole)
        {
            return (whole == 0 ? 0 : part * 100 / whole).ToString();
        }

        static void MeasureCpu()
        {
            var last = new Dictionary<string, long[]>();
            while (true)
            {
                var usage = new Dictionary<string, int>();
                foreach (string line in File.ReadAllLines("/proc/stat").Where(l => l.StartsWith("cpu")))
                {
                    string[] f = line.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
                    // user nice system idle iowait ...: busy is all but idle and iowait.
                    long[] now = f.Skip(1).Select(long.Parse).ToArray();
                    long[] before;
                    if (!last.TryGetValue(f[0], out before))
                        before = new long[now.Length];
                    long total = now.Sum() - before.Sum(), idle = now[3] + now[4] - before[3] - before[4];
                    usage[f[0]] = total == 0 ? 0 : (int)((total - idle) * 100 / total);
                    last[f[0]] = now;
                }
                cpuUsage = usage;
                Thread.Sleep(1000);
            }
        }
    }
}
