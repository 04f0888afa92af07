/*
 * Gives each concrete measurement type, such as a frequency, static parsing, cloning and
 * statistics. Fresh instances come from the new() constraint, so each result carries the unit that
 * its own constructor sets. Parsing first has the base class TryParse split out a number and a
 * symbol, then checks the symbol against the unit's derivable symbols, then assigns the value
 * through As; the TryParse wrappers turn a UnitConversionException into false. The statistics work
 * on the raw _BaseValue fields, so inputs are combined in the base unit whatever unit they were
 * entered in. TypeA_Uncertainty chooses between a range estimate and the sample standard deviation
 * by sample count.
 */
using System;
using System.Linq;
using UnitOfMeasurement;

namespace E8364C_Driver
{
    public class MeasurementValue<Tmv> : MeasurementValue, IMeasurementUnits where Tmv : MeasurementValue, new()
    {

        #region Static Fields, Properties, and Methods

        // Get DerivableUnitSymbols
        public override string[] GetUnits()
        {
            // GetUnits, DerivableUnitSymbols and BaseUnitSymbol each build a throwaway Tmv,
            // because the unit is only known once a Tmv constructor has run.
            Tmv value = new Tmv();
            return value._BaseUnit.DerivableUnitSymbols;
        }

        /// <summary>
        /// Gets the display symbols of all units that this UnitOfMeasurement can convert to for this value.
        /// </summary>
        public static string[] DerivableUnitSymbols
        {
            get
            {
                Tmv value = new Tmv();
                return value._BaseUnit.DerivableUnitSymbols;
            }
        }
        public static String BaseUnitSymbol
        {
            get
            {
                Tmv value = new Tmv();
                return value.BaseUnit.BaseUnitSymbol;
            }
        }
        public static Tmv Clone(Tmv original)
        {
            // Only the timestamp, base value and base unit fields are taken from the original.
            Tmv theclone = new Tmv();
            theclone._TimeStamp = original._TimeStamp;
            theclone._BaseValue = original._BaseValue;
            theclone._BaseUnit = original._BaseUnit;
            return theclone;
        }
        public static Tmv Parse(String thestring, out string Symbol)
        {
            Double value = Double.NaN;
            Symbol = "";
            Tmv theobject = new Tmv();
            if (MeasurementValue.TryParse(thestring, out value, out Symbol))
            {
                theobject = new Tmv();
                // A symbol that parses but is not among this unit's derivable symbols is rejected,
                // so a string ending in a unit this type cannot convert to throws
                // UnitConversionException instead of producing a value.
                if (theobject._BaseUnit.DerivableUnitSymbols.Contains(Symbol))  theobject.As[Symbol] = value;
                else throw new UnitConversionException(theobject._BaseUnit, Symbol);
            }
            else throw new UnitConversionException(theobject._BaseUnit, Symbol);

            return theobject;
        }
        public static Tmv Parse(String thestring)
        {
            string Symbol;
            return MeasurementValue<Tmv>.Parse(thestring, out Symbol);
        }
        public static bool TryParse(string thestring, out Tmv theobject, out string Symbol)
        {
            try
            {
                theobject = MeasurementValue<Tmv>.Parse(thestring, out Symbol);
                return !(theobject == null);
            }
            catch (UnitConversionException)
            {
                // Only UnitConversionException is turned into false; on that path the out object
                // is a fresh default Tmv, not null.
                theobject = new Tmv();
                Symbol = "";
                return false;
            }
        }
        public static bool TryParse(string thestring, out Tmv theobject)
        {
            string Symbol;
            return MeasurementValue<Tmv>.TryParse(thestring, out theobject, out Symbol);
        }

        /// <summary>
        /// Average of a group of MeasurementValues.
        /// </summary>
        public static Tmv Average(Tmv[] Values)
        {
            // Tmv derives from the MeasurementValue class, so default(Tmv) here is null.
            if (Values.Count() == 0) return default(Tmv);
            double avg = 0;

            for (int i =0; i < Values.Count(); i++)
            {
                // Raw base values are summed, e.g. 10, 12 and 14 give 36 and an average of 12.
                avg = avg + Values[i]._BaseValue; 
            }

            Tmv value = new Tmv();
            // The result is a new instance, so its unit comes from the Tmv constructor and not
            // from the inputs.
            value._BaseValue = avg / Values.Count();

            return value;
        }

        public static Tmv Max(Tmv[] Values)
        {
            if (Values.Count() == 0) return default(Tmv);
            // Because the comparison is strict, ties keep the earliest element, and the array
            // element itself is returned rather than a copy; Min works the same way.
            Tmv maxvalue = Values[0];
            foreach (Tmv aValue in Values)
            {
                if (maxvalue._BaseValue < aValue._BaseValue) maxvalue = aValue;
            }
            return maxvalue;
        }
        public static Tmv Min(Tmv[] Values)
        {
            if (Values.Count() == 0) return default(Tmv);
            Tmv minvalue = Values[0];
            foreach (Tmv aValue in Values)
            {
                if (minvalue._BaseValue > aValue._BaseValue) minvalue = aValue;
            }
            return minvalue;
        }

        public static Tmv TypeA_Uncertainty(Tmv[] Values)
        {
            // Up to 25 readings use the range method, which matches the table's last entry at
            // n=25; 26 or more use the sample standard deviation.
            return (Values.Count() <= 25) ? MeasurementValue<Tmv>.StandardDeviation_UsingASTMMethodForSmallPopulations(Values) : MeasurementValue<Tmv>.StandardDeviation(Values);
        }

        private static Tmv StandardDeviation_UsingASTMMethodForSmallPopulations(Tmv[] Values)
        {
            // this is a small data set, so use the ASTM "range method" instead of the sample (n-1) method.
            // See http://www.pelsalio.gov/pml/div685/grp03/uncertainties_documents.cfm
            // and ASTM E 29
            double[] ASTMd2 = {   
		0,			/* n=0 */
		0,			/* n=1 */
		1.128,		/* n=2 */
		1.693,		/* n=3 */
		2.059,		/* n=4 */
		2.326,		/* n=5 */
		2.534,		/* n=6 */
		2.704,		/* n=7 */
		2.847,		/* n=8 */
		2.970,		/* n=9 */
		3.078,		/* n=10 */
		3.173,		/* n=11 */
		3.258,		/* n=12 */
		3.336, 		/* n=13 */
		3.407,		/* n=14 */
		3.472,		/* n=15 */
		3.532,		/* n=16 */
		3.588,		/* n=17 */
		3.640,		/* n=18 */
		3.689,		/* n=19 */
		3.735,		/* n=20 */
		3.778,		/* n=21 */
		3.819,		/* n=22 */
		3.858,		/* n=23 */
		3.895,		/* n=24 */
		3.931		/* n=25 */
			};
            // Max and Min compare base values, so the range comes out in base units.
            Tmv max = MeasurementValue<Tmv>.Max(Values);
            Tmv min = MeasurementValue<Tmv>.Min(Values);
            Tmv stddev = new Tmv();
            double range = max._BaseValue - min._BaseValue;
            // The range method needs at least two readings, so one reading gives NaN; the
            // divisor d2 is looked up by sample count, e.g. five readings spanning 10 to 14 Hz
            // give 4 / 2.326, about 1.72 Hz.
            stddev._BaseValue = (Values.Count() > 1) ? range / ASTMd2[Values.Count()] : double.NaN;
            return stddev;
        }

        public static Tmv StandardDeviation(Tmv[] Values)
        {
            // For an empty array Average returns null, but the loop never runs and the count test
            // gives NaN, so that null is never read.
            Tmv average = Average(Values);
            Tmv output = new Tmv();
            double temp;
            double total = 0;

            foreach (Tmv value in Values)
            {
                temp = value._BaseValue - average._BaseValue;
                total += temp * temp;
            }
            if (Values.Count() > 1)
            {
                // Dividing by n - 1 gives the sample variance, e.g. readings 10, 12 and 14 deviate
                // by -2, 0 and 2, the squares sum to 8, 8 / 2 = 4, and the standard deviation is
                // 2.
                total = total / (Values.Count() - 1);
                output._BaseValue = Math.Sqrt(total);
            }
            else
            {
                output._BaseValue = double.NaN;
            }
            return output;

        }

        #endregion Static Fields, Properties, and Methods

        public override MeasurementValue FromString(string thestring)
        {
            // The value is returned through the base type, using the same parse that throws
            // UnitConversionException on a symbol this unit cannot use.
            return MeasurementValue<Tmv>.Parse(thestring);
        }
    };
}
