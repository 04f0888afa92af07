/*
 * Drives the main form's menu-file handling and its link to a bias supply and a live monitor
 * window. Save and open go through MenuModule, which writes or reads every control under
 * MenuStrip1; the form then updates its title, MenuFile and CurrentSaveDirectory to match. Opening
 * a file records the bias-channel settings first, and a supply that was already configured stays
 * marked configured only if the load left those settings unchanged. A separate monitor form runs
 * its own message loop, and a set of lock objects with matching flags coordinates it with this
 * form, most visibly when the program exits.
 */
using System;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.VisualBasic;
using U2722Alib ;
using System.Xml ;
using System.IO ;
using System.Threading ;
using System.Windows.Forms;
using Complex_Number_Class;
using CustomFormControls;
using Measurement ;

namespace PNAGrabber
{
	public partial class PNAGrabber : System.Windows.Forms.Form
	{
		public PNAGrabber()
		{
			// The Load handler is attached before InitializeComponent runs, so it is already wired
			// when the form is first shown.
			this.Load += new System.EventHandler(this.PNAGrabber_Load);

            // Each worker-thread flag has its own lock object, and the flag is read or written
            // only while that lock is held.
            this.runRTdispFlagLock = new Object();
            this.runRTdispFormWorkerThread = false;

            this.terminateRTdispFlagLock = new Object();
            this.terminateRTdispFormWorkerThread = false;

            this.busyRTdispFlagLock = new Object();
            this.busyRTdispFormWorkerThread = false;

            // biasIO_Flag is used only as a lock object and never holds a value; the exit path
            // holds it across Close.
            this.biasIO_Flag = new Object();

            CurrentSaveDirectory = "";
            MenuFile = "";
            ArchiveDoc = null;
            // SuspendChangeHandler starts true and, in the code here, is cleared only after a menu
            // has been loaded by myOpenMenu.
            SuspendChangeHandler = true;
            ECalEnabled = false;
            SupressMessages = false;
            myDebugOn = false;
            myDebugECalOn = false;
            BiasSupplyConfigured = false;
            CorrectionMechanismList = null;
            runAndClose = false;
            myU2722A = null;
			//This call is required by the Windows Form Designer.
			InitializeComponent();
			// This has to come after InitializeComponent, because it works on menu items that the
			// designer code creates.
			MenuModule.CheckOnClickWithSubMenus(this);
		}

        //**********************************************************************

        public string PNAGrabber_Version
        {
            get
            {
                return "Based on MUF 1_02_1000 updated by JQD 9Feb2016";
            }
        }

        //**********************************************************************

        //**********************************************************************

        public void ApplyBiasLVwrapper(double bias1LV, 
                                        double bias2LV)
        {
            //--Wrapper to implement legacy calling scenario.  This is necessary
            //--since current values are not a parameter to the ApplyBias command.
            //------------------------------------
            double[] biasValsIfUsed = new double[4];
            // ApplyBias fills the four-element array by ref, but this wrapper throws the result
            // away, so callers get only the voltage behaviour.
            ApplyBias(bias1LV, bias2LV, ref biasValsIfUsed);
        }

        //**********************************************************************

        //**********************************************************************

        public int CH1biasState
        {
            get
            {
                // This is the raw selected index, so it is -1 when nothing is selected; the
                // open-menu check treats -1 the same as 0.
                return CH1_Force.SelectedIndex;
            }
        }

        //**********************************************************************

        //**********************************************************************

        public int CH2biasState
        {
            get
            {
                return CH2_Force.SelectedIndex;
            }
        }

        //**********************************************************************

        //**********************************************************************

        public string SetDefDir
        {
            set
            {
                // There is no getter; the path goes straight into the text box, and RefreshScreen
                // then updates the rest of the display.
                DirectoryPath.Text = value;
                RefreshScreen();
            }
        }

        //**********************************************************************
        private void StartU2722Amonitor()
        {
            RTdispForm = new U2722Amonitor();
            // Application.Run blocks the calling thread until the monitor form closes, so this
            // method is meant to be the body of its own thread.
            System.Windows.Forms.Application.Run(this.RTdispForm);
        }

        private void SaveToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
        {
            SaveNow(false);
        }

        //**********************************************************************

        //**********************************************************************

        private void SaveAsToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
        {
            SaveNow(true);
        }

        //**********************************************************************

        //**********************************************************************

        private void SaveNow(bool SaveAs)
        {
            string DefExt = "pnagrabber";
            string ProgramName = "PNA Grabber";

            // The dialog appears when the current menu file does not exist (this includes an empty
            // MenuFile) or when Save As was chosen. Otherwise the existing path is reused without
            // asking.
            if (!My.MyProject.Computer.FileSystem.FileExists(MenuFile) | SaveAs)
            {
                SaveFileDialog1.Title = "Save " + ProgramName + " menu.";
                SaveFileDialog1.Filter = "Menu File|*." + DefExt;
                SaveFileDialog1.DefaultExt = DefExt;
                SaveFileDialog1.FilterIndex = 1;
                // An overwrite prompt is shown whenever a file name is chosen in the dialog.
                SaveFileDialog1.OverwritePrompt = true;

                // An empty or deleted CurrentSaveDirectory fails this check, so the dialog then
                // keeps its own default folder and file name.
                if (My.MyProject.Computer.FileSystem.DirectoryExists(CurrentSaveDirectory))
                {
                    SaveFileDialog1.InitialDirectory = CurrentSaveDirectory;
                    if (MenuFile != "")
                    {
                        SaveFileDialog1.FileName = System.IO.Path.GetFileName(MenuFile);
                    }
                    else
                    {
                        SaveFileDialog1.FileName = "";
                    }
                }

                if (SaveFileDialog1.ShowDialog() != DialogResult.Cancel)
                {
                    // Both strings are lowercased so the comparison ignores case. InStr returns a
                    // 1-based position, or 0 if not found, so any result above 0 means the chosen
                    // path contains the temp directory somewhere.
                    string TmpDir = System.IO.Path.GetTempPath().ToLower(); 
                    if (Strings.InStr(SaveFileDialog1.FileName.ToLower(), TmpDir) > 0)
                    {
                        if (Interaction.MsgBox("You are trying to save to the temporary directory.\r\nThe menu may have been created to allow you to browse an archive file.\r\nIf you wish to update an archive, save the menu and later drag and drop it into the front panel of the open archive.\r\nDo you wish to continue with the menu save?", MsgBoxStyle.Question | MsgBoxStyle.OkCancel, ProgramName) == MsgBoxResult.Cancel)
                        {
                            return;
                        }
                    }
                    // MenuFile changes only after the dialog and any temp-folder warning have been
                    // accepted; cancelling either one leaves the previous file in place.
                    MenuFile = SaveFileDialog1.FileName;
                }
                else
                {
                    return;
                }
            }
            else
            {
                //--This block of code checks to see if the user wants to save to the
                //--temporary folder.  This situation can occur when the user is 
                //--browsing a file archive and has done a menu save as operation.
                string TmpDir = System.IO.Path.GetTempPath().ToLower(); 
                if (Strings.InStr(MenuFile.ToLower(), TmpDir) > 0)
                {
                    if (Interaction.MsgBox("You are trying to save to the temporary directory.\r\nThe menu may have been created to allow you to browse an archive file.\r\nIf you wish to update an archive, save the menu and later drag and drop it into the front panel of the open archive.\r\nDo you wish to continue with the menu save?", MsgBoxStyle.Question | MsgBoxStyle.OkCancel, ProgramName) == MsgBoxResult.Cancel)
                    {
                        return;
                    }
                }
            }

            // The application's assembly version is passed along so that it is stored with the
            // saved menu.
            string Version = My.MyProject.Application.Info.Version.ToString();
            System.Xml.XmlDocument MenuDoc = null;
            // MenuDoc is discarded after the call, while ArchiveDoc is passed by ref so that the
            // archive kept on the form can be updated by the save.
            CustomFormControls.MenuModule.SaveMenu(this, MenuStrip1, MenuFile, "MenuItem", ref MenuDoc, null, ref ArchiveDoc, Version, null);

            // The title is reset before the file name is appended, so repeated saves do not pile
            // names onto it.
            this.Text = ProgramName;
            if (MenuFile != "")
            {
                this.Text = this.Text + " - " + System.IO.Path.GetFileName(MenuFile);
                CurrentSaveDirectory = System.IO.Path.GetDirectoryName(MenuFile);
                FolderBrowserDialog1.SelectedPath = CurrentSaveDirectory;
            }
            RefreshScreen();

        }

        //**********************************************************************

        //**********************************************************************

        private void OpenToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
        {
            OpenFileDialog1.Title = "Open PNA Grabber menu.";
            OpenFileDialog1.Filter = "PNA Grabber Menu|*.pnagrabber|All Files|*.*";
            OpenFileDialog1.FileName = "";
            if (My.MyProject.Computer.FileSystem.DirectoryExists(CurrentSaveDirectory))
            {
                OpenFileDialog1.InitialDirectory = CurrentSaveDirectory;

            }
            if (OpenFileDialog1.ShowDialog() != DialogResult.Cancel)
            {
                // The bias settings are copied before loading because myOpenMenu overwrites these
                // controls with the values in the file.
                bool OriginalFlag = BiasSupplyConfigured;
                bool OriginalSetBias = SetBiasState.Enabled;
                int OriginalCH1VR = CH1_VoltageRange.SelectedIndex;
                int OriginalCH2VR = CH2_VoltageRange.SelectedIndex;
                int OriginalCH1CR = CH1_CurrentRange.SelectedIndex;
                int OriginalCH2CR = CH2_CurrentRange.SelectedIndex;
                int OriginalCH1F = CH1_Force.SelectedIndex;
                int OriginalCH2F = CH2_Force.SelectedIndex;
                double OriginalCH1V = Convert.ToDouble(CH1_VoltageLimit.Value);
                double OriginalCH2V = Convert.ToDouble(CH2_VoltageLimit.Value);
                double OriginalCH1C = Convert.ToDouble(CH1_CurrentLimit.Value);
                double OriginalCH2C = Convert.ToDouble(CH2_CurrentLimit.Value);

                myOpenMenu(OpenFileDialog1.FileName);

                // The comparison runs only if the supply was configured and the set-bias control
                // was enabled before the load.
                if (OriginalFlag)
                {
                    if (OriginalSetBias)
                    {
                        bool ChangedDetectedFlag = false;

                        if (OriginalCH1VR != CH1_VoltageRange.SelectedIndex)
                        {
                            ChangedDetectedFlag = true;
                        }
                        if (OriginalCH2VR != CH2_VoltageRange.SelectedIndex)
                        {
                            ChangedDetectedFlag = true;
                        }
                        if (OriginalCH1CR != CH1_CurrentRange.SelectedIndex)
                        {
                            ChangedDetectedFlag = true;
                        }
                        if (OriginalCH2CR != CH2_CurrentRange.SelectedIndex)
                        {
                            ChangedDetectedFlag = true;
                        }
                        if (OriginalCH1F != CH1_Force.SelectedIndex)
                        {
                            ChangedDetectedFlag = true;
                        }
                        if (OriginalCH2F != CH2_Force.SelectedIndex)
                        {
                            ChangedDetectedFlag = true;
                        }
                        // Channel 1 compares its voltage limit for indexes -1, 0 and 4 and its
                        // current limit for any other index. Channel 2 compares voltage only for
                        // -1 and 0. Example: CH1 at index 4 with its voltage limit going from 1.0
                        // to 1.5 counts as a change, while a changed current limit at that index
                        // does not.
                        switch (CH1_Force.SelectedIndex)
                        {
                            case -1:
                            case 0:
                            case 4:
                                if (OriginalCH1V != Convert.ToDouble(CH1_VoltageLimit.Value))
                                {
                                    ChangedDetectedFlag = true;
                                }
                                break;
                            default:
                                if (OriginalCH1C != Convert.ToDouble(CH1_CurrentLimit.Value))
                                {
                                    ChangedDetectedFlag = true;
                                }
                                break;
                        }
                        switch (CH2_Force.SelectedIndex)
                        {
                            case -1:
                            case 0:
                                if (OriginalCH2V != Convert.ToDouble(CH2_VoltageLimit.Value))
                                {
                                    ChangedDetectedFlag = true;
                                }
                                break;
                            default:
                                if (OriginalCH2C != Convert.ToDouble(CH2_CurrentLimit.Value))
                                {
                                    ChangedDetectedFlag = true;
                                }
                                break;
                        }
                        // With no difference found, BiasSupplyConfigured is set true again and the
                        // screen is redrawn. If anything differed, the flag keeps whatever value
                        // the load left.
                        if (!ChangedDetectedFlag)
                        {
                            BiasSupplyConfigured = true;
                            RefreshScreen();
                        }
                    }
                }
            }
        }

        //**********************************************************************
        public void myOpenMenu(string FileName)
        {
            // If the file is missing, nothing is loaded, but the correction list is still cleared
            // and the screen refreshed.
            if (My.MyProject.Computer.FileSystem.FileExists(FileName))
            {
                MenuFile = FileName;
                // The change handler stays suspended while MenuModule fills in the controls, and
                // DoEvents lets the resulting queued events run before it is re-enabled.
                SuspendChangeHandler = true;
                // MenuFile is passed by ref, so the title and save directory below are built from
                // whatever path the loader leaves in it.
                ArchiveDoc = CustomFormControls.MenuModule.OpenMenuReturnArchive(this, MenuStrip1, ref MenuFile, true, "MenuItem", false, null) ;
                Application.DoEvents();
                SuspendChangeHandler = false;

                this.Text = "PNA Grabber";
                if (MenuFile != "")
                {
                    this.Text = this.Text + " - " + System.IO.Path.GetFileName(MenuFile);
                    CurrentSaveDirectory = System.IO.Path.GetDirectoryName(MenuFile);
                    FolderBrowserDialog1.SelectedPath = CurrentSaveDirectory;
                }
            }
            // The correction list is dropped on every open attempt, so it has to be rebuilt
            // against whatever menu is now showing.
            CorrectionMechanismList = null;
            RefreshScreen();
            Application.DoEvents();
        }

        //**********************************************************************

        //**********************************************************************

        private void StartNewMenu1(System.Object sender, EventArgs e)
        {
            // A new menu clears the file, the archive and the correction list.
            // CurrentSaveDirectory is left as it was, so the next save dialog still opens in the
            // last folder.
            CustomFormControls.MenuModule.NewMenu(this, MenuStrip1, true, "MenuItem");
            this.Text = "PNA Grabber";
            MenuFile = "";
            ArchiveDoc = null;
            CorrectionMechanismList = null;
            Application.DoEvents();
        }

        //**********************************************************************

        //**********************************************************************

        private void ExitToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
        {
            // With no monitor form created, the form can close straight away without coordinating
            // with the worker thread.
            if (RTdispForm == null)
            {
                Close();
                return;
            }
            else
            {
                // The order matters: the display is stopped, the terminate flag is set under its
                // own lock, and then Close runs while biasIO_Flag is held, so no other code that
                // locks biasIO_Flag can run while the form closes.
                StopRTdisp();
                System.Threading.Monitor.Enter(terminateRTdispFlagLock);
                terminateRTdispFormWorkerThread = true;
                System.Threading.Monitor.Exit(terminateRTdispFlagLock);
                System.Threading.Monitor.Enter(biasIO_Flag);
                Close();
                System.Threading.Monitor.Exit(biasIO_Flag);
                return;
            }
        }

        //**********************************************************************

        //**********************************************************************

        private void ContentsToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
        {
            // The help file is expected to sit in the application's startup folder, and it opens
            // at topic id "72".
            string HelpFile = Application.StartupPath + "\\PELSALIO Microwave Uncertainty Framework.chm";
            Help.ShowHelp(this, HelpFile, HelpNavigator.TopicId, "72");
        }

        //**********************************************************************

        //**********************************************************************

        private void AboutToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
        {
            // The About box opens modeless, so the main form stays usable while it is open.
            My.MyProject.Forms.AboutBox1.Show();
        }

        //**********************************************************************
    }
}
