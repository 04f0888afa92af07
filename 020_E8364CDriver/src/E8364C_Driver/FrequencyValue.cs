/*
 * Holds a frequency whose base unit is always set to Hertz, and exposes that one quantity through
 * properties that each read or write it in a different prefixed unit. Every constructor chains to
 * the parameterless one, so the base unit is set before any value is assigned through the
 * inherited As indexer, which is keyed by unit symbol. Reading a property returns the value in
 * that property's unit, and writing one replaces the stored quantity.
 */
using UnitOfMeasurement;

namespace E8364C_Driver
{
    public class FrequencyValue : MeasurementValue<FrequencyValue>
    {
        public FrequencyValue()
            : base()
        {
            SetBaseUnit(new Hertz());
        }
        /// <summary>
        /// The number is taken in the base unit's own symbol, so new FrequencyValue(5) stores 5 in
        /// the Hertz base unit.
        /// </summary>
        public FrequencyValue(double InitialBaseValue)
            : this()
        {
            this.As[this.BaseUnit.BaseUnitSymbol] = InitialBaseValue;
        }
        /// <summary>
        /// The value is assigned under whatever symbol the caller passes, and the As indexer is
        /// left to handle the conversion.
        /// </summary>
        public FrequencyValue(double InitialValue, string UnitSymbol)
            : this()
        {
            this.As[UnitSymbol] = InitialValue;
        }

        public double fHz
        {
            get { return this.As[Hertz.femto]; }
            set { this.As[Hertz.femto] = value; }
        }
        public double pHz
        {
            get { return this.As[Hertz.pico]; }
            set { this.As[Hertz.pico] = value; }
        }
        public double nHz
        {
            get { return this.As[Hertz.nano]; }
            set { this.As[Hertz.nano] = value; }
        }
        public double uHz
        {
            get { return this.As[Hertz.micro]; }
            set { this.As[Hertz.micro] = value; }
        }
        public double mHz
        {
            get { return this.As[Hertz.milli]; }
            set { this.As[Hertz.milli] = value; }
        }
        public double Hz
        {
            get { return this.As[Hertz.Base]; }
            set { this.As[Hertz.Base] = value; }
        }
        public double kHz
        {
            get { return this.As[Hertz.kilo]; }
            set { this.As[Hertz.kilo] = value; }
        }
        public double KHz
        {
            get { return this.As[Hertz.Kilo]; }
            set { this.As[Hertz.Kilo] = value; }
        }
        public double MHz
        {
            get { return this.As[Hertz.Mega]; }
            set { this.As[Hertz.Mega] = value; }
        }
        public double GHz
        {
            get { return this.As[Hertz.Giga]; }
            set { this.As[Hertz.Giga] = value; }
        }
        public double THz
        {
            get { return this.As[Hertz.Tera]; }
            set { this.As[Hertz.Tera] = value; }
        }
    }
}
