using E8364C_Driver;
using gpib_Driver;
using Xunit;

public class ErrorMappingTests
{
    [Fact]
    public void QueryWithNoReplyTimesOut()
    {
        // "*CLS" gets no answer, so the read runs into the VISA timeout.
        E8364X pna = new E8364X("GPIB0::16::INSTR", "");
        InstrumentException e = Assert.Throws<InstrumentException>(() => pna.ExecutePNAQuery("*CLS"));
        Assert.Equal(gpib_Driver.InstrumentError.SessionTimedOut, e.Error);
        // The failed read leaves no stale reply behind: the next query gets its own answer.
        Assert.Equal("201", pna.ExecutePNAQuery("SENS1:SWE:POIN?"));
    }

    [Fact]
    public void BadResourceNameIsAnUnknownError()
    {
        E8364X pna = new E8364X("not a resource", "");
        InstrumentException e = Assert.Throws<InstrumentException>(() => pna.ExecutePNACommand("*RST"));
        Assert.Equal(gpib_Driver.InstrumentError.UnknownError, e.Error);
        Assert.Contains("INV_RSRC_NAME", e.Message);
    }

    [Fact]
    public void NumericRepliesParseOnAMachineWithACommaDecimalMark()
    {
        System.Globalization.CultureInfo Before = System.Threading.Thread.CurrentThread.CurrentCulture;
        System.Threading.Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo("de-DE");
        try
        {
            // The analyser replies 1.000000E+007 for its 10 MHz start frequency.
            Assert.Equal(10e6, new E8364X("GPIB0::16::INSTR", "").NumericQuery("SENS1:FREQ:STAR?"));
        }
        finally
        {
            System.Threading.Thread.CurrentThread.CurrentCulture = Before;
        }
    }

    [Fact]
    public void FormattedValueIsConvertedToTheAskedUnit()
    {
        Assert.Equal("100.00 MHz", new FrequencyValue(100e6).ToStringFormatted("F2", "MHz"));
    }
}
