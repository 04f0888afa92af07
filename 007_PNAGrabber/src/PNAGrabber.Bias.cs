using System;
using System.Threading;
using System.Windows.Forms;
using Complex_Number_Class;
using U2722Alib;

namespace PNAGrabber
{
    static class Program
    {
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            Application.Run(new PNAGrabber());
        }
    }

    /// <summary>
    /// The bias supply (U2722A or HP 4142B through U2722Alib): configuring it, applying and reading bias, the safe
    /// state, the real-time bias monitor, and the small menu handlers the designer wires by name.
    /// </summary>
    public partial class PNAGrabber
    {
        private Thread RTdispWorker;

        /// <summary>
        /// Shows a progress message in the status bar (from any thread).
        /// </summary>
        public void SetStatusText(string Text)
        {
            if (InvokeRequired)
            {
                BeginInvoke(new Action<string>(SetStatusText), Text);
                return;
            }
            ToolStripStatusLabel1.Text = Text;
            Application.DoEvents();
        }

        /// <summary>
        /// A slot asks for bias when a supply is configured and either bias cell holds a number.
        /// </summary>
        private bool ValidBiasState(string Bias1, string Bias2)
        {
            if (!BiasSupplyConfigured || myU2722A == null) return false;
            return modComplexFunctions.IsNumericInternational(Bias1) || modComplexFunctions.IsNumericInternational(Bias2);
        }

        /// <summary>
        /// CH1 forces volts for force modes none, 0 and 4, otherwise mA; CH2 forces volts for none and 0, otherwise mA.
        /// </summary>
        private bool CH1ForcesVoltage
        {
            get { return CH1_Force.SelectedIndex <= 0 || CH1_Force.SelectedIndex == 4; }
        }

        private bool CH2ForcesVoltage
        {
            get { return CH2_Force.SelectedIndex <= 0; }
        }

        /// <summary>
        /// Sets CH1 then CH2 to the given levels (V or mA by force mode) and returns the readings in B:
        /// CH1 voltage (V), CH1 current (mA), CH2 voltage (V), CH2 current (mA).
        /// </summary>
        public void ApplyBias(double Bias1, double Bias2, ref double[] B)
        {
            if (myU2722A == null) return;
            lock (biasIO_Flag)
            {
                if (CH1ForcesVoltage) myU2722A.Set_voltage("Output1", Bias1); else myU2722A.Set_current("Output1", Bias1);
                if (CH2ForcesVoltage) myU2722A.Set_voltage("Output2", Bias2); else myU2722A.Set_current("Output2", Bias2);
            }
            GetBias(ref B);
        }

        /// <summary>
        /// Reads both channels into B: CH1 voltage (V), CH1 current (mA), CH2 voltage (V), CH2 current (mA).
        /// </summary>
        public void GetBias(ref double[] B)
        {
            if (myU2722A == null) return;
            if (B == null || B.Length < 4) B = new double[4];
            double V1 = 0, I1 = 0, V2 = 0, I2 = 0;
            lock (biasIO_Flag)
            {
                myU2722A.ReadAll(ref V1, ref I1, ref V2, ref I2);
            }
            B[0] = V1;
            B[1] = I1;
            B[2] = V2;
            B[3] = I2;
        }

        /// <summary>
        /// Takes the outputs to zero, CH1 (the input side) first.
        /// </summary>
        public void GotoSafeBiasState()
        {
            if (myU2722A == null) return;
            double[] B = new double[4];
            ApplyBias(0, 0, ref B);
            SetStatusText("Bias supply in safe state.");
        }

        /// <summary>
        /// Creates the bias supply (the instrument ID from the U2722A settings menu; "HP4142B" selects the 4142B),
        /// sets both channels' ranges, limits and averaging from the Bias Configuration tab and turns them on.
        /// </summary>
        private void ConfigureBias(object sender, EventArgs e)
        {
            StopRTdisp();
            lock (biasIO_Flag)
            {
                myU2722A = new U2722A(OverrideInstrumentID.Text.Trim(), myDebugOn);
                string FirmWare = "";
                string Instrument = "";
                myU2722A.Open_U27(ref FirmWare, ref Instrument);
                myU2722A.SetPortConfig("Output1", Convert.ToInt32(CH1_Avg.Value), Convert.ToInt32(CH1_Avg.Value), Math.Max(0, CH1_VoltageRange.SelectedIndex), Math.Max(0, CH1_CurrentRange.SelectedIndex), Convert.ToDouble(CH1_VoltageLimit.Value), Convert.ToDouble(CH1_CurrentLimit.Value));
                myU2722A.SetPortConfig("Output2", Convert.ToInt32(CH2_Avg.Value), Convert.ToInt32(CH2_Avg.Value), Math.Max(0, CH2_VoltageRange.SelectedIndex), Math.Max(0, CH2_CurrentRange.SelectedIndex), Convert.ToDouble(CH2_VoltageLimit.Value), Convert.ToDouble(CH2_CurrentLimit.Value));
                myU2722A.Enable_port("Output1", true);
                myU2722A.Enable_port("Output2", true);
                SetStatusText("Bias supply configured: " + Instrument);
            }
            BiasSupplyConfigured = true;
            GotoSafeBiasState();
            if (ShowVoltageCurrentWindowToolStripMenuItem.Checked && RTdispForm == null)
            {
                Thread MonitorThread = new Thread(StartU2722Amonitor);
                MonitorThread.IsBackground = true;
                MonitorThread.SetApartmentState(ApartmentState.STA);
                MonitorThread.Start();
                RTdispWorker = new Thread(RTdispWork);
                RTdispWorker.IsBackground = true;
                RTdispWorker.Start();
            }
            StartRTdisp();
            RefreshScreen();
        }

        /// <summary>
        /// Lets the monitor worker read the bias again.
        /// </summary>
        public void StartRTdisp()
        {
            lock (runRTdispFlagLock) { runRTdispFormWorkerThread = true; }
        }

        /// <summary>
        /// Stops the monitor worker's reads and waits until a read in progress has finished.
        /// </summary>
        public void StopRTdisp()
        {
            lock (runRTdispFlagLock) { runRTdispFormWorkerThread = false; }
            while (true)
            {
                lock (busyRTdispFlagLock) { if (!busyRTdispFormWorkerThread) break; }
                Thread.Sleep(10);
            }
        }

        /// <summary>
        /// Monitor worker: while the display runs, reads the bias about twice a second (skipping a round when another
        /// part holds the bias I/O) and shows it, until told to terminate.
        /// </summary>
        private void RTdispWork()
        {
            while (true)
            {
                lock (terminateRTdispFlagLock) { if (terminateRTdispFormWorkerThread) return; }
                bool Run;
                lock (runRTdispFlagLock)
                {
                    Run = runRTdispFormWorkerThread;
                    if (Run) lock (busyRTdispFlagLock) { busyRTdispFormWorkerThread = true; }
                }
                if (Run)
                {
                    try
                    {
                        if (Monitor.TryEnter(biasIO_Flag))
                        {
                            double[] B = new double[4];
                            try { GetBias(ref B); }
                            finally { Monitor.Exit(biasIO_Flag); }
                            U2722Amonitor Display = RTdispForm;
                            if (Display != null) Display.ShowReadings(B[0], B[1], B[2], B[3]);
                        }
                    }
                    finally
                    {
                        lock (busyRTdispFlagLock) { busyRTdispFormWorkerThread = false; }
                    }
                }
                Thread.Sleep(500);
            }
        }

        private void Button16_Click_1(object sender, EventArgs e)
        {
            double[] B = new double[4];
            GetBias(ref B);
            SetStatusText("CH1 " + B[0].ToString("F4") + " V, " + B[1].ToString("F4") + " mA; CH2 " + B[2].ToString("F4") + " V, " + B[3].ToString("F4") + " mA");
        }

        private void PutPNAInterfaceInDebugModeToolStripMenuItem_Click(object sender, EventArgs e)
        {
            RefreshScreen();
        }

        private void MeasureAllReceiversAtOnce_Click(object sender, EventArgs e)
        {
            RefreshScreen();
        }

        private void BiasNormalization_Click(object sender, EventArgs e)
        {
            RefreshScreen();
        }

        private void CommunicationsMedia_Click(object sender, EventArgs e)
        {
            RefreshScreen();
        }

        private void SaveCorrectedDataWithRawDataToolStripMenuItem_Click(object sender, EventArgs e)
        {
            CorrectionMechanismList = null;
            RefreshScreen();
        }

        /// <summary>
        /// One comb generator at a time: the clicked one is checked, the others cleared.
        /// </summary>
        private void CombGenerator1ToolStripMenuItem_Click(object sender, EventArgs e)
        {
            foreach (ToolStripMenuItem Item in new ToolStripMenuItem[] { CombGenerator1ToolStripMenuItem, CombGenerator2ToolStripMenuItem, CombGenearator3ToolStripMenuItem })
            {
                Item.Checked = ReferenceEquals(Item, sender);
            }
            RefreshScreen();
        }

        /// <summary>
        /// Clicking the correction terms or switch terms box picks its file; the correction is rebuilt on next use.
        /// </summary>
        private void CorrectionTermsFile_Click(object sender, EventArgs e)
        {
            ToolStripTextBox Box = (ToolStripTextBox)sender;
            OpenFileDialog1.Title = "Select the terms file.";
            OpenFileDialog1.Filter = "Terms files|*.s2p;*.s4p;*.s6p;*.s8p;*.s2p_binary;*.s4p_binary;*.s6p_binary;*.s8p_binary|All Files|*.*";
            OpenFileDialog1.FileName = Box.Text;
            if (OpenFileDialog1.ShowDialog() != DialogResult.Cancel)
            {
                Box.Text = OpenFileDialog1.FileName;
                CorrectionMechanismList = null;
            }
            RefreshScreen();
        }
    }
}
