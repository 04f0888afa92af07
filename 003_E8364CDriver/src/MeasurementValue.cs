using System;
using System.Linq;

namespace E8364C_Driver{
  /// <summary>
  /// Provides the base class for values that have a unit of measurement (like frequency, length, time, etc.)
  /// </summary>
  public abstract class MeasurementValue{

    public MeasurementValue()
    {
    }

    /// <summary>
    /// Initializes a new measurement value, specifying its base unit (i.e. Hertz for frequency)
    /// </summary>
    /// <param name="BaseUnit"></param>
    public MeasurementValue(UnitOfMeasurement BaseUnit)
    {
      // This constructor does not set a timestamp. Only SetBaseUnit does.
      this._BaseUnit = BaseUnit;
      this._BaseValue = double.NaN;
    }

    public abstract MeasurementValue FromString(string thestring);
    
    public abstract string[] GetUnits();

    internal double _BaseValue = double.NaN;

    internal UnitOfMeasurement _BaseUnit;
    internal DateTime _TimeStamp;

    /// <summary>
    /// Gets the timestamp of this measurement value (i.e. when it was initialized)
    /// </summary>
    public DateTime TimeStamp
    {
      get { return _TimeStamp; }
    }

    /// <summary>
    /// When used by derived classes (i.e. FrequencyValue), this allows the base unit to be specified
    /// </summary>
    /// <param name="Unit"></param>
    protected void SetBaseUnit(UnitOfMeasurement Unit)
    {
      this._BaseUnit = Unit;
      // The timestamp marks construction. Later changes to the value leave it unchanged.
      this._TimeStamp = DateTime.Now;
    }

    /// <summary>
    /// Gets the unit of measurement (i.e. the base unit for this measurement value)
    /// </summary>
    public UnitOfMeasurement BaseUnit
    {
      get { return _BaseUnit; }
    }

    /// <summary>
    /// Gets and sets the value of the parent in the unit given by its symbol
    /// </summary>
    public class ValueAccessor
    {
      private MeasurementValue _Parent;

      public ValueAccessor(MeasurementValue Parent)
      {
        this._Parent = Parent;
      }

      public double this[string Symbol]
      {
        get { return _Parent.GetAs(Symbol); }
        set { _Parent.SetAs(Symbol, value); }
      }
    }

    //When the user wants to have an "As["fHz"]" syntax
    public ValueAccessor As
    {
      // Each access creates a short-lived accessor that reads and writes this instance directly.
      get { return new ValueAccessor(this); }
    }

    /// <summary>
    /// Gets the value as a string in its base units (i.e. Hertz on a frequency measurement value)
    /// </summary>
    /// <returns></returns>
    public override string ToString(){
      // With metric units this picks a prefix automatically. For example, 0.0005 becomes "500
      // uHz".
      return this.BaseUnit.ToString(this._BaseValue);
    }

    public string ToString(string UnitSymbol)
    {
      // Throws UnitConversionException for an unknown symbol.
      return this.As[UnitSymbol].ToString() + " " + UnitSymbol;
    }

    public string ToStringFormatted(string NumericFormat)
    {
      return this.BaseUnit.ToStringFormatted(this._BaseValue, NumericFormat);
    }

    public string ToStringFormatted(string NumericFormat, string UnitSymbol)
    {
      return this.BaseUnit.ToStringFormatted(this.GetAs(UnitSymbol), NumericFormat, UnitSymbol);
    }

    /// <summary>
    /// Converts this measurement to the unit specified (i.e. frequency value already containing Hertz, and Symbol = kHz, the converter for kilo is invoked)
    /// </summary>
    /// <param name="Symbol"></param>
    public double GetAs(string Symbol)
    {
      return this.BaseUnit.GetValue(this._BaseValue, Symbol);
    }

    public void SetAs(string Symbol, double V)
    {
      _BaseValue = this.BaseUnit.GetBaseValue(V, Symbol);
    }

    public static bool TryParse(string thevalue, out double value, out string symbol)
    {
      // Accepts only "number" or "number symbol" separated by exactly one space. "10  MHz" splits
      // into three parts and fails. Parsing uses the current culture. A null string throws from
      // Split.
      bool ok = false;
      value = double.NaN;
      symbol = "";

      string[] s = thevalue.Split(' ');
      if (s.Length == 1)
      {
        if (double.TryParse(s[0], out value))
        {
          // A bare number yields an empty symbol. Empty is not a registered key, so Parse later
          // rejects it.
          symbol = "";
          ok = true;
        }
      }
      else if (s.Length == 2)
      {
        if (double.TryParse(s[0], out value))
        {
          symbol = s[1];
          ok = true;
        }
      }
      return ok;
    }

    public static void DeepCopy(MeasurementValue copy, MeasurementValue original)
    {
      // The unit object is shared, not duplicated, between copy and original.
      copy._TimeStamp = original._TimeStamp;
      copy._BaseValue = original._BaseValue;
      copy._BaseUnit = original._BaseUnit;
    }
  }

  public interface IMeasurementUnits
  {
    string[] GetUnits();
  }

  /// <summary>
  /// A generic class for measurement derivation
  /// </summary>
  /// <typeparam name="Tmv"></typeparam>
  public class MeasurementValue<Tmv> : MeasurementValue, IMeasurementUnits
    where Tmv : MeasurementValue, new()
  {
    public override string[] GetUnits()
    {
      // Builds a throwaway instance on each call just to reach the unit's key list.
      Tmv testInstance = new Tmv();
      return testInstance._BaseUnit.DerivableUnitSymbols;
    }

    public static string[] DerivableUnitSymbols
    {
      get
      {
        Tmv testInstance = new Tmv();
        return testInstance._BaseUnit.DerivableUnitSymbols;
      }
    }

    public static string BaseUnitSymbol
    {
      get
      {
        Tmv test = new Tmv();
        return test.BaseUnit.BaseUnitSymbol;
      }
    }

    public static Tmv Clone(Tmv original)
    {
      Tmv Result = new Tmv();
      // The timestamp is carried over from the original, and the unit object is shared.
      Result._TimeStamp = original._TimeStamp;
      Result._BaseValue = original._BaseValue;
      Result._BaseUnit = original._BaseUnit;
      return Result;
    }

    /// <summary>
    /// Parses a measurement that contains a string value and unit symbols
    /// </summary>
    /// <param name="thestring"></param>
    public static Tmv Parse(string thestring, out string Symbol)
    {
      double value = double.NaN;
      Symbol = "";
      Tmv result = new Tmv();

      // A malformed string and an unknown symbol both end in UnitConversionException. For a
      // malformed string the message names the symbol as empty.
      if (MeasurementValue.TryParse(thestring, out value, out Symbol))
      {
        result = new Tmv();
        if (result._BaseUnit.DerivableUnitSymbols.Contains(Symbol))
        {
          result.As[Symbol] = value;
        }
        else
        {
          throw new UnitOfMeasurement.UnitConversionException(result._BaseUnit, Symbol);  
        }
      }
      else
      {
        throw new UnitOfMeasurement.UnitConversionException(result._BaseUnit, Symbol);
      }
      return result;
    }

    /// <summary>
    /// Parses a measurement string such as "100 MHz"
    /// </summary>
    /// <param name="thestring"></param>
    /// <returns></returns>
    public static Tmv Parse(string thestring)
    {
      string Symbol;
      return Parse(thestring, out Symbol);
    }

    /// <summary>
    /// Parses a measurement string without throwing on an unknown unit
    /// </summary>
    /// <param name="thestring"></param>
    /// <param name="theobject"></param>
    /// <returns></returns>
    public static bool TryParse(string thestring, out Tmv theobject, out string Symbol)
    {
      try
      {
        theobject = Parse(thestring, out Symbol);
        // Only UnitConversionException is caught. A null input still throws.
        return theobject != null;
      }
      catch (UnitOfMeasurement.UnitConversionException)
      {
        // On failure the out value is a fresh instance holding NaN, not null.
        theobject = new Tmv();
        Symbol = "";
        return false;
      }
    }
    public static bool TryParse(string thestring, out Tmv theobject)
    {
      string Symbol;
      return TryParse(thestring, out theobject, out Symbol);
    }

    /// <summary>
    /// Returns the average of an array of measurement values
    /// </summary>
    /// <param name="Values"></param>
    /// <returns></returns>
    public static Tmv Average(Tmv[] Values)
    {
      // An empty array returns default(Tmv), which is null for these reference types. Any NaN
      // element makes the average NaN.
      if (Values.Count() == 0) { return default(Tmv); }
      double total = 0.0;
      for (int i = 0; i < Values.Count<Tmv>(); i++)
      {
        total += Values[i]._BaseValue;
      }
      // The result gets a new timestamp rather than any input's.
      Tmv Result = new Tmv();
      Result._BaseValue = total / Values.Count<Tmv>();
 
      return Result;
    }
    public static Tmv Max(Tmv[] Values)
    {
      //Find Max
      if (Values.Count() == 0) { return default(Tmv); }
      // Returns one of the input instances, not a copy. A NaN element never replaces the current
      // pick unless it is first.
      Tmv Max = Values[0];
      foreach (Tmv t in Values)
      {
        if (Max._BaseValue < t._BaseValue) { Max = t; }
      }

      return Max;
    }
    public static Tmv Min(Tmv[] Values)
    {
      //Find Min
      if (Values.Count() == 0) { return default(Tmv); }
      Tmv Min = Values[0];
      foreach (Tmv t in Values)
      {
        if (Min._BaseValue > t._BaseValue) { Min = t; }
      }

      return Min;
    }
    /// <summary>
    /// 26 or more values use the sample standard deviation, and 25 or fewer use the range method.
    /// An empty array throws NullReferenceException when the range method reads Max.
    /// </summary>
    public static Tmv TypeA_Uncertainty(Tmv[] Values)
    {
      //If the population is large
      if (Values.Count<Tmv>() > 25) { return StandardDeviation(Values); }

      return StandardDeviation_UsingASTMMethodForSmallPopulations(Values); 
    }

    /// <summary>
    /// Estimates the standard deviation of a small population from its range (ASTM method)
    /// </summary>
    /// <param name="Values"></param>
    /// <returns></returns>
    private static Tmv StandardDeviation_UsingASTMMethodForSmallPopulations(Tmv[] Values)
    {
      // Indexed by the value count, so its 26 entries cover counts up to 25, which is the limit
      // TypeA_Uncertainty sends here.
      double[] ASTMd2 = { 0.0, 0.0, 1.128, 1.693, 2.059, 2.326,
                         2.534, 2.704, 2.847, 2.97, 3.078, 3.173,
                         3.258, 3.336, 3.407, 3.472, 3.532, 3.588,
                         3.640, 3.689, 3.735, 3.778, 3.819, 3.858,
                         3.895, 3.931   };

      // Max and Min return existing elements. Only their base values are read here.
      Tmv Max = MeasurementValue<Tmv>.Max(Values);
      Tmv Min = MeasurementValue<Tmv>.Min(Values);
      Tmv result = new Tmv();

      
      //Get the range

      double range = Max._BaseValue - Min._BaseValue;

      //Divide the range by the factor for the population size, indexed by the size

      result._BaseValue = Values.Count() > 1 ? range / ASTMd2[Values.Count()] : double.NaN;
      return result;
    }

    /// <summary>
    /// Returns the Standard Deviation of the stored double values in an array
    /// </summary>
    /// <param name="Values"></param>
    /// <returns></returns>
    public static Tmv StandardDeviation(Tmv[] Values)
    {

      // For an empty array Mean is null. It is never dereferenced because the loop does not run,
      // and the result is NaN.
      Tmv Mean = MeasurementValue<Tmv>.Average(Values);
      Tmv Result = new Tmv();
      double d;
      double squaredTotal = 0.0;

      foreach (Tmv t in Values)
      {
        //Get the deviation
        d = t._BaseValue - Mean._BaseValue;
        //Get the squared deviation
        squaredTotal += (d * d);
      }

      // Divides by n - 1. For values 1 Hz and 3 Hz: the mean is 2, the squared deviations sum to
      // 2, and 2 / 1 gives 2, so the result is sqrt(2) ≈ 1.414 Hz.
      if (Values.Count<Tmv>() > 1)
      {
        //Get the variance
        squaredTotal /= (Values.Count<Tmv>() - 1);
        Result._BaseValue = Math.Sqrt(squaredTotal);
      }
      else
      {
        Result._BaseValue = double.NaN;
      }      
      return Result;
    }

    public override MeasurementValue FromString(string thestring)
    {
      return MeasurementValue<Tmv>.Parse(thestring);
    }
  }
}
