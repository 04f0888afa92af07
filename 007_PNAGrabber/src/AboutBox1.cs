/*
 * Builds an About dialog entirely in code, with a fixed border and centred on its parent form,
 * that shows the program name and the version from My.MyProject.Application.Info, with an OK
 * button docked below.
 */
using System.Windows.Forms;

namespace PNAGrabber
{
    /// <summary>
    /// The About box the Help menu opens: program name, version and the build it is based on.
    /// </summary>
    public class AboutBox1 : Form
    {
        public AboutBox1()
        {
            Text = "About PNA Grabber";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MaximizeBox = false;
            MinimizeBox = false;
            ClientSize = new System.Drawing.Size(360, 120);
            Label Info = new Label();
            Info.Dock = DockStyle.Fill;
            Info.Padding = new Padding(10);
            Info.Text = "PNA Grabber\r\nVersion " + My.MyProject.Application.Info.Version.ToString();
            Button OK = new Button();
            OK.Text = "OK";
            OK.Dock = DockStyle.Bottom;
            OK.DialogResult = DialogResult.OK;
            // Close also covers a modeless Show, where the button's DialogResult alone would not
            // close the form.
            OK.Click += (s, e) => Close();
            Controls.Add(Info);
            Controls.Add(OK);
            AcceptButton = OK;
        }
    }
}
