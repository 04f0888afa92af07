using System;
using System.Windows.Forms;

namespace PNAGrabber
{
    /// <summary>
    /// Real-time display of the bias supply: the voltage and current of both channels, updated by the main form's
    /// monitor worker while the display runs.
    /// </summary>
    public class U2722Amonitor : Form
    {
        private Label Readings = new Label();

        public U2722Amonitor()
        {
            Text = "Bias monitor";
            ClientSize = new System.Drawing.Size(300, 90);
            FormBorderStyle = FormBorderStyle.FixedToolWindow;
            Readings.Dock = DockStyle.Fill;
            Readings.Font = new System.Drawing.Font(System.Drawing.FontFamily.GenericMonospace, 10);
            Controls.Add(Readings);
            ShowReadings(double.NaN, double.NaN, double.NaN, double.NaN);
        }

        /// <summary>
        /// Shows CH1/CH2 voltage (V) and current (mA); callable from any thread.
        /// </summary>
        public void ShowReadings(double V1, double I1, double V2, double I2)
        {
            if (InvokeRequired)
            {
                if (IsHandleCreated && !IsDisposed) BeginInvoke(new Action(() => ShowReadings(V1, I1, V2, I2)));
                return;
            }
            Readings.Text = string.Format("CH1: {0,10:F4} V {1,10:F4} mA\r\nCH2: {2,10:F4} V {3,10:F4} mA", V1, I1, V2, I2);
        }
    }
}
