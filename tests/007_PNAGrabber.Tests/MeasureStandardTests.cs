using System.IO;
using Complex_Number_Class;
using Xunit;

// Runs under Mono with MONO_IOMAP=all (the form builds paths with backslashes); the analyser and the bias supply
// are the VISA and U2722A stand-ins.
public class MeasureStandardTests
{
    private static string MeasureSlot(string FileName, int MeasurementType)
    {
        string Dir = Path.Combine(Path.GetTempPath(), "pnagrabber_" + Path.GetRandomFileName());
        Directory.CreateDirectory(Dir);
        PNAGrabber.PNAGrabber Form = new PNAGrabber.PNAGrabber();
        Form.Show();
        Form.SetDefDir = Dir;
        Form["1", MeasurementType] = FileName;
        Form.TabControl1.SelectedTab = Form.Bias_Config_Tab;
        Form.ConfigureBiasSupply.PerformClick();
        Form.bcs1_1.Text = "0.5";
        Form.bcs2_1.Text = "2";
        Form.MeasureSingleStandard("1");
        Form.Dispose();
        return Dir;
    }

    [Fact]
    public void S2PSlotWritesTheDataAndTheBiasFile()
    {
        string Dir = MeasureSlot("thru.s2p", 0);
        RealMatrix S = new RealMatrix(1, 1);
        S.Read(Path.Combine(Dir, "thru.s2p"));
        Assert.Equal(201, S.NRows);
        Assert.Equal(9, S.NCols);
        // S21 of the simulated 3 dB attenuator.
        Assert.Equal(0.7079, System.Math.Sqrt(S[1, 4] * S[1, 4] + S[1, 5] * S[1, 5]), 4);
        string[] Bias = File.ReadAllText(Path.Combine(Dir, "thru.DCs2p")).Split('\t');
        Assert.Equal(9, Bias.Length);
        // CH1 0.5 V into 10 kOhm; CH2 at 2 V carries 2 mA plus 50 times CH1's 0.05 mA.
        Assert.Equal(0.5, double.Parse(Bias[1]), 6);
        Assert.Equal(4.5, double.Parse(Bias[7]), 6);
    }

    [Fact]
    public void W1PSlotWritesWavesAndTheBiasFile()
    {
        string Dir = MeasureSlot("load.w1p", 0);
        RealMatrix W = new RealMatrix(1, 1);
        W.Read(Path.Combine(Dir, "load.w1p"));
        Assert.Equal(5, W.NCols);
        // a1 is the unit incident wave, b1 the small reflection.
        Assert.Equal(1.0, W[1, 2], 9);
        Assert.Equal(0.05, System.Math.Sqrt(W[1, 4] * W[1, 4] + W[1, 5] * W[1, 5]), 6);
        Assert.Equal(5, File.ReadAllText(Path.Combine(Dir, "load.DCw1p")).Split('\t').Length);
    }
}
