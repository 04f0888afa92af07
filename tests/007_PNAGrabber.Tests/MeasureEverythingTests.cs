using System.IO;
using System.Windows.Forms;
using Xunit;

// Measure All as -r runs it, on the simulated analyser: the temporary files of a .w2p slot and of a one source port at
// a time .s2p slot are deleted and the slot after them is measured.
public class MeasureEverythingTests
{
    [Fact]
    public void W2PAndOnePortAtATimeS2PSlotsAreFollowedByTheNextSlot()
    {
        string Dir = Path.Combine(Path.GetTempPath(), "pnagrabber_" + Path.GetRandomFileName());
        Directory.CreateDirectory(Dir);
        PNAGrabber.PNAGrabber Form = new PNAGrabber.PNAGrabber();
        Form.Show();
        Form.SetDefDir = Dir;
        Form["1", 0] = "dut.w2p";
        Form["2", 2] = "dut.s2p";
        Form["3", 0] = "next.s2p";
        // The one-port-at-a-time slot pauses for the standard to be moved; OK is pressed.
        Timer Ok = new Timer { Interval = 50 };
        Ok.Tick += (s, e) => { foreach (Form f in Application.OpenForms) if (f.Modal && f.GetType().Name == "MessageBoxForm") { f.Close(); break; } };
        Ok.Start();
        Form.MeasureEverything();
        Ok.Dispose();
        Assert.True(Form.Enabled);
        Form.Dispose();
        Assert.True(File.Exists(Path.Combine(Dir, "dut.w2p")));
        Assert.True(File.Exists(Path.Combine(Dir, "dut.s2p")));
        Assert.True(File.Exists(Path.Combine(Dir, "next.s2p")));
    }

    [Fact]
    public void MeasureAllStaysOffWhileTheGPIBAddressIsNotNumeric()
    {
        PNAGrabber.PNAGrabber Form = new PNAGrabber.PNAGrabber();
        Form.Show();
        Form.SetDefDir = Path.GetTempPath();
        Form["1", 0] = "dut.s2p";
        Assert.True(Form.MeasureAll.Enabled);
        Form.GPIBAddress.Text = "sixteen";
        Assert.Equal("GPIB address is not numeric.", Form.ToolStripStatusLabel1.Text);
        Assert.False(Form.MeasureAll.Enabled);
        Assert.False(Form.MeasureAllFrontPanel.Enabled);
        Form.Dispose();
    }
}
