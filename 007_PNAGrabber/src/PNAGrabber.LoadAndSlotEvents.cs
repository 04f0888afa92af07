/*
 * Handles form startup and the controls of the 14 measurement rows. PNAGrabber_Load sets default
 * selections while SuspendChangeHandler is true, joins command-line arguments into a setup path,
 * and can measure everything and close when a run switch is given. The ecs and pcs handlers copy a
 * row's first-column ECal or PCal text into its other three columns, using the same flag to block
 * re-entry. Button1_Click and PathSearch_Click set the shared DirectoryPath and a row's file name;
 * Button15_Click gathers one row's settings for MeasureStandard. Most handlers end in
 * RefreshScreen.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace PNAGrabber
{
    public partial class PNAGrabber : System.Windows.Forms.Form
    {
        /// <summary>
        /// Returns true when the lowercased extension, with any "_binary" removed, is one of seven
        /// data extensions. Example: "Run.W2P_binary" gives ".w2p" and true, while "Run.csv" gives
        /// false. A name with no extension gives "" and false.
        /// </summary>
        private bool CheckExt(string FileName)
        {
            int CheckExt = 0;
            string ext = System.IO.Path.GetExtension(FileName).ToLower().Replace("_binary", "");
            if ((ext == ".raw") | (ext == ".s1p") | (ext == ".s2p") | (ext == ".w1p") | (ext == ".w2p") | (ext == ".w3p") | (ext == ".w4p"))
                CheckExt += 1;
            return CheckExt >= 1;
        }
        /// <summary>
        /// Row file picker: the sender's Tag ("1" to "14") names the row. The chosen folder
        /// replaces DirectoryPath for all rows, and only the bare file name goes into that row's
        /// text box. An unrecognised Tag still updates the folder.
        /// </summary>
        private void Button1_Click(object sender, System.EventArgs e)
        {
            string tag = Conversions.ToString(NewLateBinding.LateGet(sender, null, "tag", new object[] {}, null, null, null));
            SaveFileDialog1.Title = "Select file name for measurement " + tag + ".";
            SaveFileDialog1.Filter = "Raw 2-Port Data File|*.raw|s1p Data File|*.s1p|s2p Data File|*.s2p|w1p Data File|*.w1p|w2p Data File|*.w2p|w3p Data File|*.w3p|w4p Data File|*.w4p|All Files|*.*";
            // FilterIndex is 1-based, so 3 preselects the s2p entry.
            SaveFileDialog1.FilterIndex = 3;
            // With the prompt off, picking an existing name raises no question; this method only
            // records the name and writes no file.
            SaveFileDialog1.OverwritePrompt = false;
            if (My.MyProject.Computer.FileSystem.DirectoryExists(CurrentSaveDirectory))
            {
                SaveFileDialog1.InitialDirectory = CurrentSaveDirectory;
            }
            // Clearing the name opens the dialog with an empty name instead of the previous pick.
            SaveFileDialog1.FileName = "";
            if (!(SaveFileDialog1.ShowDialog() == System.Windows.Forms.DialogResult.Cancel))
            {
                // All 14 rows share this one folder, so changing it here moves the target of every
                // row.
                DirectoryPath.Text = System.IO.Path.GetDirectoryName(SaveFileDialog1.FileName);
                string filenameonly = System.IO.Path.GetFileName(SaveFileDialog1.FileName);
                switch (tag)
                {
                    case "1":
                        {
                            TextBox1.Text = filenameonly;
                            break;
                        }

                    case "2":
                        {
                            TextBox2.Text = filenameonly;
                            break;
                        }

                    case "3":
                        {
                            TextBox3.Text = filenameonly;
                            break;
                        }

                    case "4":
                        {
                            TextBox4.Text = filenameonly;
                            break;
                        }

                    case "5":
                        {
                            TextBox5.Text = filenameonly;
                            break;
                        }

                    case "6":
                        {
                            TextBox6.Text = filenameonly;
                            break;
                        }

                    case "7":
                        {
                            TextBox7.Text = filenameonly;
                            break;
                        }

                    case "8":
                        {
                            TextBox8.Text = filenameonly;
                            break;
                        }

                    case "9":
                        {
                            TextBox9.Text = filenameonly;
                            break;
                        }

                    case "10":
                        {
                            TextBox10.Text = filenameonly;
                            break;
                        }

                    case "11":
                        {
                            TextBox11.Text = filenameonly;
                            break;
                        }

                    case "12":
                        {
                            TextBox12.Text = filenameonly;
                            break;
                        }

                    case "13":
                        {
                            TextBox13.Text = filenameonly;
                            break;
                        }

                    case "14":
                        {
                            TextBox14.Text = filenameonly;
                            break;
                        }
                }
                RefreshScreen();
            }
        }

        /// <summary>
        /// Changes only the shared folder; the row file names stay as typed and the screen is
        /// refreshed against the new folder.
        /// </summary>
        private void PathSearch_Click(object sender, System.EventArgs e)
        {
            if (!(FolderBrowserDialog1.ShowDialog() == System.Windows.Forms.DialogResult.Cancel))
            {
                DirectoryPath.Text = FolderBrowserDialog1.SelectedPath;
                RefreshScreen();
            }
        }

        /// <summary>
        /// Startup: applies default selections, reads the command line, optionally opens a setup
        /// file, then enables change handling, refreshes, and sets E-Cal state. In run mode it
        /// measures and closes.
        /// </summary>
        private void PNAGrabber_Load(object sender, System.EventArgs e)
        {
            // Held true while defaults and any setup file are applied, so handlers that test it
            // skip their work. It is released just before the first RefreshScreen.
            SuspendChangeHandler = true;

            // Set defaults
            this.CorrectionONToolStripComboBox.SelectedIndex = 0;
            // Identity port map: index k−1 maps port k to instrument port k, because the measuring
            // code adds 1.
            this.PortMapP1.SelectedIndex = 0;
            this.PortMapP2.SelectedIndex = 1;
            this.PortMapP3.SelectedIndex = 2;
            this.PortMapP4.SelectedIndex = 3;
            this.CommunicationsMedia.SelectedIndex = 0;
            this.ECalModuleTypeComboBox.SelectedIndex = 1;
            // Index 1 makes port 2 the reference port in the LSNA routines.
            this.LSNA_CG_Port.SelectedIndex = 1;
            this.CH1_Force.SelectedIndex = 0;
            this.CH2_Force.SelectedIndex = 0;
            this.CH1_CurrentRange.SelectedIndex = 0;
            this.CH2_CurrentRange.SelectedIndex = 0;
            this.CH1_VoltageRange.SelectedIndex = 0;
            this.CH2_VoltageRange.SelectedIndex = 0;
            this.BiasNormalization.SelectedIndex = 0;
            this.WaveNormalization.SelectedIndex = 0;
            this.PNAXToolStripComboBox.SelectedIndex = 0;
            // Pair indices 0, 2, 4 and 6: for source port k, NormalizeFundamental uses pair 2(k−1)
            // of that port's block. In the MeasAllLSNADataSegments layout this is the first ("a")
            // pair of the To = k sub-block. Example: NPorts 2, port 2 gives column 2 + 8 + 4 = 14.
            this.FundPhaseNormSource1.SelectedIndex = 0;
            this.FundPhaseNormSource2.SelectedIndex = 2;
            this.FundPhaseNormSource3.SelectedIndex = 4;
            this.FundPhaseNormSource4.SelectedIndex = 6;
            {
                string CommandLine = "";
                // Arguments other than the run switches are rejoined with single spaces, which
                // restores a path split at spaces. Example: "C:\My", "Setups\x.pnagrabber", "-r"
                // gives "C:\My Setups\x.pnagrabber" plus run mode. A run of spaces in the path
                // becomes one space.
                foreach (var arg in My.MyProject.Application.CommandLineArgs)
                {
                    if (arg == "-r" | arg == "--run" | arg == "/r")
                    {
                        runAndClose = true;
                    }
                    else
                    {
                        if (CommandLine != "") CommandLine += " ";
                        CommandLine += arg;
                    }
                }
                // The file is opened only if it exists and its extension contains "pnagrabber";
                // otherwise the defaults stay.
                if ((My.MyProject.Computer.FileSystem.FileExists(CommandLine)) && (Strings.InStr(System.IO.Path.GetExtension(CommandLine).ToLower(), "pnagrabber", CompareMethod.Binary) > 0))
                {
                    myOpenMenu(CommandLine);
                }
            }
            this.SuspendChangeHandler = false;
            RefreshScreen();
            // Re-evaluates E-Cal state after any setup file has been applied.
            ECalPasswordChanged();
            GroupBox1.Visible = true;
            // In run mode, MeasureEverything runs inside Load and the form then closes, whether or
            // not a setup file was opened.
            if (runAndClose)
            {
                MeasureEverything();
                this.Close();
            }
        }

        /// <summary>
        /// Any change in row 1's standard selection only triggers a screen refresh.
        /// </summary>
        private void ComboBox1_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            RefreshScreen();
        }

        /// <summary>
        /// Shared handler for name fields; it only refreshes.
        /// </summary>
        private void Names_Changed(object sender, System.EventArgs e)
        {
            RefreshScreen();
        }														// Names_Changed

        /// <summary>
        /// Row 1: copies ecs1_1 into ecs2_1, ecs3_1 and ecs4_1, always from the column-1 box
        /// whatever the sender. Setting the other boxes' Text may raise their change events; with
        /// the flag already true, any such re-entry returns at once. RefreshScreen then runs once.
        /// </summary>
        private void ecs1_Changed(object sender, System.EventArgs e)
        {          // Need to make all combo moxes the same 
            if (SuspendChangeHandler == false)
            {
                SuspendChangeHandler = true;
                ecs2_1.Text = ecs1_1.Text;
                ecs3_1.Text = ecs1_1.Text;
                ecs4_1.Text = ecs1_1.Text;
                SuspendChangeHandler = false;
                RefreshScreen();
            }
        }

        /// <summary>
        /// Row 2: ecs1_2 drives the other three ECal boxes of the row. When the flag is already
        /// true, as during load, nothing is copied and no refresh happens.
        /// </summary>
        private void ecs2_Changed(object sender, System.EventArgs e)
        {          // Need to make all combo moxes the same 
            if (SuspendChangeHandler == false)
            {
                SuspendChangeHandler = true;
                ecs2_2.Text = ecs1_2.Text;
                ecs3_2.Text = ecs1_2.Text;
                ecs4_2.Text = ecs1_2.Text;
                SuspendChangeHandler = false;
                RefreshScreen();
            }
        }

        /// <summary>
        /// Row 3: same copy from ecs1_3. The flag is set back to false before the refresh, so later
        /// edits are handled again.
        /// </summary>
        private void ecs3_Changed(object sender, System.EventArgs e)
        {          // Need to make all combo moxes the same 
            if (SuspendChangeHandler == false)
            {
                SuspendChangeHandler = true;
                ecs2_3.Text = ecs1_3.Text;
                ecs3_3.Text = ecs1_3.Text;
                ecs4_3.Text = ecs1_3.Text;
                SuspendChangeHandler = false;
                RefreshScreen();
            }
        }

        /// <summary>
        /// Row 4: ecs1_4 copied across. Button15_Click reads all four boxes as ECal1–ECal4, so
        /// after this copy they carry the same text.
        /// </summary>
        private void ecs4_Changed(object sender, System.EventArgs e)
        {          // Need to make all combo moxes the same 
            if (SuspendChangeHandler == false)
            {
                SuspendChangeHandler = true;
                ecs2_4.Text = ecs1_4.Text;
                ecs3_4.Text = ecs1_4.Text;
                ecs4_4.Text = ecs1_4.Text;
                SuspendChangeHandler = false;
                RefreshScreen();
            }
        }

        /// <summary>
        /// Row 5: copies ecs1_5 into ecs2_5 to ecs4_5, with the same re-entry guard.
        /// </summary>
        private void ecs5_Changed(object sender, System.EventArgs e)
        {          // Need to make all combo moxes the same 
            if (SuspendChangeHandler == false)
            {
                SuspendChangeHandler = true;
                ecs2_5.Text = ecs1_5.Text;
                ecs3_5.Text = ecs1_5.Text;
                ecs4_5.Text = ecs1_5.Text;
                SuspendChangeHandler = false;
                RefreshScreen();
            }
        }

        /// <summary>
        /// Row 6: the source is ecs1_6 even if the event comes from another box of the row.
        /// </summary>
        private void ecs6_Changed(object sender, System.EventArgs e)
        {          // Need to make all combo moxes the same 
            if (SuspendChangeHandler == false)
            {
                SuspendChangeHandler = true;
                ecs2_6.Text = ecs1_6.Text;
                ecs3_6.Text = ecs1_6.Text;
                ecs4_6.Text = ecs1_6.Text;
                SuspendChangeHandler = false;
                RefreshScreen();
            }
        }

        /// <summary>
        /// Row 7: ecs1_7 copied to columns 2–4, then one refresh.
        /// </summary>
        private void ecs7_Changed(object sender, System.EventArgs e)
        {          // Need to make all combo moxes the same 
            if (SuspendChangeHandler == false)
            {
                SuspendChangeHandler = true;
                ecs2_7.Text = ecs1_7.Text;
                ecs3_7.Text = ecs1_7.Text;
                ecs4_7.Text = ecs1_7.Text;
                SuspendChangeHandler = false;
                RefreshScreen();
            }
        }

        /// <summary>
        /// Row 8: same pattern; nothing happens while SuspendChangeHandler is true.
        /// </summary>
        private void ecs8_Changed(object sender, System.EventArgs e)
        {          // Need to make all combo moxes the same 
            if (SuspendChangeHandler == false)
            {
                SuspendChangeHandler = true;
                ecs2_8.Text = ecs1_8.Text;
                ecs3_8.Text = ecs1_8.Text;
                ecs4_8.Text = ecs1_8.Text;
                SuspendChangeHandler = false;
                RefreshScreen();
            }
        }

        /// <summary>
        /// Row 9: copies ecs1_9 across and refreshes once.
        /// </summary>
        private void ecs9_Changed(object sender, System.EventArgs e)
        {          // Need to make all combo moxes the same 
            if (SuspendChangeHandler == false)
            {
                SuspendChangeHandler = true;
                ecs2_9.Text = ecs1_9.Text;
                ecs3_9.Text = ecs1_9.Text;
                ecs4_9.Text = ecs1_9.Text;
                SuspendChangeHandler = false;
                RefreshScreen();
            }
        }

        /// <summary>
        /// Row 10: ecs1_10 drives ecs2_10, ecs3_10 and ecs4_10.
        /// </summary>
        private void ecs10_Changed(object sender, System.EventArgs e)
        {          // Need to make all combo moxes the same 
            if (SuspendChangeHandler == false)
            {
                SuspendChangeHandler = true;
                ecs2_10.Text = ecs1_10.Text;
                ecs3_10.Text = ecs1_10.Text;
                ecs4_10.Text = ecs1_10.Text;
                SuspendChangeHandler = false;
                RefreshScreen();
            }
        }

        /// <summary>
        /// Row 11: same guarded copy from column 1.
        /// </summary>
        private void ecs11_Changed(object sender, System.EventArgs e)
        {          // Need to make all combo moxes the same 
            if (SuspendChangeHandler == false)
            {
                SuspendChangeHandler = true;
                ecs2_11.Text = ecs1_11.Text;
                ecs3_11.Text = ecs1_11.Text;
                ecs4_11.Text = ecs1_11.Text;
                SuspendChangeHandler = false;
                RefreshScreen();
            }
        }

        /// <summary>
        /// Row 12: same guarded copy; the refresh follows only when the copy ran.
        /// </summary>
        private void ecs12_Changed(object sender, System.EventArgs e)
        {          // Need to make all combo moxes the same 
            if (SuspendChangeHandler == false)
            {
                SuspendChangeHandler = true;
                ecs2_12.Text = ecs1_12.Text;
                ecs3_12.Text = ecs1_12.Text;
                ecs4_12.Text = ecs1_12.Text;
                SuspendChangeHandler = false;
                RefreshScreen();
            }
        }

        /// <summary>
        /// Row 13: ecs1_13 copied to the other three ECal boxes.
        /// </summary>
        private void ecs13_Changed(object sender, System.EventArgs e)
        {          // Need to make all combo moxes the same 
            if (SuspendChangeHandler == false)
            {
                SuspendChangeHandler = true;
                ecs2_13.Text = ecs1_13.Text;
                ecs3_13.Text = ecs1_13.Text;
                ecs4_13.Text = ecs1_13.Text;
                SuspendChangeHandler = false;
                RefreshScreen();
            }
        }

        /// <summary>
        /// Row 14, the last row: copies ecs1_14 across with the same guard.
        /// </summary>
        private void ecs14_Changed(object sender, System.EventArgs e)
        {          // Need to make all combo moxes the same 
            if (SuspendChangeHandler == false)
            {
                SuspendChangeHandler = true;
                ecs2_14.Text = ecs1_14.Text;
                ecs3_14.Text = ecs1_14.Text;
                ecs4_14.Text = ecs1_14.Text;
                SuspendChangeHandler = false;
                RefreshScreen();
            }
        }

        /// <summary>
        /// PCal version for row 1: copies pcs1_1 into pcs2_1, pcs3_1 and pcs4_1 under the same
        /// re-entry guard. Button15_Click passes these four as PCal1–PCal4.
        /// </summary>
        private void pcs1_Changed(object sender, System.EventArgs e)
        {          // Need to make all combo moxes the same 
            if (SuspendChangeHandler == false)
            {
                SuspendChangeHandler = true;
                pcs2_1.Text = pcs1_1.Text;
                pcs3_1.Text = pcs1_1.Text;
                pcs4_1.Text = pcs1_1.Text;
                SuspendChangeHandler = false;
                RefreshScreen();
            }
        }

        /// <summary>
        /// Row 2 PCal: pcs1_2 drives the row's other three PCal boxes.
        /// </summary>
        private void pcs2_Changed(object sender, System.EventArgs e)
        {          // Need to make all combo moxes the same 
            if (SuspendChangeHandler == false)
            {
                SuspendChangeHandler = true;
                pcs2_2.Text = pcs1_2.Text;
                pcs3_2.Text = pcs1_2.Text;
                pcs4_2.Text = pcs1_2.Text;
                SuspendChangeHandler = false;
                RefreshScreen();
            }
        }

        /// <summary>
        /// Row 3 PCal: same guarded copy; it is skipped while defaults load.
        /// </summary>
        private void pcs3_Changed(object sender, System.EventArgs e)
        {          // Need to make all combo moxes the same 
            if (SuspendChangeHandler == false)
            {
                SuspendChangeHandler = true;
                pcs2_3.Text = pcs1_3.Text;
                pcs3_3.Text = pcs1_3.Text;
                pcs4_3.Text = pcs1_3.Text;
                SuspendChangeHandler = false;
                RefreshScreen();
            }
        }

        /// <summary>
        /// Row 4 PCal: always copies from the column-1 box, whatever the sender.
        /// </summary>
        private void pcs4_Changed(object sender, System.EventArgs e)
        {          // Need to make all combo moxes the same 
            if (SuspendChangeHandler == false)
            {
                SuspendChangeHandler = true;
                pcs2_4.Text = pcs1_4.Text;
                pcs3_4.Text = pcs1_4.Text;
                pcs4_4.Text = pcs1_4.Text;
                SuspendChangeHandler = false;
                RefreshScreen();
            }
        }

        /// <summary>
        /// Row 5 PCal: copy, clear the flag, then refresh once.
        /// </summary>
        private void pcs5_Changed(object sender, System.EventArgs e)
        {          // Need to make all combo moxes the same 
            if (SuspendChangeHandler == false)
            {
                SuspendChangeHandler = true;
                pcs2_5.Text = pcs1_5.Text;
                pcs3_5.Text = pcs1_5.Text;
                pcs4_5.Text = pcs1_5.Text;
                SuspendChangeHandler = false;
                RefreshScreen();
            }
        }

        /// <summary>
        /// Row 6 PCal: pcs1_6 copied to columns 2–4.
        /// </summary>
        private void pcs6_Changed(object sender, System.EventArgs e)
        {          // Need to make all combo moxes the same 
            if (SuspendChangeHandler == false)
            {
                SuspendChangeHandler = true;
                pcs2_6.Text = pcs1_6.Text;
                pcs3_6.Text = pcs1_6.Text;
                pcs4_6.Text = pcs1_6.Text;
                SuspendChangeHandler = false;
                RefreshScreen();
            }
        }

        /// <summary>
        /// Row 7 PCal: same pattern as the ECal copy of this row.
        /// </summary>
        private void pcs7_Changed(object sender, System.EventArgs e)
        {          // Need to make all combo moxes the same 
            if (SuspendChangeHandler == false)
            {
                SuspendChangeHandler = true;
                pcs2_7.Text = pcs1_7.Text;
                pcs3_7.Text = pcs1_7.Text;
                pcs4_7.Text = pcs1_7.Text;
                SuspendChangeHandler = false;
                RefreshScreen();
            }
        }

        /// <summary>
        /// Row 8 PCal: nothing happens while SuspendChangeHandler is true.
        /// </summary>
        private void pcs8_Changed(object sender, System.EventArgs e)
        {          // Need to make all combo moxes the same 
            if (SuspendChangeHandler == false)
            {
                SuspendChangeHandler = true;
                pcs2_8.Text = pcs1_8.Text;
                pcs3_8.Text = pcs1_8.Text;
                pcs4_8.Text = pcs1_8.Text;
                SuspendChangeHandler = false;
                RefreshScreen();
            }
        }

        /// <summary>
        /// Row 9 PCal: pcs1_9 copied across.
        /// </summary>
        private void pcs9_Changed(object sender, System.EventArgs e)
        {          // Need to make all combo moxes the same 
            if (SuspendChangeHandler == false)
            {
                SuspendChangeHandler = true;
                pcs2_9.Text = pcs1_9.Text;
                pcs3_9.Text = pcs1_9.Text;
                pcs4_9.Text = pcs1_9.Text;
                SuspendChangeHandler = false;
                RefreshScreen();
            }
        }

        /// <summary>
        /// Row 10 PCal: same guarded copy.
        /// </summary>
        private void pcs10_Changed(object sender, System.EventArgs e)
        {          // Need to make all combo moxes the same 
            if (SuspendChangeHandler == false)
            {
                SuspendChangeHandler = true;
                pcs2_10.Text = pcs1_10.Text;
                pcs3_10.Text = pcs1_10.Text;
                pcs4_10.Text = pcs1_10.Text;
                SuspendChangeHandler = false;
                RefreshScreen();
            }
        }

        /// <summary>
        /// Row 11 PCal: pcs1_11 drives pcs2_11 to pcs4_11.
        /// </summary>
        private void pcs11_Changed(object sender, System.EventArgs e)
        {          // Need to make all combo moxes the same 
            if (SuspendChangeHandler == false)
            {
                SuspendChangeHandler = true;
                pcs2_11.Text = pcs1_11.Text;
                pcs3_11.Text = pcs1_11.Text;
                pcs4_11.Text = pcs1_11.Text;
                SuspendChangeHandler = false;
                RefreshScreen();
            }
        }

        /// <summary>
        /// Row 12 PCal: same guarded copy and single refresh.
        /// </summary>
        private void pcs12_Changed(object sender, System.EventArgs e)
        {          // Need to make all combo moxes the same 
            if (SuspendChangeHandler == false)
            {
                SuspendChangeHandler = true;
                pcs2_12.Text = pcs1_12.Text;
                pcs3_12.Text = pcs1_12.Text;
                pcs4_12.Text = pcs1_12.Text;
                SuspendChangeHandler = false;
                RefreshScreen();
            }
        }

        /// <summary>
        /// Row 13 PCal: copies from column 1 only.
        /// </summary>
        private void pcs13_Changed(object sender, System.EventArgs e)
        {          // Need to make all combo moxes the same 
            if (SuspendChangeHandler == false)
            {
                SuspendChangeHandler = true;
                pcs2_13.Text = pcs1_13.Text;
                pcs3_13.Text = pcs1_13.Text;
                pcs4_13.Text = pcs1_13.Text;
                SuspendChangeHandler = false;
                RefreshScreen();
            }
        }

        /// <summary>
        /// Row 14 PCal: last row of the copy handlers.
        /// </summary>
        private void pcs14_Changed(object sender, System.EventArgs e)
        {          // Need to make all combo moxes the same 
            if (SuspendChangeHandler == false)
            {
                SuspendChangeHandler = true;
                pcs2_14.Text = pcs1_14.Text;
                pcs3_14.Text = pcs1_14.Text;
                pcs4_14.Text = pcs1_14.Text;
                SuspendChangeHandler = false;
                RefreshScreen();
            }
        }

        /// <summary>
        /// Power-meter selection change only triggers a screen refresh.
        /// </summary>
        private void PMSelect_changed(object sender, System.EventArgs e)
        {
            // Refresh Screen
            RefreshScreen();
        }

        /// <summary>
        /// Measure button for one row: the Tag picks which row's file name, standard index, four
        /// ECal, four PCal and two bias texts go to MeasureStandard. An unrecognised Tag leaves
        /// StandardNumber at −1 and all strings empty.
        /// </summary>
        private void Button15_Click(object sender, System.EventArgs e)
        {
            string tag = Conversions.ToString(NewLateBinding.LateGet(sender, null, "tag", new object[] {}, null, null, null));
            string newname = "";
            int StandardNumber = -1;
            string ECal1 = "", ECal2 = "", ECal3 = "", ECal4 = "";
            string PCal1 = "", PCal2 = "", PCal3 = "", PCal4 = "";
            string Bias1 = "", Bias2 = "";
            switch (tag)
            {
                case "1":
                    {
                        newname = TextBox1.Text;
                        // The row's combo SelectedIndex is the standard number, −1 when none is
                        // chosen.
                        StandardNumber = ComboBox1.SelectedIndex;
                        ECal1 = ecs1_1.Text;
                        ECal2 = ecs2_1.Text;
                        ECal3 = ecs3_1.Text;
                        ECal4 = ecs4_1.Text;
                        PCal1 = pcs1_1.Text;
                        PCal2 = pcs2_1.Text;
                        PCal3 = pcs3_1.Text;
                        PCal4 = pcs4_1.Text;
                        Bias1 = bcs1_1.Text;
                        Bias2 = bcs2_1.Text;
                        break;
                    }

                case "2":
                    {
                        newname = TextBox2.Text;
                        StandardNumber = ComboBox2.SelectedIndex;
                        ECal1 = ecs1_2.Text;
                        ECal2 = ecs2_2.Text;
                        ECal3 = ecs3_2.Text;
                        ECal4 = ecs4_2.Text;
                        PCal1 = pcs1_2.Text;
                        PCal2 = pcs2_2.Text;
                        PCal3 = pcs3_2.Text;
                        PCal4 = pcs4_2.Text;
                        Bias1 = bcs1_2.Text;
                        Bias2 = bcs2_2.Text;
                        break;
                    }

                case "3":
                    {
                        newname = TextBox3.Text;
                        StandardNumber = ComboBox3.SelectedIndex;
                        ECal1 = ecs1_3.Text;
                        ECal2 = ecs2_3.Text;
                        ECal3 = ecs3_3.Text;
                        ECal4 = ecs4_3.Text;
                        PCal1 = pcs1_3.Text;
                        PCal2 = pcs2_3.Text;
                        PCal3 = pcs3_3.Text;
                        PCal4 = pcs4_3.Text;
                        Bias1 = bcs1_3.Text;
                        Bias2 = bcs2_3.Text;
                        break;
                    }

                case "4":
                    {
                        newname = TextBox4.Text;
                        StandardNumber = ComboBox4.SelectedIndex;
                        ECal1 = ecs1_4.Text;
                        ECal2 = ecs2_4.Text;
                        ECal3 = ecs3_4.Text;
                        ECal4 = ecs4_4.Text;
                        PCal1 = pcs1_4.Text;
                        PCal2 = pcs2_4.Text;
                        PCal3 = pcs3_4.Text;
                        PCal4 = pcs4_4.Text;
                        Bias1 = bcs1_4.Text;
                        Bias2 = bcs2_4.Text;
                        break;
                    }

                case "5":
                    {
                        newname = TextBox5.Text;
                        StandardNumber = ComboBox5.SelectedIndex;
                        ECal1 = ecs1_5.Text;
                        ECal2 = ecs2_5.Text;
                        ECal3 = ecs3_5.Text;
                        ECal4 = ecs4_5.Text;
                        PCal1 = pcs1_5.Text;
                        PCal2 = pcs2_5.Text;
                        PCal3 = pcs3_5.Text;
                        PCal4 = pcs4_5.Text;
                        Bias1 = bcs1_5.Text;
                        Bias2 = bcs2_5.Text;
                        break;
                    }

                case "6":
                    {
                        newname = TextBox6.Text;
                        StandardNumber = ComboBox6.SelectedIndex;
                        ECal1 = ecs1_6.Text;
                        ECal2 = ecs2_6.Text;
                        ECal3 = ecs3_6.Text;
                        ECal4 = ecs4_6.Text;
                        PCal1 = pcs1_6.Text;
                        PCal2 = pcs2_6.Text;
                        PCal3 = pcs3_6.Text;
                        PCal4 = pcs4_6.Text;
                        Bias1 = bcs1_6.Text;
                        Bias2 = bcs2_6.Text;
                        break;
                    }

                case "7":
                    {
                        newname = TextBox7.Text;
                        StandardNumber = ComboBox7.SelectedIndex;
                        ECal1 = ecs1_7.Text;
                        ECal2 = ecs2_7.Text;
                        ECal3 = ecs3_7.Text;
                        ECal4 = ecs4_7.Text;
                        PCal1 = pcs1_7.Text;
                        PCal2 = pcs2_7.Text;
                        PCal3 = pcs3_7.Text;
                        PCal4 = pcs4_7.Text;
                        Bias1 = bcs1_7.Text;
                        Bias2 = bcs2_7.Text;
                        break;
                    }

                case "8":
                    {
                        newname = TextBox8.Text;
                        StandardNumber = ComboBox8.SelectedIndex;
                        ECal1 = ecs1_8.Text;
                        ECal2 = ecs2_8.Text;
                        ECal3 = ecs3_8.Text;
                        ECal4 = ecs4_8.Text;
                        PCal1 = pcs1_8.Text;
                        PCal2 = pcs2_8.Text;
                        PCal3 = pcs3_8.Text;
                        PCal4 = pcs4_8.Text;
                        Bias1 = bcs1_8.Text;
                        Bias2 = bcs2_8.Text;
                        break;
                    }

                case "9":
                    {
                        newname = TextBox9.Text;
                        StandardNumber = ComboBox9.SelectedIndex;
                        ECal1 = ecs1_9.Text;
                        ECal2 = ecs2_9.Text;
                        ECal3 = ecs3_9.Text;
                        ECal4 = ecs4_9.Text;
                        PCal1 = pcs1_9.Text;
                        PCal2 = pcs2_9.Text;
                        PCal3 = pcs3_9.Text;
                        PCal4 = pcs4_9.Text;
                        Bias1 = bcs1_9.Text;
                        Bias2 = bcs2_9.Text;
                        break;
                    }

                case "10":
                    {
                        newname = TextBox10.Text;
                        StandardNumber = ComboBox10.SelectedIndex;
                        ECal1 = ecs1_10.Text;
                        ECal2 = ecs2_10.Text;
                        ECal3 = ecs3_10.Text;
                        ECal4 = ecs4_10.Text;
                        PCal1 = pcs1_10.Text;
                        PCal2 = pcs2_10.Text;
                        PCal3 = pcs3_10.Text;
                        PCal4 = pcs4_10.Text;
                        Bias1 = bcs1_10.Text;
                        Bias2 = bcs2_10.Text;
                        break;
                    }

                case "11":
                    {
                        newname = TextBox11.Text;
                        StandardNumber = ComboBox11.SelectedIndex;
                        ECal1 = ecs1_11.Text;
                        ECal2 = ecs2_11.Text;
                        ECal3 = ecs3_11.Text;
                        ECal4 = ecs4_11.Text;
                        PCal1 = pcs1_11.Text;
                        PCal2 = pcs2_11.Text;
                        PCal3 = pcs3_11.Text;
                        PCal4 = pcs4_11.Text;
                        Bias1 = bcs1_11.Text;
                        Bias2 = bcs2_11.Text;
                        break;
                    }

                case "12":
                    {
                        newname = TextBox12.Text;
                        StandardNumber = ComboBox12.SelectedIndex;
                        ECal1 = ecs1_12.Text;
                        ECal2 = ecs2_12.Text;
                        ECal3 = ecs3_12.Text;
                        ECal4 = ecs4_12.Text;
                        PCal1 = pcs1_12.Text;
                        PCal2 = pcs2_12.Text;
                        PCal3 = pcs3_12.Text;
                        PCal4 = pcs4_12.Text;
                        Bias1 = bcs1_12.Text;
                        Bias2 = bcs2_12.Text;
                        break;
                    }

                case "13":
                    {
                        newname = TextBox13.Text;
                        StandardNumber = ComboBox13.SelectedIndex;
                        ECal1 = ecs1_13.Text;
                        ECal2 = ecs2_13.Text;
                        ECal3 = ecs3_13.Text;
                        ECal4 = ecs4_13.Text;
                        PCal1 = pcs1_13.Text;
                        PCal2 = pcs2_13.Text;
                        PCal3 = pcs3_13.Text;
                        PCal4 = pcs4_13.Text;
                        Bias1 = bcs1_13.Text;
                        Bias2 = bcs2_13.Text;
                        break;
                    }

                case "14":
                    {
                        newname = TextBox14.Text;
                        StandardNumber = ComboBox14.SelectedIndex;
                        ECal1 = ecs1_14.Text;
                        ECal2 = ecs2_14.Text;
                        ECal3 = ecs3_14.Text;
                        ECal4 = ecs4_14.Text;
                        PCal1 = pcs1_14.Text;
                        PCal2 = pcs2_14.Text;
                        PCal3 = pcs3_14.Text;
                        PCal4 = pcs4_14.Text;
                        Bias1 = bcs1_14.Text;
                        Bias2 = bcs2_14.Text;
                        break;
                    }
            }
            newname = DirectoryPath.Text + "\\" + newname;
            // The arguments go in the order name, standard, ECal1–4, Bias1–2, then PCal1–4, which
            // differs from the order they were gathered.
            MeasureStandard(DirectoryPath.Text + @"\" + newname, StandardNumber, ECal1, ECal2, ECal3, ECal4, Bias1, Bias2, PCal1, PCal2, PCal3, PCal4);
            // The form is set enabled after MeasureStandard returns, then the screen is refreshed.
            Enabled = true;
            RefreshScreen();
        }
    }
}
