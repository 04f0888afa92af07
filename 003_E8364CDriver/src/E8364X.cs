using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;
using gpib_Driver;

namespace E8364C_Driver
{
    /// <summary>
    /// PNA series network analyser (E8364 family) driven by SCPI over the 488.2 layer.
    /// </summary>
    public class E8364X : Ieee4882
    {
        private string _Idn;

        /// <summary>
        /// Address is the VISA resource string; Idn is an identification already known for it (may be empty).
        /// </summary>
        public E8364X(string Address, string Idn)
            : base(Address)
        {
            _Idn = Idn;
        }

        public override string ToString()
        {
            return "E8364X " + Address + " " + _Idn;
        }

        public void ExecutePNACommand(string Command)
        {
            Send(Command);
        }

        public string ExecutePNAQuery(string Command)
        {
            return Query(Command).Trim();
        }

        /// <summary>
        /// Measures each parameter of Params (the first NParam) on channel 1 and writes one row per frequency point:
        /// the frequency in GHz when IncludeFrequencies, then the real and imaginary part of each parameter.
        /// Parameters: "Sij", receivers "aN,M"/"bN,M" (N receiver port, M source port), receiver ratios "aNbN,M",
        /// other receivers such as "D,3", and with PowerMeterMeasurement a power meter "Device0,1".
        /// GPIB_TO above 0 sets the I/O timeout (ms) for the measurement.
        /// </summary>
        public void SavePELSALIOData(string FileName, string Averages, int NParam, string[] Params, bool IncludeFrequencies, bool PowerMeterMeasurement, int GPIB_TO)
        {
            if (GPIB_TO > 0) Timeout = GPIB_TO;
            int NAverages = 1;
            int.TryParse(Averages, out NAverages);
            if (NAverages > 1)
            {
                Send("SENS1:AVER:COUN " + NAverages.ToString());
                Send("SENS1:AVER ON");
            }
            else
            {
                Send("SENS1:AVER OFF");
            }
            int NPoints = (int)Math.Round(NumericQuery("SENS1:SWE:POIN?"));
            double[] Frequencies = ParseValues(Query("SENS1:X?", 64 * NPoints + 1024));

            List<double[]> Data = new List<double[]>();
            for (int i = 0; i < NParam; i++)
            {
                string TraceName = "PELSALIO_" + (i + 1).ToString();
                string Param = Params[i];
                string Def = Param;
                string[] Parts = Param.Split(',');
                string Receiver = Parts[0];
                string Source = Parts.Length > 1 ? Parts[1] : "1";
                if (Receiver.StartsWith("S", StringComparison.OrdinalIgnoreCase) && Parts.Length == 1)
                {
                    Def = Receiver.ToUpper();
                }
                else if (PowerMeterMeasurement && Receiver.StartsWith("Device", StringComparison.OrdinalIgnoreCase))
                {
                    Def = Receiver + "," + Source;
                }
                else
                {
                    // "a1b1" is the ratio of two receivers: "a1/b1".
                    int Split = Receiver.IndexOfAny("abAB".ToCharArray(), 1);
                    if (Split > 0) Receiver = Receiver.Substring(0, Split) + "/" + Receiver.Substring(Split);
                    Def = Receiver + "," + Source;
                }
                Send("CALC1:PAR:DEF '" + TraceName + "','" + Def + "'");
                Send("CALC1:PAR:SEL '" + TraceName + "'");
                Query("INIT1:IMM;*OPC?");
                double[] Values = ParseValues(Query("CALC1:DATA? SDATA", 64 * NPoints + 1024));
                Send("CALC1:PAR:DEL '" + TraceName + "'");
                if (Values.Length != 2 * NPoints)
                    throw new InstrumentException(gpib_Driver.InstrumentError.UnknownError, "Parameter " + Param + " returned " + Values.Length.ToString() + " values for " + NPoints.ToString() + " points.");
                Data.Add(Values);
            }

            StringBuilder Text = new StringBuilder();
            for (int p = 0; p < NPoints; p++)
            {
                List<string> Row = new List<string>();
                if (IncludeFrequencies) Row.Add((Frequencies[p] * 1e-9).ToString("R", CultureInfo.InvariantCulture));
                foreach (double[] Values in Data)
                {
                    Row.Add(Values[2 * p].ToString("R", CultureInfo.InvariantCulture));
                    Row.Add(Values[2 * p + 1].ToString("R", CultureInfo.InvariantCulture));
                }
                Text.AppendLine(string.Join("\t", Row.ToArray()));
            }
            if (FileName.ToLower().EndsWith("_binary"))
            {
                // Same layout as the suite's binary matrices: rows, columns (Int32), then the doubles row by row.
                using (BinaryWriter Writer = new BinaryWriter(File.Create(FileName)))
                {
                    int NCols = 2 * Data.Count + (IncludeFrequencies ? 1 : 0);
                    Writer.Write(NPoints);
                    Writer.Write(NCols);
                    for (int p = 0; p < NPoints; p++)
                    {
                        if (IncludeFrequencies) Writer.Write(Frequencies[p] * 1e-9);
                        foreach (double[] Values in Data)
                        {
                            Writer.Write(Values[2 * p]);
                            Writer.Write(Values[2 * p + 1]);
                        }
                    }
                }
            }
            else
            {
                File.WriteAllText(FileName, Text.ToString());
            }
        }

        private static double[] ParseValues(string Reply)
        {
            string[] Items = Reply.Trim().Split(new char[] { ',' }, StringSplitOptions.RemoveEmptyEntries);
            double[] Result = new double[Items.Length];
            for (int i = 0; i < Items.Length; i++)
                Result[i] = double.Parse(Items[i].Trim(), NumberStyles.Float, CultureInfo.InvariantCulture);
            return Result;
        }
    }
}
