// Small working replacement of the outside AxNetwork network component, which can't be had:
// written from its callers in this repository. It speaks rsh itself: TCP port 514 from a reserved
// local port (so it must run as root), and a second connection back from the server for standard error.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;

namespace AxNetwork
{
    public class RSh : Component
    {
        public const int ERR_CONNECT = 1600;
        public const int ERR_RESERVED = 1601;
        public const int ERR_REFUSED = 1602;
        public const int ERR_TIMEOUT = 1603;
        const string REFUSED = "The remote host refused the command";

        public string Host { get; set; } = "";
        public string UserName { get; set; } = "";
        public string Command { get; set; } = "";
        public int ScriptTimeOut { get; set; } = 5000;
        public string StdOut { get; private set; } = "";
        public string StdErr { get; private set; } = "";

        DateTime deadline;

        public RSh()
        {
            AddErrors(ERR_CONNECT, "Could not connect to the remote host's rsh port",
                ERR_RESERVED, "No reserved local port (512-1023) could be had: rsh must run as root",
                ERR_REFUSED, REFUSED,
                ERR_TIMEOUT, "The command did not end within ScriptTimeOut");
        }

        public override void Clear()
        {
            base.Clear();
            StdOut = StdErr = "";
        }

        /// <summary>Runs Command as UserName, who is also sent as the local user that the server's .rhosts lets in.</summary>
        public void Run()
        {
            StdOut = StdErr = "";
            AddErrors(ERR_REFUSED, REFUSED);
            deadline = DateTime.Now.AddMilliseconds(ScriptTimeOut);
            Socket listener = null, main = null, error = null;
            var stdout = new MemoryStream();
            var stderr = new MemoryStream();
            try
            {
                IPAddress address = Resolve(Host);
                if (address == null) { Done("Run", ERR_CONNECT); return; }
                listener = Reserved(address.AddressFamily, null);
                listener.Listen(1);
                main = Reserved(address.AddressFamily, new IPEndPoint(address, 514));
                main.Send(Encoding.UTF8.GetBytes(string.Format("{0}\0{1}\0{1}\0{2}\0",
                    ((IPEndPoint)listener.LocalEndPoint).Port, UserName, Command)));

                // The first byte is 0 when the command runs, 1 before the server's refusal text.
                var first = new byte[1];
                if (!Wait(main)) { Done("Run", ERR_TIMEOUT); return; }
                if (main.Receive(first) == 1 && first[0] != 0)
                {
                    Drain(new[] { main }, new[] { stderr });
                    StdErr = Encoding.UTF8.GetString(stderr.ToArray()).Trim();
                    AddErrors(ERR_REFUSED, StdErr == "" ? REFUSED : StdErr);
                    Done("Run", ERR_REFUSED);
                    return;
                }
                if (!Wait(listener)) { Done("Run", ERR_TIMEOUT); return; }
                error = listener.Accept();
                bool ended = Drain(new[] { main, error }, new[] { stdout, stderr });
                Done("Run", ended ? 0 : ERR_TIMEOUT);
            }
            catch (SocketException e) { Done("Run", e.SocketErrorCode == SocketError.AccessDenied ? ERR_RESERVED : ERR_CONNECT); }
            catch (TimeoutException) { Done("Run", ERR_TIMEOUT); }
            finally
            {
                StdOut = Encoding.UTF8.GetString(stdout.ToArray());
                if (LastError != ERR_REFUSED) StdErr = Encoding.UTF8.GetString(stderr.ToArray());
                foreach (var s in new[] { listener, main, error })
                    if (s != null) s.Close();
            }
        }

        /// <summary>A socket bound to a free reserved port, connected to the remote end when one is given.</summary>
        Socket Reserved(AddressFamily family, IPEndPoint remote)
        {
            for (int port = 1023; port >= 512; port--)
            {
                var s = new Socket(family, SocketType.Stream, ProtocolType.Tcp);
                try
                {
                    s.Bind(new IPEndPoint(family == AddressFamily.InterNetwork ? IPAddress.Any : IPAddress.IPv6Any, port));
                    if (remote != null)
                    {
                        var connecting = s.BeginConnect(remote, null, null);
                        if (!connecting.AsyncWaitHandle.WaitOne(Left()))
                            throw new TimeoutException();
                        s.EndConnect(connecting);
                    }
                    return s;
                }
                catch (SocketException e)
                {
                    s.Close();
                    if (e.SocketErrorCode != SocketError.AddressAlreadyInUse && e.SocketErrorCode != SocketError.AddressNotAvailable)
                        throw;
                }
                catch (TimeoutException)
                {
                    s.Close();
                    throw;
                }
            }
            throw new SocketException((int)SocketError.AccessDenied);
        }

        int Left() { return Math.Max(0, (int)(deadline - DateTime.Now).TotalMilliseconds); }

        bool Wait(Socket s) { return s.Poll(Left() * 1000, SelectMode.SelectRead); }

        /// <summary>Reads each socket into its stream until the server closes them all; false when ScriptTimeOut ends first.</summary>
        bool Drain(Socket[] sockets, MemoryStream[] into)
        {
            var buffer = new byte[4096];
            var open = new List<Socket>(sockets);
            while (open.Count > 0)
            {
                var ready = new List<Socket>(open);
                Socket.Select(ready, null, null, Left() * 1000);
                if (ready.Count == 0) return false;
                foreach (var s in ready)
                {
                    int n = s.Receive(buffer);
                    if (n == 0) open.Remove(s);
                    else into[Array.IndexOf(sockets, s)].Write(buffer, 0, n);
                }
            }
            return true;
        }
    }

    public class RShClass : RSh { }
}
