using System;

namespace gpib_Driver
{
    /// <summary>
    /// Raised by Ieee4881 when a VISA call returns an error status; Error tells which kind.
    /// </summary>
    public class InstrumentException : Exception
    {
        private InstrumentError _Error;

        public InstrumentException(InstrumentError Error, string Description)
            : base(Description)
        {
            _Error = Error;
        }

        public InstrumentError Error
        {
            get { return _Error; }
        }
    }
}
