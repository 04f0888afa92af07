/*
 * Defines conversions between a base-unit value and a prefixed or logarithmic unit, in both
 * directions, plus the metric prefix set. Each prefix class fixes a symbol and a scale factor, and
 * a trailing underscore in the symbol is later replaced by the base symbol. MetricConversionList
 * adds them from smallest to largest, because UnitOfMeasurement's formatting loop picks the first
 * prefix whose value is under 1000.
 */
using System;

namespace E8364C_Driver {
    public class LinearConversion : UnitOfMeasurement.Conversion {
        private double _FromBaseUnitOffset, _FromBaseUnitScaleFactor;
        private LinearConversion() : base("") { }
        public LinearConversion(string ModifierName, double FromBaseUnitScaleFactor, double FromBaseUnitOffset)
            : base(ModifierName) {
            this._FromBaseUnitOffset = FromBaseUnitOffset;
            this._FromBaseUnitScaleFactor = FromBaseUnitScaleFactor;
        }

        /// <summary>
        /// Example with kilo (scale 0.001, offset 0): 2500 Hz gives (2500 − 0) × 0.001 = 2.5 kHz.
        /// </summary>
        public override double FromBaseConversionFunction(double Value) {
            return (Value - this._FromBaseUnitOffset) * this._FromBaseUnitScaleFactor;
        }
        /// <summary>
        /// Inverse of the forward map: 2.5 kHz gives 2.5 / 0.001 + 0 = 2500 Hz.
        /// </summary>
        public override double ToBaseConversionFunction(double BaseUnitValue) {
            return (BaseUnitValue / this._FromBaseUnitScaleFactor) + this._FromBaseUnitOffset;
        }
    }

    public class LogConversion : UnitOfMeasurement.Conversion {
        private double _BaseUnitToReferenceUnitScaleFactor, _LogScaleFactor;
        private LogConversion() : base("") { }
        public LogConversion(string ModifierName, double BaseUnitToReferenceUnitScaleFactor, double LogScaleFactor)
            : base(ModifierName) {
            this._BaseUnitToReferenceUnitScaleFactor = BaseUnitToReferenceUnitScaleFactor;
            this._LogScaleFactor = LogScaleFactor;
        }

        public override double FromBaseConversionFunction(double Value) {
            double Result = double.NegativeInfinity;
            // Negative values skip the logarithm and return negative infinity.
            if (Value >= 0) {
                double Base = this._BaseUnitToReferenceUnitScaleFactor * Value;
                Result = this._LogScaleFactor * Math.Log10(Base);
                // Also maps a NaN from Log10, such as from a negative product, to negative
                // infinity.
                if (double.IsNaN(Result)) { Result = double.NegativeInfinity; }
            }

            return Result;
        }
        public override double ToBaseConversionFunction(double BaseUnitValue) {
            // Inverse of the forward map: 10 raised to (value / LogScaleFactor), divided by the
            // reference factor.
            return Math.Pow(10, (BaseUnitValue / this._LogScaleFactor)) / this._BaseUnitToReferenceUnitScaleFactor;
        }
    }

    public class unity : LinearConversion {
        /// <summary>
        /// Its key equals the plain base symbol, so adding it replaces the identity Conversion that
        /// the UnitOfMeasurement constructor registered.
        /// </summary>
        public unity() : base("_", 1, 0) { }
    }

    public class Kilo : LinearConversion {
        /// <summary>
        /// Same factor as kilo under an upper-case symbol, so both kHz and KHz resolve.
        /// </summary>
        public Kilo() : base("K_", 0.001, 0) { }
    }
    public class kilo : LinearConversion {
        public kilo() : base("k_", 0.001, 0) { }
    }
    public class Mega : LinearConversion {
        public Mega() : base("M_", 0.000001, 0) { }
    }
    public class Giga : LinearConversion {
        public Giga() : base("G_", 0.000000001, 0) { }
    }
    public class Tera : LinearConversion {
        public Tera() : base("T_", 0.000000000001, 0) { }
    }
    public class Peta : LinearConversion {
        public Peta() : base("P_", 0.000000000000001, 0) { }
    }

    public class milli : LinearConversion {
        public milli() : base("m_", 1000, 0) { }
    }
    public class micro : LinearConversion {
        public micro() : base("u_", 1000000, 0) { }
    }
    public class nano : LinearConversion {
        public nano() : base("n_", 1000000000, 0) { }
    }
    public class pico : LinearConversion {
        public pico() : base("p_", 1000000000000, 0) { }
    }
    public class femto : LinearConversion {
        public femto() : base("f_", 1000000000000000, 0) { }
    }
    public class atto : LinearConversion {
        public atto() : base("a_", 1000000000000000000, 0) { }
    }

    public class MetricConversionList : UnitOfMeasurement.ConversionList {
        public MetricConversionList() {
            this.Add(new atto());
            this.Add(new femto());
            this.Add(new pico());
            this.Add(new nano());
            this.Add(new micro());
            this.Add(new milli());
            this.Add(new unity());
            this.Add(new kilo());
            this.Add(new Kilo());
            // Example: 2,500,000 Hz still reads 2500 at kilo and Kilo, then 2.5 at Mega, so
            // formatting gives 2.5 MHz.
            this.Add(new Mega());
            this.Add(new Giga());
            this.Add(new Tera());
            this.Add(new Peta());
        }
    }
}
