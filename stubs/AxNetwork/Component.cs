// Small working replacement of the outside AxNetwork network component, which can't be had:
// written from its callers in this repository. This file holds what every component shares.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace AxNetwork
{
    public class Component
    {
        /// <summary>Set by protocol members that this replacement doesn't do yet.</summary>
        public const int ERR_NOT_YET = 1;

        readonly Dictionary<int, string> errors = new Dictionary<int, string>
        {
            { 0, "Success" },
            { ERR_NOT_YET, "This function is not there yet in this replacement" },
        };

        public string Version { get { return "1.0"; } }
        public string Build { get { return "1.0.0"; } }
        public string Module { get { return "AxNetwork." + ModuleName + " (replacement)"; } }
        public string LicenseStatus { get { return "No license registered"; } }
        public string LicenseKey { get { return ""; } }
        public string LogFile { get; set; }
        public int LastError { get; protected set; }

        protected virtual string ModuleName { get { return GetType().Name.EndsWith("Class") ? GetType().BaseType.Name : GetType().Name; } }

        /// <summary>Adds the text of each code that a component sets.</summary>
        protected void AddErrors(params object[] codesAndTexts)
        {
            for (int i = 0; i + 1 < codesAndTexts.Length; i += 2)
                errors[(int)codesAndTexts[i]] = (string)codesAndTexts[i + 1];
        }

        public string GetErrorDescription(int code)
        {
            string text;
            return errors.TryGetValue(code, out text) ? text : "Unknown error " + code;
        }

        public virtual void Clear()
        {
            LastError = 0;
        }

        public void Sleep(int ms)
        {
            Thread.Sleep(ms);
        }

        /// <summary>The host's address, IPv4 where it has one (only IPv4 when ipv4Only), or null when
        /// the name doesn't resolve.</summary>
        protected static IPAddress Resolve(string host, bool ipv4Only = false)
        {
            try
            {
                return System.Net.Dns.GetHostAddresses(host).OrderBy(a => a.AddressFamily != AddressFamily.InterNetwork)
                    .FirstOrDefault(a => !ipv4Only || a.AddressFamily == AddressFamily.InterNetwork);
            }
            catch (SocketException) { return null; }
            catch (ArgumentException) { return null; }
        }

        /// <summary>Sets LastError and appends the call and its result to LogFile when it is set.</summary>
        protected void Done(string call, int error)
        {
            LastError = error;
            if (string.IsNullOrEmpty(LogFile))
                return;
            try
            {
                File.AppendAllText(LogFile, string.Format("{0:yyyy-MM-dd HH:mm:ss} {1}.{2}: {3} ({4}){5}",
                    DateTime.Now, ModuleName, call, error, GetErrorDescription(error), Environment.NewLine));
            }
            catch (IOException) { }
            catch (UnauthorizedAccessException) { }
        }

        /// <summary>A protocol member that isn't there yet: a nonzero LastError, no pretended result.</summary>
        protected T NotYet<T>(string call, T none)
        {
            Done(call, ERR_NOT_YET);
            return none;
        }

        protected void NotYet(string call)
        {
            Done(call, ERR_NOT_YET);
        }
    }
}
