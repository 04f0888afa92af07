using System;
using System.Text;

namespace gpib_Driver
{
    /// <summary>
    /// The IEEE 488 interface controls the instrument communications interface through a universal language.
    /// </summary>
    public abstract class Ieee4881
    {
        private static int _SharedTimeout;
        public abstract void Rst();
        public abstract override string ToString();
        private string _Address = "";
        private int _Error = 0;
        private int _Session = 0;
        private int _Resource = 0;
        private int _Timeout = 50000;
        
        /// <summary>
        /// The GPIB address can be specified using the constructor of this class. GPIB addresses consist of
        /// two parts, the Board Address and the Device Address
        /// </summary>
        /// <param name="passedAddressString"></param>
        public Ieee4881(string passedAddressString)
        {
            Address = passedAddressString;
        }
        
        /// <summary>
        /// Queries for a string of bytes. the total number of bytes must be determined before sending the command.
        /// </summary>
        public byte[] QueryBytes(string Command, int totalBytes)
        {
            // Each call opens a fresh session and closes it before returning. A session left open
            // by an earlier call that threw is closed first here.
            if (Session != 0) Close();

            // Commands must end in a newline. A command already ending in \n is not given a second
            // one.
            if (!Command.EndsWith("\n")) Command += "\n";

            Open();
            Error = Visa32.viPrintf(this.Session, Command);
            CheckForErrors();
            int returnCount; 
            byte[] tempBuffer = new byte[totalBytes];                       
            Error = Visa32.viRead(Session, tempBuffer, totalBytes, out returnCount);           
            // Only the bytes actually read are returned, so a short reply gives a short array. A
            // reply longer than totalBytes is cut at totalBytes.
            byte[] result = new byte[returnCount];
            System.Array.Copy(tempBuffer, result, returnCount);
            CheckForErrors();
            Close();
            return (result);
        }
        
        protected string Address
        {
            get { return _Address; }
            set { _Address = value; }
        }
        protected int Error
        {
            get { return _Error; }
            set { _Error = value; }
        }
        protected int Session
        {
            get { return _Session; }
            set { _Session = value; }
        }
        protected int Resource
        {
            get { return _Resource; }
            set { _Resource = value; }
        }
        /// <summary>
        /// Gets or sets the communication timeout.
        /// </summary>
        public int Timeout
        {
            get { return _Timeout; }
            set { _Timeout = value; }
        }

        /// <summary>
        /// Gets the string associated with the HP VISA ERROR code.
        /// </summary>
        protected string GetErrorDescription()
        {
            StringBuilder description = new StringBuilder(256);
            Visa32.viStatusDesc(Session, Error, description);
            return description.ToString();
        }
        /// <summary>
        /// Opens the session.
        /// </summary>
        protected void Open()
        {
            // A nonzero Session marks the open state, so calling Open twice does nothing the
            // second time.
            if (Session != 0) return;

            Error = Visa32.viOpenDefaultRM(out _Resource);
            CheckForErrors();

            // Timeout (50000 by default) is used as the open timeout. The next line also sets it
            // as the I/O timeout of the session.
            Error = Visa32.viOpen(Resource, Address, 0, Timeout, out _Session);
            CheckForErrors();
            Visa32.viSetAttribute(Session, Attribute.TMO_VALUE, Timeout);
        }
        /// <summary>
        /// Closes the session.
        /// </summary>
        protected void Close()
        {
            if (Session == 0) return;
            Error = Visa32.viClose(Session);
            CheckForErrors();
            Error = Visa32.viClose(Resource);
            CheckForErrors();
            // Resetting Session to 0 lets the next Open create a new session instead of returning
            // early.
            Session = 0;
        }
        /// <summary>
        /// Sends a command to the instrument
        /// </summary>
        public void Send(string Command)
        {
            if (Session != 0) Close();

            if (!Command.EndsWith("\n")) Command += "\n";

            Open();
            Error = Visa32.viPrintf(this.Session, Command);
            CheckForErrors();
            Close();
        }
        /// <summary>
        /// Sends a hex command to the instrument
        /// </summary>
        public void SendHex(byte[] buffer, int count)
        {
            int returnCount = 0;
            if (Session != 0) Close();
            Open();
            Error = Visa32.viWrite(Session, buffer, count, out returnCount);
            CheckForErrors();
            //send buffer
            Error = count - returnCount;
            CheckForErrors();
            Close();
            
        }
        /// <summary>
        /// Reads and returns a response string from the instrument.
        /// </summary>
        public string Scan()
        {
            if (Session != 0) Close();

            Open();
            StringBuilder result = new StringBuilder(1024);
            // %t reads up to the termination character into a 1024-character buffer.
            Error = Visa32.viScanf(Session, "%t", result);
            CheckForErrors();
            Close();

            return result.ToString();
        }
        /// <summary>
        /// Queries for a result other than a single int and returns a result as a string.
        /// </summary>
        public string Query(string Command)
        {
            if (Session != 0) Close();

            if (!Command.EndsWith("\n")) Command += "\n";
            
            Open();
            Error = Visa32.viPrintf(this.Session, Command);
            CheckForErrors();
            
            // The reply buffer holds 1024 * 100 = 102400 characters. Use the sized overload for
            // larger replies.
            StringBuilder result = new StringBuilder(1024 * 100);
            Error = Visa32.viScanf(Session, "%t", result);
            CheckForErrors();

            Close();

            return result.ToString();
        }
        /// <summary>
        /// Queries for a result with unusually large data, and requiring a larger buffer.
        /// </summary>
        public string Query(string Command, int stringSize)
        {
            if (Session != 0) Close();

            if (!Command.EndsWith("\n")) Command += "\n";

            Open();
            Error = Visa32.viPrintf(this.Session, Command);
            CheckForErrors();

            StringBuilder result = new StringBuilder(stringSize);
            // The caller picks the buffer size, and that size is also passed to the read as its
            // limit.
            Error = Visa32.viScanf(Session, "%#t", ref stringSize, result);
            CheckForErrors();

            Close();

            return result.ToString();
        }
        /// <summary>
        /// Queries for a string of bytes.
        /// </summary>
        public byte[] QueryBytes(string Command)
        {
            if (Session != 0) Close();

            if (!Command.EndsWith("\n")) Command += "\n";

            Open();
            // Replies are capped at 1024 bytes. Use the overload with totalBytes for longer ones.
            int totalBytes = 1024;
            Error = Visa32.viPrintf(this.Session, Command);
            CheckForErrors();
            int returnCount;
            byte[] tempBuffer = new byte[totalBytes];
            Error = Visa32.viRead(Session, tempBuffer, totalBytes, out returnCount);
            byte[] result = new byte[returnCount];
            System.Array.Copy(tempBuffer, result, returnCount);
            CheckForErrors();
            Close();
            return (result);
        }
        
        /// <summary>
        /// Queries for a single numerical value and returns as a Double.
        /// </summary>
        public double NumericQuery(string Command)
        {
            // The instrument replies with a dot as the decimal mark whatever the machine's culture.
            // A non-numeric reply throws FormatException.
            return System.Convert.ToDouble(Query(Command), System.Globalization.CultureInfo.InvariantCulture);
        }
        /// <summary>
        /// Clears the instrument event registers and error queue.
        /// </summary>
        public void Clear()
        {
            if (Session != 0) Close();
            Open();
            Error = Visa32.viClear(Session);
            CheckForErrors();
            Close();
        }
        /// <summary>
        /// Restores front and rear panel controls.
        /// </summary>
        public void GoToLocal()
        {
            if (Session != 0) Close();
            Open();
            Error = Visa32.viGpibControlREN(Session, 6);
            CheckForErrors();
            Close();
        }
        /// <summary>
        /// Reads the value of the status byte. Useful when the SRQ is high.
        /// </summary>
        public int ReadSTB()
        {
            if (Session != 0) Close();
            Open();
            short result = 0;
            // The status byte arrives as a short and is widened to int on return.
            Error = Visa32.viReadSTB(Session, ref result);
            CheckForErrors();
            Close();
            return result;
        }
        private void CheckForErrors()
        {
            // The VISA timeout status is reported as a session timeout, its own error kind, so
            // callers can tell it apart from other failures.
            if (Error == Visa32.VI_ERROR_TMO)
                throw new InstrumentException(InstrumentError.SessionTimedOut, GetErrorDescription());
            // The code counts the resource-not-found status as success and clears Error before the
            // negative check below.
            if (Error == Visa32.VI_ERROR_RSRC_NFOUND) Error = 0;
            // VISA reports failures as negative status codes. Zero and positive completion or
            // warning codes pass without an exception.
            if (Error < 0)
                throw new InstrumentException(InstrumentError.UnknownError, GetErrorDescription());
        }
        public bool checkInstConnection(string address)
        {
            int numOfInstr;
            StringBuilder instDesc = new StringBuilder(256);
            Error = Visa32.viFindRsrc(Session, address, out _Session, out numOfInstr, instDesc);
            // An instrument counts as present when the returned descriptor is longer than four
            // characters.
            return instDesc.Length > 4;
        }
        /// <summary>
        /// This value is shared by all instances and is separate from the per-instance Timeout that
        /// Open uses.
        /// </summary>
        public static int timeout
        {
            get
            {
                return _SharedTimeout;
            }
            set
            {
                _SharedTimeout = value;
            }
        }
    }
}
