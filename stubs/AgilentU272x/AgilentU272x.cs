// Stand-in for the U2722A source/measure unit driver: the members the U2722A library calls, over a simulated
// instrument. Each resource name holds one simulated unit for the life of the process, so settings made through one
// driver object are seen by the next, as with the real unit. Outputs 1 and 2 are wired to a simple transistor-like
// load: Output1 sees 10 kOhm, Output2 sees 1 kOhm and also carries 50 times Output1's current. Levels are held to
// the limits.
using System;
using System.Collections.Generic;

namespace Agilent.AgilentU272x.Interop
{
    public enum AgilentU272xMeasurementTypeEnum
    {
        AgilentU272xMeasurementTypeVoltage = 0,
        AgilentU272xMeasurementTypeCurrent = 1
    }

    public interface IAgilentU272xIdentity
    {
        string Description { get; }
        string InstrumentFirmwareRevision { get; }
    }

    public interface IAgilentU272xUtility
    {
        void Reset();
    }

    public interface IAgilentU272xOutput
    {
        bool Enabled { get; set; }
        int VoltageRange { get; set; }
        int CurrentRange { get; set; }
        double VoltageLimit { get; set; }
        double CurrentLimit { get; set; }
        double VoltageLevel { get; set; }
        double CurrentLevel { get; set; }
        double Measure(AgilentU272xMeasurementTypeEnum MeasurementType);
    }

    public interface IAgilentU272xOutput2
    {
        int VoltageNPLC { get; set; }
        int CurrentNPLC { get; set; }
    }

    public interface IAgilentU272xOutputs
    {
        IAgilentU272xOutput this[string Name] { get; }
    }

    public interface IAgilentU272xOutputs2
    {
        IAgilentU272xOutput2 this[string Name] { get; }
    }

    public interface IAgilentU272x2
    {
        void Initialize(string ResourceName, bool IdQuery, bool Reset, string OptionString);
        void Close();
        IAgilentU272xIdentity Identity { get; }
        IAgilentU272xUtility Utility { get; }
        IAgilentU272xOutputs Outputs { get; }
        IAgilentU272xOutputs2 Outputs2 { get; }
    }

    public class AgilentU272x : IAgilentU272x2, IAgilentU272xIdentity, IAgilentU272xUtility, IAgilentU272xOutputs, IAgilentU272xOutputs2
    {
        private class Output : IAgilentU272xOutput, IAgilentU272xOutput2
        {
            public Unit Owner;
            public int Index;
            public bool ForceVoltage = true;
            private double _VoltageLevel, _CurrentLevel;
            public bool Enabled { get; set; }
            public int VoltageRange { get; set; }
            public int CurrentRange { get; set; }
            public double VoltageLimit { get; set; }
            public double CurrentLimit { get; set; }
            public int VoltageNPLC { get; set; }
            public int CurrentNPLC { get; set; }
            public double VoltageLevel
            {
                get { return _VoltageLevel; }
                set { _VoltageLevel = value; ForceVoltage = true; }
            }
            public double CurrentLevel
            {
                get { return _CurrentLevel; }
                set { _CurrentLevel = value; ForceVoltage = false; }
            }

            /// <summary>
            /// The real driver reads the instrument; here the value comes from the load model, and
            /// the range and NPLC settings are stored but never used.
            /// </summary>
            public double Measure(AgilentU272xMeasurementTypeEnum MeasurementType)
            {
                double v, i;
                Owner.Solve(Index, out v, out i);
                return MeasurementType == AgilentU272xMeasurementTypeEnum.AgilentU272xMeasurementTypeVoltage ? v : i;
            }
        }

        private class Unit
        {
            public Output[] Outputs = new Output[3];
            private static readonly double[] R = { 10e3, 1e3, 1e3 };

            public Unit()
            {
                Reset();
            }

            public void Reset()
            {
                for (int n = 0; n < 3; n++)
                    Outputs[n] = new Output { Owner = this, Index = n + 1, VoltageLimit = 20, CurrentLimit = 0.1, VoltageNPLC = 1, CurrentNPLC = 1 };
            }

            private void Own(int n, double extraCurrent, out double v, out double i)
            {
                Output o = Outputs[n - 1];
                v = 0; i = 0;
                if (!o.Enabled) return;
                double r = R[n - 1];
                if (o.ForceVoltage)
                {
                    v = o.VoltageLevel;
                    i = v / r + extraCurrent;
                    if (Math.Abs(i) > o.CurrentLimit) { i = Math.Sign(i) * o.CurrentLimit; v = (i - extraCurrent) * r; }
                }
                else
                {
                    i = o.CurrentLevel;
                    v = (i - extraCurrent) * r;
                    if (Math.Abs(v) > o.VoltageLimit) { v = Math.Sign(v) * o.VoltageLimit; i = v / r + extraCurrent; }
                }
            }

            public void Solve(int n, out double v, out double i)
            {
                double v1, i1;
                Own(1, 0, out v1, out i1);
                if (n == 1) { v = v1; i = i1; return; }
                // Example: Output1 forced to 1 V gives 0.1 mA; Output2 forced to 1 V then draws 1
                // mA plus 50 × 0.1 mA = 6 mA, within its 0.1 A default limit.
                Own(n, n == 2 ? 50 * i1 : 0, out v, out i);
            }
        }

        private static readonly Dictionary<string, Unit> Units = new Dictionary<string, Unit>(StringComparer.OrdinalIgnoreCase);
        private Unit _Unit;
        private string _Resource = "";

        /// <summary>
        /// Unlike the IVI driver, which opens an I/O session to the instrument named by
        /// ResourceName, checks its identity when IdQuery is set and reads options from
        /// OptionString, this stub ignores IdQuery and OptionString and accepts any name, returning
        /// a simulated unit.
        /// </summary>
        public void Initialize(string ResourceName, bool IdQuery, bool Reset, string OptionString)
        {
            lock (Units)
            {
                _Resource = ResourceName ?? "";
                if (!Units.TryGetValue(_Resource, out _Unit))
                {
                    _Unit = new Unit();
                    Units[_Resource] = _Unit;
                }
                if (Reset) _Unit.Reset();
            }
        }

        public void Close()
        {
            _Unit = null;
        }

        private Unit Session
        {
            get
            {
                if (_Unit == null) throw new InvalidOperationException("The U272x driver session is not initialized.");
                return _Unit;
            }
        }

        public IAgilentU272xIdentity Identity { get { return this; } }
        public IAgilentU272xUtility Utility { get { return this; } }
        public IAgilentU272xOutputs Outputs { get { return this; } }
        public IAgilentU272xOutputs2 Outputs2 { get { return this; } }

        public string Description { get { return "Simulated U2722A source/measure unit at " + _Resource; } }
        /// <summary>
        /// A fixed string, where the real driver reports the connected instrument's firmware
        /// revision.
        /// </summary>
        public string InstrumentFirmwareRevision { get { return "SIM 1.0"; } }

        public void Reset()
        {
            Session.Reset();
        }

        private Output Find(string Name)
        {
            // Output names are "Output1".."Output3" (or the channel number alone).
            string digits = (Name ?? "").Trim();
            if (digits.StartsWith("Output", StringComparison.OrdinalIgnoreCase)) digits = digits.Substring(6);
            int n;
            if (!int.TryParse(digits, out n) || n < 1 || n > 3) throw new ArgumentException("Unknown output " + Name);
            return Session.Outputs[n - 1];
        }

        IAgilentU272xOutput IAgilentU272xOutputs.this[string Name] { get { return Find(Name); } }
        IAgilentU272xOutput2 IAgilentU272xOutputs2.this[string Name] { get { return Find(Name); } }
    }
}
