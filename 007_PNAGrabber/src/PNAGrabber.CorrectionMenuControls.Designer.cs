namespace PNAGrabber
{
    using Microsoft.VisualBasic;
    using Microsoft.VisualBasic.CompilerServices;
    using System;
    using System.Runtime.CompilerServices;
    using System.Windows.Forms;

    public partial class PNAGrabber : Form
    {
        [AccessedThroughProperty("LabelP5")]
        private Label _LabelP5;
        [AccessedThroughProperty("LabelP6")]
        private Label _LabelP6;
        [AccessedThroughProperty("LabelP7")]
        private Label _LabelP7;
        [AccessedThroughProperty("LabelP8")]
        private Label _LabelP8;
        [AccessedThroughProperty("LabelP9")]
        private Label _LabelP9;
        [AccessedThroughProperty("LabelP10")]
        private Label _LabelP10;
        [AccessedThroughProperty("LabelP11")]
        private Label _LabelP11;
        [AccessedThroughProperty("LabelP12")]
        private Label _LabelP12;
        [AccessedThroughProperty("LabelP13")]
        private Label _LabelP13;
        [AccessedThroughProperty("LabelP14")]
        private Label _LabelP14;
        [AccessedThroughProperty("Button16")]
        private Button _Button16;
        [AccessedThroughProperty("CreateCorrectedMeasurementToolStripMenuItem")]
        private ToolStripMenuItem _CreateCorrectedMeasurementToolStripMenuItem;
        [AccessedThroughProperty("PutECalInterfaceInDebugModeToolStripMenuItem")]
        private ToolStripMenuItem _PutECalInterfaceInDebugModeToolStripMenuItem;
        [AccessedThroughProperty("CommunicationWithNVNASoftwareToolStripMenuItem")]
        private ToolStripMenuItem _CommunicationWithNVNASoftwareToolStripMenuItem;
        [AccessedThroughProperty("ReadNVNAErrorTermsToolStripMenuItem")]
        private ToolStripMenuItem _ReadNVNAErrorTermsToolStripMenuItem;
        [AccessedThroughProperty("TurnOnCombGeneratorToolStripMenuItem")]
        private ToolStripMenuItem _TurnOnCombGeneratorToolStripMenuItem;
        [AccessedThroughProperty("CombGenerator1ToolStripMenuItem")]
        private ToolStripMenuItem _CombGenerator1ToolStripMenuItem;
        [AccessedThroughProperty("CombGenerator2ToolStripMenuItem")]
        private ToolStripMenuItem _CombGenerator2ToolStripMenuItem;
        [AccessedThroughProperty("CombGenearator3ToolStripMenuItem")]
        private ToolStripMenuItem _CombGenearator3ToolStripMenuItem;
        [AccessedThroughProperty("DividerSettingToolStripMenuItem")]
        private ToolStripMenuItem _DividerSettingToolStripMenuItem;
        [AccessedThroughProperty("DividerSetting")]
        private ToolStripComboBox _DividerSetting;
        [AccessedThroughProperty("SaveCorrectedDataWithRawDataToolStripMenuItem")]
        private ToolStripMenuItem _SaveCorrectedDataWithRawDataToolStripMenuItem;
        [AccessedThroughProperty("CorrectionTermsToolStripMenuItem")]
        private ToolStripMenuItem _CorrectionTermsToolStripMenuItem;
        [AccessedThroughProperty("CorrectionTermsFile")]
        private ToolStripTextBox _CorrectionTermsFile;
        [AccessedThroughProperty("OptionalSwitchTermsToolStripMenuItem")]
        private ToolStripMenuItem _OptionalSwitchTermsToolStripMenuItem;
        [AccessedThroughProperty("SwitchTermsFile")]
        private ToolStripTextBox _SwitchTermsFile;
        [AccessedThroughProperty("GroupBox1")]
        private GroupBox _GroupBox1;
        [AccessedThroughProperty("PathSearch")]
        private Button _PathSearch;
        [AccessedThroughProperty("DirectoryPath")]
        private TextBox _DirectoryPath;
        [AccessedThroughProperty("RemeasureBiasAfterRFPowerAppliedToolStripMenuItem")]
        private ToolStripMenuItem _RemeasureBiasAfterRFPowerAppliedToolStripMenuItem;
        [AccessedThroughProperty("IFBandwidthSettingToolStripMenuItem")]
        private ToolStripMenuItem _IFBandwidthSettingToolStripMenuItem;
        [AccessedThroughProperty("IFBW")]
        private ToolStripTextBox _IFBW;

        internal virtual Label LabelP5
        {
            get
            {
                return this._LabelP5;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._LabelP5 = value;
            }
        }

        internal virtual Label LabelP6
        {
            get
            {
                return this._LabelP6;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._LabelP6 = value;
            }
        }

        internal virtual Label LabelP7
        {
            get
            {
                return this._LabelP7;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._LabelP7 = value;
            }
        }

        internal virtual Label LabelP8
        {
            get
            {
                return this._LabelP8;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._LabelP8 = value;
            }
        }

        internal virtual Label LabelP9
        {
            get
            {
                return this._LabelP9;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._LabelP9 = value;
            }
        }

        internal virtual Label LabelP10
        {
            get
            {
                return this._LabelP10;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._LabelP10 = value;
            }
        }

        internal virtual Label LabelP11
        {
            get
            {
                return this._LabelP11;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._LabelP11 = value;
            }
        }

        internal virtual Label LabelP12
        {
            get
            {
                return this._LabelP12;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._LabelP12 = value;
            }
        }

        internal virtual Label LabelP13
        {
            get
            {
                return this._LabelP13;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._LabelP13 = value;
            }
        }

        internal virtual Label LabelP14
        {
            get
            {
                return this._LabelP14;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._LabelP14 = value;
            }
        }

        internal virtual Button Button16
        {
            get
            {
                return this._Button16;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.Button16_Click_1);
                if (this._Button16 != null)
                {
                    this._Button16.Click -= handler;
                }
                this._Button16 = value;
                if (this._Button16 != null)
                {
                    this._Button16.Click += handler;
                }
            }
        }

        internal virtual ToolStripMenuItem CreateCorrectedMeasurementToolStripMenuItem
        {
            get
            {
                return this._CreateCorrectedMeasurementToolStripMenuItem;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._CreateCorrectedMeasurementToolStripMenuItem = value;
            }
        }

        internal virtual ToolStripMenuItem PutECalInterfaceInDebugModeToolStripMenuItem
        {
            get
            {
                return this._PutECalInterfaceInDebugModeToolStripMenuItem;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.PutPNAInterfaceInDebugModeToolStripMenuItem_Click);
                if (this._PutECalInterfaceInDebugModeToolStripMenuItem != null)
                {
                    this._PutECalInterfaceInDebugModeToolStripMenuItem.Click -= handler;
                }
                this._PutECalInterfaceInDebugModeToolStripMenuItem = value;
                if (this._PutECalInterfaceInDebugModeToolStripMenuItem != null)
                {
                    this._PutECalInterfaceInDebugModeToolStripMenuItem.Click += handler;
                }
            }
        }

        internal virtual ToolStripMenuItem CommunicationWithNVNASoftwareToolStripMenuItem
        {
            get
            {
                return this._CommunicationWithNVNASoftwareToolStripMenuItem;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._CommunicationWithNVNASoftwareToolStripMenuItem = value;
            }
        }

        internal virtual ToolStripMenuItem ReadNVNAErrorTermsToolStripMenuItem
        {
            get
            {
                return this._ReadNVNAErrorTermsToolStripMenuItem;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._ReadNVNAErrorTermsToolStripMenuItem = value;
            }
        }

        internal virtual ToolStripMenuItem TurnOnCombGeneratorToolStripMenuItem
        {
            get
            {
                return this._TurnOnCombGeneratorToolStripMenuItem;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._TurnOnCombGeneratorToolStripMenuItem = value;
            }
        }

        internal virtual ToolStripMenuItem CombGenerator1ToolStripMenuItem
        {
            get
            {
                return this._CombGenerator1ToolStripMenuItem;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.CombGenerator1ToolStripMenuItem_Click);
                if (this._CombGenerator1ToolStripMenuItem != null)
                {
                    this._CombGenerator1ToolStripMenuItem.DoubleClick -= handler;
                }
                this._CombGenerator1ToolStripMenuItem = value;
                if (this._CombGenerator1ToolStripMenuItem != null)
                {
                    this._CombGenerator1ToolStripMenuItem.DoubleClick += handler;
                }
            }
        }

        internal virtual ToolStripMenuItem CombGenerator2ToolStripMenuItem
        {
            get
            {
                return this._CombGenerator2ToolStripMenuItem;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.CombGenerator1ToolStripMenuItem_Click);
                if (this._CombGenerator2ToolStripMenuItem != null)
                {
                    this._CombGenerator2ToolStripMenuItem.DoubleClick -= handler;
                }
                this._CombGenerator2ToolStripMenuItem = value;
                if (this._CombGenerator2ToolStripMenuItem != null)
                {
                    this._CombGenerator2ToolStripMenuItem.DoubleClick += handler;
                }
            }
        }

        internal virtual ToolStripMenuItem CombGenearator3ToolStripMenuItem
        {
            get
            {
                return this._CombGenearator3ToolStripMenuItem;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.CombGenerator1ToolStripMenuItem_Click);
                if (this._CombGenearator3ToolStripMenuItem != null)
                {
                    this._CombGenearator3ToolStripMenuItem.DoubleClick -= handler;
                }
                this._CombGenearator3ToolStripMenuItem = value;
                if (this._CombGenearator3ToolStripMenuItem != null)
                {
                    this._CombGenearator3ToolStripMenuItem.DoubleClick += handler;
                }
            }
        }

        internal virtual ToolStripMenuItem DividerSettingToolStripMenuItem
        {
            get
            {
                return this._DividerSettingToolStripMenuItem;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._DividerSettingToolStripMenuItem = value;
            }
        }

        internal virtual ToolStripComboBox DividerSetting
        {
            get
            {
                return this._DividerSetting;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._DividerSetting = value;
            }
        }

        internal virtual ToolStripMenuItem SaveCorrectedDataWithRawDataToolStripMenuItem
        {
            get
            {
                return this._SaveCorrectedDataWithRawDataToolStripMenuItem;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.SaveCorrectedDataWithRawDataToolStripMenuItem_Click);
                if (this._SaveCorrectedDataWithRawDataToolStripMenuItem != null)
                {
                    this._SaveCorrectedDataWithRawDataToolStripMenuItem.Click -= handler;
                }
                this._SaveCorrectedDataWithRawDataToolStripMenuItem = value;
                if (this._SaveCorrectedDataWithRawDataToolStripMenuItem != null)
                {
                    this._SaveCorrectedDataWithRawDataToolStripMenuItem.Click += handler;
                }
            }
        }

        internal virtual ToolStripMenuItem CorrectionTermsToolStripMenuItem
        {
            get
            {
                return this._CorrectionTermsToolStripMenuItem;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._CorrectionTermsToolStripMenuItem = value;
            }
        }

        internal virtual ToolStripTextBox CorrectionTermsFile
        {
            get
            {
                return this._CorrectionTermsFile;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.CorrectionTermsFile_Click);
                if (this._CorrectionTermsFile != null)
                {
                    this._CorrectionTermsFile.TextChanged -= handler;
                }
                this._CorrectionTermsFile = value;
                if (this._CorrectionTermsFile != null)
                {
                    this._CorrectionTermsFile.TextChanged += handler;
                }
            }
        }

        internal virtual ToolStripMenuItem OptionalSwitchTermsToolStripMenuItem
        {
            get
            {
                return this._OptionalSwitchTermsToolStripMenuItem;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._OptionalSwitchTermsToolStripMenuItem = value;
            }
        }

        internal virtual ToolStripTextBox SwitchTermsFile
        {
            get
            {
                return this._SwitchTermsFile;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.CorrectionTermsFile_Click);
                if (this._SwitchTermsFile != null)
                {
                    this._SwitchTermsFile.TextChanged -= handler;
                }
                this._SwitchTermsFile = value;
                if (this._SwitchTermsFile != null)
                {
                    this._SwitchTermsFile.TextChanged += handler;
                }
            }
        }

        internal virtual GroupBox GroupBox1
        {
            get
            {
                return this._GroupBox1;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._GroupBox1 = value;
            }
        }

        internal virtual Button PathSearch
        {
            get
            {
                return this._PathSearch;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.PathSearch_Click);
                if (this._PathSearch != null)
                {
                    this._PathSearch.Click -= handler;
                }
                this._PathSearch = value;
                if (this._PathSearch != null)
                {
                    this._PathSearch.Click += handler;
                }
            }
        }

        internal virtual TextBox DirectoryPath
        {
            get
            {
                return this._DirectoryPath;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.DirectoryPath_TextChanged);
                if (this._DirectoryPath != null)
                {
                    this._DirectoryPath.TextChanged -= handler;
                }
                this._DirectoryPath = value;
                if (this._DirectoryPath != null)
                {
                    this._DirectoryPath.TextChanged += handler;
                }
            }
        }

        internal virtual ToolStripMenuItem RemeasureBiasAfterRFPowerAppliedToolStripMenuItem
        {
            get
            {
                return this._RemeasureBiasAfterRFPowerAppliedToolStripMenuItem;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._RemeasureBiasAfterRFPowerAppliedToolStripMenuItem = value;
            }
        }

        internal virtual ToolStripMenuItem IFBandwidthSettingToolStripMenuItem
        {
            get
            {
                return this._IFBandwidthSettingToolStripMenuItem;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._IFBandwidthSettingToolStripMenuItem = value;
            }
        }

        internal virtual ToolStripTextBox IFBW
        {
            get
            {
                return this._IFBW;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._IFBW = value;
            }
        }
    }
}
