/*
 * Two tests drive the bias supply library with the HP 4142B selected: one sets Output1 through
 * SetPortConfig and Output2 through SetCurrentLimit alone, then reads both limits back through the
 * same ref variables; the other sets 1.5 V on an enabled Output1 and reads it back while the
 * thread culture is de-DE.
 */
using Xunit;

// The bias supply library as PNA Grabber uses it, with the HP 4142B selected; limits are given and read back in mA.
public class BiasSupplyTests
{
    [Fact]
    public void TheHP4142BReadsBackTheCurrentLimitsInMilliamperes()
    {
        U2722Alib.U2722A Supply = new U2722Alib.U2722A("HP4142B", true);
        Supply.SetPortConfig("Output1", 1, 1, 0, 0, 5, 20);
        Supply.SetCurrentLimit("Output2", 30);
        int VNPLC = 0, CNPLC = 0;
        string VRange = "", CRange = "";
        double VLimit = 0, CLimit = 0;
        Supply.Get_Configure("Output1", ref VNPLC, ref CNPLC, ref VRange, ref CRange, ref VLimit, ref CLimit);
        // The third argument of Assert.Equal is a precision in decimal places, so the 20 passed
        // last to SetPortConfig must come back to nine places.
        Assert.Equal(20, CLimit, 9);
        Supply.Get_Configure("Output2", ref VNPLC, ref CNPLC, ref VRange, ref CRange, ref VLimit, ref CLimit);
        Assert.Equal(30, CLimit, 9);
    }

    [Fact]
    public void TheHP4142BReadingsParseOnAMachineWithACommaDecimalMark()
    {
        // The instrument replies 1.500000E+000 whatever the machine's culture.
        System.Globalization.CultureInfo Before = System.Threading.Thread.CurrentThread.CurrentCulture;
        System.Threading.Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo("de-DE");
        try
        {
            U2722Alib.U2722A Supply = new U2722Alib.U2722A("HP4142B", true);
            Supply.SetPortConfig("Output1", 1, 1, 0, 0, 5, 20);
            Supply.Enable_port("Output1", true);
            Supply.Set_voltage("Output1", 1.5);
            double Voltage = 0;
            Supply.ReadVoltage("Output1", ref Voltage);
            Assert.Equal(1.5, Voltage, 9);
        }
        finally
        {
            // Restoring the culture keeps later tests on the same thread from running under de-DE.
            System.Threading.Thread.CurrentThread.CurrentCulture = Before;
        }
    }
}
