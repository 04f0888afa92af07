namespace E8364C_Driver{
    /// <summary>
    /// This is a sample unit of measurement, everything else is inherited from UnitOfMeasurement
    /// </summary>
    public class Hertz : UnitOfMeasurement{
        public Hertz() : base(Base){
            // Must run after the base constructor so that unity's "Hz" entry replaces the identity
            // conversion and IsMetric is set.
            this.AddConversionList(new MetricConversionList());
        }

        /// <summary>
        /// These strings must match the keys built from MetricConversionList. The fields are
        /// mutable statics, so changing one breaks every lookup that uses it.
        /// </summary>
        public static string femto = "fHz";
        public static string pico = "pHz";
        public static string nano = "nHz";
        public static string micro = "uHz";
        public static string milli = "mHz";
        public static string Base = "Hz";
        public static string kilo = "kHz";
        public static string Kilo = "KHz";
        public static string Mega = "MHz";
        public static string Giga = "GHz";
        public static string Tera = "THz";
    }
}
