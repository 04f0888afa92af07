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
    public void FormattedValueIsConvertedToTheAskedUnit()
    {
        Assert.Equal("100.00 MHz", new FrequencyValue(100e6).ToStringFormatted("F2", "MHz"));
    }
}
