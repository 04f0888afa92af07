/*
 * Ramps a transistor bias to a target, as a current in mA or a voltage in V, through myU2722A.
 * Each ramp applies a zero first bias with the second bias held, stops the real-time display and
 * ramps while holding the biasIO_Flag lock. It then applies the value the ramp reports reaching,
 * which updates BiasStates.
 */
namespace PNAGrabber
{
    using System;
    using System.Windows.Forms;
    using Microsoft.VisualBasic;
    using System.IO.Ports;
    using Complex_Number_Class;
    using PNAUtility;
    using U2722Alib;
    using System.Threading;

    public partial class PNAGrabber : System.Windows.Forms.Form
    {


        private void RampBias(string Bias1, string Bias2, double deltaIbMax, ref double[] BiasStates)
        {
            SetStatusText("Ramping up transistor bias to " + Bias1 + " mA.");
            // Only the current ramp passes through GotoSafeBiasState before zeroing; the voltage
            // ramp does not.
            GotoSafeBiasState();
            ApplyBias(0d, modComplexFunctions.ValInternational(Bias2), ref BiasStates);
            SetStatusText("Ramping up transistor bias to " + Bias1 + " mA.");
            StopRTdisp();
            // Holding the lock keeps other bias I/O from interleaving with the ramp, and finally
            // releases it even if the ramp throws.
            Monitor.Enter(biasIO_Flag);
            double finalBias = 0d;
            try
            {
                // The CH1 voltage and current limits are passed as compliance bounds for the ramp.
                myU2722A.CurrentRampUp(modComplexFunctions.ValInternational(Bias1), modComplexFunctions.ValInternational(Bias2), deltaIbMax, Convert.ToDouble(CH1_VoltageLimit.Value), Convert.ToDouble(CH1_CurrentLimit.Value), ref finalBias);
            }
            finally
            {
                Monitor.Exit(biasIO_Flag);
            }
            // The bias recorded is finalBias, not Bias1, so BiasStates shows where the ramp
            // stopped.
            ApplyBias(finalBias, modComplexFunctions.ValInternational(Bias2), ref BiasStates);
            SetStatusText("Transistor bias set to target (" + Bias1 + " mA).");
        }

        private void RampVoltageBias(string Bias1, string Bias2, double deltaVbMax, ref double[] BiasStates)
        {
            SetStatusText("Ramping up transistor bias to " + Bias1 + " V.");
            ApplyBias(0d, modComplexFunctions.ValInternational(Bias2), ref BiasStates);
            SetStatusText("Ramping up transistor bias to " + Bias1 + " V.");
            StopRTdisp();
            Monitor.Enter(biasIO_Flag);
            double finalBias = 0d;
            try
            {
                myU2722A.VoltageRampUp(modComplexFunctions.ValInternational(Bias1), modComplexFunctions.ValInternational(Bias2), deltaVbMax, Convert.ToDouble(CH1_VoltageLimit.Value), Convert.ToDouble(CH1_CurrentLimit.Value), ref finalBias);
            }
            finally
            {
                Monitor.Exit(biasIO_Flag);
            }
            ApplyBias(finalBias, modComplexFunctions.ValInternational(Bias2), ref BiasStates);
            SetStatusText("Transistor bias set to target (" + Bias1 + " V).");
        }
    }
}
