using System;
using System.Collections.Generic;
using System.Linq;

namespace E8364C_Driver {
    /// <summary>
    /// This is a base class for a unit of measure (for example hertz)
    /// </summary>
    public class UnitOfMeasurement {

        private string _BaseUnitSymbol; //for example Hz
        private bool IsMetric = false;
        /// <summary>
        /// The key is the full unit symbol such as "MHz", and the value is the conversion for that
        /// prefix.
        /// </summary>
        private UnitConverterList Converters = new UnitConverterList();

        /// <summary>
        /// Private class for holding unit converters, can be used like a dictionary
        /// </summary>
        private class UnitConverterList {
            public Conversion this[string DerivableUnit] {
                get {
                    return this.ConverterList[DerivableUnit];
                }
                set {
                    // Setting an existing key overwrites it. AddConversionList relies on this when
                    // unity replaces the plain "_" entry added in the constructor.
                    this.ConverterList[DerivableUnit] = value;
                }
            }

            public Dictionary<string, Conversion> ConverterList = new Dictionary<string, Conversion>();
        }

        private string[] GetDerivableUnitSymbols() {
            // Key order follows the Dictionary and is not guaranteed to match insertion order.
            string[] Result = new string[Converters.ConverterList.Keys.Count];
            Converters.ConverterList.Keys.CopyTo(Result, 0);
            return Result;
        }

        /// <summary>
        /// Gets the base unit symbol (i.e. hertz = Hz)
        /// </summary>
        public string BaseUnitSymbol {
            get { return _BaseUnitSymbol; }
        }

        /// <summary>
        /// A single conversion class that perfoms a conversion via a method
        /// </summary>
        public class Conversion {
            private string _Symbol = "";

            private Conversion() {
            }
            /// <summary>
            /// Initializes a conversion with its symbol, where a trailing "_" stands for the base unit symbol
            /// </summary>
            /// <param name="Symbol"></param>
            public Conversion(string Symbol) {
                this._Symbol = Symbol;
            }

            public override string ToString() {
                return this._Symbol;
            }
            public virtual string ToString(string BaseUnitSymbol) {
                // A trailing "_" marks where the base symbol goes. With base "Hz", "M_" becomes
                // "MHz" and "_" becomes "Hz".
                if (_Symbol.EndsWith("_")) {
                    return _Symbol.TrimEnd('_') + BaseUnitSymbol;
                }
                return _Symbol;
            }

            public virtual double ToBaseConversionFunction(double BaseUnitValue) {
                return BaseUnitValue;
            }
            public virtual double FromBaseConversionFunction(double Value) {
                return Value;
            }
        }
        public class ConversionList : List<Conversion> { }
        public void AddConversion(Conversion Converter) {
            // The key becomes, for example, "kHz" for "k_". Adding the same symbol again replaces
            // the earlier converter.
            this.Converters[this.ToString(Converter.ToString(this.BaseUnitSymbol))] = Converter;
        }

        public void AddConversionList(ConversionList ConverterList) {
            // Only this exact list type turns on automatic prefix selection in ToString and
            // ToStringFormatted.
            if (ConverterList is MetricConversionList) {
                this.IsMetric = true;
            }
            foreach (Conversion c in ConverterList) {
                this.AddConversion(c);
            }
        }

        private string GetUnitSymbol(string BaseUnitModifier) {
            return "";
        }

        /// <summary>
        /// Gets a base unit value converted to the specified BaseUnitModifier
        /// </summary>
        /// <param name="BaseUnitValue"></param>
        /// <param name="BaseUnitModifier"></param>
        /// <returns></returns>
        public double GetValue(double BaseUnitValue, string BaseUnitModifier) {
            Conversion c = null;

            // Lookup is ordinal and case-sensitive. An unknown modifier throws rather than
            // returning NaN.
            if (this.Converters.ConverterList.ContainsKey(BaseUnitModifier)) {
                c = this.Converters[BaseUnitModifier];
            }
            else {
                throw new UnitConversionException(this, BaseUnitModifier);
            }
            return c.FromBaseConversionFunction(BaseUnitValue);
        }

        /// <summary>
        /// Gets a value that contains a conversion premodifier and converts it to its base unit value (i.e. "MHz" converted to "Hz")
        /// </summary>
        /// <param name="Value"></param>
        /// <param name="BaseUnitModifier"></param>
        /// <returns></returns>
        public double GetBaseValue(double Value, string BaseUnitModifier) {
            Conversion c = null;
            if (this.Converters.ConverterList.ContainsKey(BaseUnitModifier)) {
                c = this.Converters[BaseUnitModifier];
            }
            else {
                throw new UnitConversionException(this, BaseUnitModifier);
            }
            return c.ToBaseConversionFunction(Value);
        }

        /// <summary>
        /// Converts a value from one unit modifier to another
        /// </summary>
        /// <param name="Value"></param>
        /// <param name="ToUnitModifier"></param>
        /// <param name="FromUnitModifier"></param>
        /// <returns></returns>
        public double ToFrom(double Value, string ToUnitModifier, string FromUnitModifier) {
            // Always goes through the base unit. For example, 2 GHz becomes 2e9 Hz, and asking for
            // MHz then gives 2000 MHz.
            double BaseValue = GetBaseValue(Value, FromUnitModifier);
            return GetValue(BaseValue, ToUnitModifier);
        }

        public class UnitConversionException : SystemException {
            private UnitConversionException() { }
            public UnitConversionException(UnitOfMeasurement BaseUnit, string BaseUnitModifer)
                : base(string.Format("{0} does not have a converter for {1}", BaseUnit.BaseUnitSymbol, BaseUnitModifer)) { }
        }

        /// <summary>
        /// Returns a string of the unit symbol
        /// </summary>
        /// <returns></returns>
        public override string ToString() {
            return this.BaseUnitSymbol;
        }

        /// <summary>
        /// Gets the unit symbol for the given modifier
        /// </summary>
        /// <param name="BaseUnitModifier"></param>
        /// <returns></returns>
        public virtual string ToString(string BaseUnitModifier) {
            return BaseUnitModifier;
        }

        /// <summary>
        /// Gets a string containing the base unit symbol with its assigned value
        /// </summary>
        /// <param name="Value"></param>
        /// <returns></returns>
        public string ToString(double Value) {
            if (!this.IsMetric) { return Value.ToString() + " " + this.BaseUnitSymbol; }
            string UnitSymbol = "";
            double D = double.NaN;
            // Tries prefixes from atto upward and stops at the first magnitude below 1000. 0 stops
            // at atto ("0 aHz"). NaN never stops, so it ends on the last prefix, "PHz". Beyond
            // 1000 PHz the value stays in PHz. "K_" comes after "k_" and is never chosen.
            foreach (Conversion c in new MetricConversionList()) {
                D = c.FromBaseConversionFunction(Value);
                UnitSymbol = c.ToString(this.BaseUnitSymbol);
                if (Math.Abs(D) < 1000) { break; }
            }
            return D.ToString() + " " + UnitSymbol;
        }

        /// <summary>
        /// Converts a value (such as 10) of this unit and returns a measurement string (such as 10 MHz)
        /// </summary>
        /// <param name="Value"></param>
        /// <returns></returns>
        public string ToStringFormatted(double Value, string NumericFormat) {
            if (!IsMetric) { return Value.ToString() + " " + BaseUnitSymbol; }

            string UnitSymbol = "";

            foreach (Conversion c in new MetricConversionList()) {
                // NaN fails this test on every prefix, so the output has an empty unit symbol.
                if (c.FromBaseConversionFunction(Math.Abs(Value)) < 1000) {
                    Value = c.FromBaseConversionFunction(Value);
                    UnitSymbol = c.ToString(this.BaseUnitSymbol);
                    break;
                }
            }
            return Value.ToString(NumericFormat) + " " + UnitSymbol;
        }
        public string ToStringFormatted(double Value, string NumericFormat, string BaseUnitModifier) {
            // Value is formatted as passed in. This method performs no conversion.
            return Value.ToString(NumericFormat) + " " + ToString(BaseUnitModifier);
        }

        /// <summary>
        /// Initializes a new unit of measurement with the base SI symbol (for example Hz for hertz)
        /// </summary>
        /// <param name="SIUnitSymbol"></param>
        public UnitOfMeasurement(string SIUnitSymbol) {
            this._BaseUnitSymbol = SIUnitSymbol;
            // Registers the base symbol itself, for example "Hz", with an identity conversion.
            this.AddConversion(new Conversion("_"));
        }

        public string[] DerivableUnitSymbols {
            get { return GetDerivableUnitSymbols(); }
        }
    }
}
