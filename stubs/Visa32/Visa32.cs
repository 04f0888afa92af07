// Stand-in for the VISA library calls the GPIB driver makes. There is no instrument bus here: each resource string
// opens a simulated instrument (SimulatedInstruments.cs) kept for the life of the process, so settings persist
// between sessions as they would in the real instrument.
using System;
using System.Collections.Generic;
using System.Text;
using System.Text.RegularExpressions;

namespace gpib_Driver
{
    public enum Attribute
    {
        TMO_VALUE = 0x3FFF001A
    }

    public static class Visa32
    {
        public const int VI_SUCCESS = 0;
        public const int VI_ERROR_INV_OBJECT = -1073807346;
        public const int VI_ERROR_RSRC_NFOUND = -1073807343;
        public const int VI_ERROR_INV_RSRC_NAME = -1073807342;
        public const int VI_ERROR_TMO = -1073807339;
        public const int VI_ERROR_NSUP_ATTR = -1073807341;

        private class Session
        {
            public string Resource;
            public SimulatedInstrument Instrument;
            public int Timeout = 2000;
        }

        private static readonly object Lock = new object();
        private static readonly Dictionary<int, Session> Sessions = new Dictionary<int, Session>();
        private static readonly Dictionary<string, SimulatedInstrument> Instruments = new Dictionary<string, SimulatedInstrument>(StringComparer.OrdinalIgnoreCase);
        private static int NextHandle = 1;
        private static readonly Regex ResourcePattern = new Regex(@"^(GPIB(\d*)::(\d+)(::\d+)?::INSTR|TCPIP\d*::[^:]+::.+|USB\d*::.+::INSTR)$", RegexOptions.IgnoreCase);

        /// <summary>
        /// The HP 4142B answers at this GPIB primary address; every other address holds the PNA. The environment
        /// variable VISA_STANDIN_4142B_ADDRESS moves it.
        /// </summary>
        private static string HP4142BAddress
        {
            get
            {
                string a = Environment.GetEnvironmentVariable("VISA_STANDIN_4142B_ADDRESS");
                return string.IsNullOrEmpty(a) ? "23" : a.Trim();
            }
        }

        private static int NewHandle(Session s)
        {
            int h = NextHandle++;
            Sessions[h] = s;
            return h;
        }

        private static Session Get(int vi)
        {
            Session s;
            Sessions.TryGetValue(vi, out s);
            return s;
        }

        public static int viOpenDefaultRM(out int sesn)
        {
            lock (Lock)
            {
                sesn = NewHandle(new Session { Resource = "" });
                return VI_SUCCESS;
            }
        }

        public static int viOpen(int sesn, string viDesc, int mode, int timeout, out int vi)
        {
            lock (Lock)
            {
                vi = 0;
                if (Get(sesn) == null) return VI_ERROR_INV_OBJECT;
                string desc = (viDesc ?? "").Trim();
                Match m = ResourcePattern.Match(desc);
                if (!m.Success) return VI_ERROR_INV_RSRC_NAME;
                SimulatedInstrument inst;
                // Any well-formed descriptor gets an instrument in this stub, unlike real VISA,
                // which returns VI_ERROR_RSRC_NFOUND when nothing answers at that address.
                if (!Instruments.TryGetValue(desc, out inst))
                {
                    if (m.Groups[3].Success && m.Groups[3].Value == HP4142BAddress)
                        inst = new SimulatedHP4142B();
                    else
                        inst = new SimulatedPNA();
                    Instruments[desc] = inst;
                }
                vi = NewHandle(new Session { Resource = desc, Instrument = inst, Timeout = timeout });
                return VI_SUCCESS;
            }
        }

        public static int viSetAttribute(int vi, Attribute attrName, int attrValue)
        {
            lock (Lock)
            {
                Session s = Get(vi);
                if (s == null) return VI_ERROR_INV_OBJECT;
                // Only the timeout attribute is accepted here, while real VISA supports many other
                // attributes.
                if (attrName != Attribute.TMO_VALUE) return VI_ERROR_NSUP_ATTR;
                // The stored timeout is never waited on in this stub: a read with no reply returns
                // VI_ERROR_TMO at once.
                s.Timeout = attrValue;
                return VI_SUCCESS;
            }
        }

        public static int viClose(int vi)
        {
            lock (Lock)
            {
                // Closing the resource manager session removes only that handle here, while real
                // VISA also closes every session opened through it.
                return Sessions.Remove(vi) ? VI_SUCCESS : VI_ERROR_INV_OBJECT;
            }
        }

        public static int viPrintf(int vi, string writeFmt)
        {
            lock (Lock)
            {
                Session s = Get(vi);
                if (s == null || s.Instrument == null) return VI_ERROR_INV_OBJECT;
                s.Instrument.Write(writeFmt);
                return VI_SUCCESS;
            }
        }

        public static int viWrite(int vi, byte[] buffer, int count, out int retCount)
        {
            lock (Lock)
            {
                retCount = 0;
                Session s = Get(vi);
                if (s == null || s.Instrument == null) return VI_ERROR_INV_OBJECT;
                s.Instrument.Write(Encoding.ASCII.GetString(buffer, 0, count));
                retCount = count;
                return VI_SUCCESS;
            }
        }

        public static int viRead(int vi, byte[] buffer, int count, out int retCount)
        {
            lock (Lock)
            {
                retCount = 0;
                Session s = Get(vi);
                if (s == null || s.Instrument == null) return VI_ERROR_INV_OBJECT;
                string reply = s.Instrument.Read();
                if (reply == null) return VI_ERROR_TMO;
                byte[] bytes = Encoding.ASCII.GetBytes(reply + "\n");
                // Reply bytes beyond count are dropped here, whereas real VISA keeps them for the
                // next viRead.
                retCount = Math.Min(count, bytes.Length);
                Array.Copy(bytes, buffer, retCount);
                return VI_SUCCESS;
            }
        }

        /// <summary>
        /// "%t" reads one reply up to the terminator into the buffer.
        /// </summary>
        public static int viScanf(int vi, string readFmt, StringBuilder arg)
        {
            int size = arg.Capacity;
            return Scan(vi, readFmt, size, arg);
        }

        /// <summary>
        /// "%#t" reads at most size characters of one reply; size returns the count read.
        /// </summary>
        public static int viScanf(int vi, string readFmt, ref int size, StringBuilder arg)
        {
            int n = size;
            int rc = Scan(vi, readFmt, n, arg);
            size = arg.Length;
            return rc;
        }

        private static int Scan(int vi, string readFmt, int size, StringBuilder arg)
        {
            lock (Lock)
            {
                Session s = Get(vi);
                if (s == null || s.Instrument == null) return VI_ERROR_INV_OBJECT;
                string reply = s.Instrument.Read();
                if (reply == null) return VI_ERROR_TMO;
                // A plain "%t" is limited by the default formatted-I/O buffer, as a real library would do.
                int limit = readFmt.Contains("#") ? size : Math.Min(size, 1024 * 100);
                arg.Length = 0;
                arg.Append(reply.Length > limit ? reply.Substring(0, limit) : reply);
                return VI_SUCCESS;
            }
        }

        public static int viStatusDesc(int vi, int status, StringBuilder desc)
        {
            string text;
            switch (status)
            {
                case VI_SUCCESS: text = "VI_SUCCESS: Operation completed successfully."; break;
                case VI_ERROR_INV_OBJECT: text = "VI_ERROR_INV_OBJECT: The given session or object reference is invalid."; break;
                case VI_ERROR_RSRC_NFOUND: text = "VI_ERROR_RSRC_NFOUND: Insufficient location information or resource not present."; break;
                case VI_ERROR_INV_RSRC_NAME: text = "VI_ERROR_INV_RSRC_NAME: Invalid resource reference specified. Parsing error."; break;
                case VI_ERROR_TMO: text = "VI_ERROR_TMO: Timeout expired before operation completed."; break;
                case VI_ERROR_NSUP_ATTR: text = "VI_ERROR_NSUP_ATTR: The specified attribute is not defined by the resource."; break;
                default: text = "VISA status " + status.ToString(); break;
            }
            desc.Length = 0;
            desc.Append(text);
            return VI_SUCCESS;
        }

        public static int viClear(int vi)
        {
            lock (Lock)
            {
                Session s = Get(vi);
                if (s == null || s.Instrument == null) return VI_ERROR_INV_OBJECT;
                s.Instrument.Clear();
                return VI_SUCCESS;
            }
        }

        public static int viGpibControlREN(int vi, short mode)
        {
            lock (Lock)
            {
                Session s = Get(vi);
                // The mode is ignored and nothing is sent on a bus, unlike real VISA, which drives
                // the GPIB remote enable line.
                return (s == null || s.Instrument == null) ? VI_ERROR_INV_OBJECT : VI_SUCCESS;
            }
        }

        public static int viReadSTB(int vi, ref short status)
        {
            lock (Lock)
            {
                Session s = Get(vi);
                if (s == null || s.Instrument == null) return VI_ERROR_INV_OBJECT;
                status = s.Instrument.StatusByte;
                return VI_SUCCESS;
            }
        }

        /// <summary>
        /// Finds a resource matching expr; the first match's descriptor goes to desc (empty when none).
        /// </summary>
        public static int viFindRsrc(int sesn, string expr, out int findList, out int retcnt, StringBuilder desc)
        {
            findList = 0;
            retcnt = 0;
            desc.Length = 0;
            string e = (expr ?? "").Trim();
            // Real viFindRsrc matches expr as a pattern against the resources present and returns
            // a find list; this stub only echoes a well-formed descriptor, and findList stays 0.
            if (ResourcePattern.IsMatch(e))
            {
                retcnt = 1;
                desc.Append(e);
                return VI_SUCCESS;
            }
            return VI_ERROR_RSRC_NFOUND;
        }
    }
}
