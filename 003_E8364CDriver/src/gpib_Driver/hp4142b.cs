namespace gpib_Driver
{
    /// <summary>
    /// HP 4142B modular DC source/monitor on the GPIB. Commands (AB, CN, DV, DI, TV, TI, ...) go through Send
    /// and their readings come back through Scan.
    /// </summary>
    public class hp4142b : Ieee4882
    {
        private int _GpibAddress;

        public hp4142b(string passedAddressString, int GpibAddress)
            : base(passedAddressString)
        {
            _GpibAddress = GpibAddress;
        }

        public override string ToString()
        {
            return "HP4142B at GPIB address " + _GpibAddress.ToString();
        }
    }
}
