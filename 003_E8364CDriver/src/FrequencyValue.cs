/*
 * Holds one frequency as a hertz base value and reads or writes it in any metric prefix. Each
 * constructor sets Hertz as the base unit first, which also stamps the time, because As needs that
 * unit to convert. The parameterless one leaves the value NaN. Every prefix property reaches the
 * same base value through As, so setting one changes them all.
 */
namespace E8364C_Driver{
  /// <summary>
  /// Represents a value of frequency. It has a base unit of hertz (Hz) and supports SI prefixes (Mega, micro, nano, etc.)
  /// </summary>
  public class FrequencyValue : MeasurementValue<FrequencyValue>{

    public FrequencyValue(){
      SetBaseUnit(new Hertz());
    }

    public FrequencyValue(double InitialBaseValue)
    {
      SetBaseUnit(new Hertz());
      this.As[BaseUnit.BaseUnitSymbol] = InitialBaseValue;
    }
    public FrequencyValue(double InitialValue, string UnitSymbol)
    {
      SetBaseUnit(new Hertz());
      // An unknown symbol throws UnitConversionException.
      this.As[UnitSymbol] = InitialValue;
    }
    
    public double fHz { get { return As[Hertz.femto]; } set { As[Hertz.femto] = value; } }
    public double pHz { get { return As[Hertz.pico]; } set { As[Hertz.pico] = value; } }
    public double nHz { get { return As[Hertz.nano]; } set { As[Hertz.nano] = value; } }
    public double uHz { get { return As[Hertz.micro]; } set { As[Hertz.micro] = value; } }
    public double mHz { get { return As[Hertz.milli]; } set { As[Hertz.milli] = value; } }
    public double Hz { get { return As[Hertz.Base]; } set { As[Hertz.Base] = value; } }
    public double kHz { get { return As[Hertz.kilo]; } set { As[Hertz.kilo] = value; } }
    public double KHz { get { return As[Hertz.Kilo]; } set { As[Hertz.Kilo] = value; } }
    /// <summary>
    /// Example: MHz = 2 stores 2 / 0.000001 = 2,000,000 Hz.
    /// </summary>
    public double MHz { get { return As[Hertz.Mega]; } set { As[Hertz.Mega] = value; } }
    public double GHz { get { return As[Hertz.Giga]; } set { As[Hertz.Giga] = value; } }
    public double THz { get { return As[Hertz.Tera]; } set { As[Hertz.Tera] = value; } }

  }
}
