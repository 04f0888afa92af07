namespace gpib_Driver
{
    /// <summary>
    /// The IEEE 488.2 layer: the common commands every 488.2 instrument answers, over the 488.1 transport.
    /// </summary>
    public abstract class Ieee4882 : Ieee4881
    {
        public Ieee4882(string passedAddressString)
            : base(passedAddressString)
        {
        }

        /// <summary>
        /// Gets the identification string of the instrument (*IDN?).
        /// </summary>
        public string Idn
        {
            get { return Query("*IDN?").Trim(); }
        }

        /// <summary>
        /// Resets the instrument (*RST).
        /// </summary>
        public override void Rst()
        {
            Send("*RST");
        }
    }
}
