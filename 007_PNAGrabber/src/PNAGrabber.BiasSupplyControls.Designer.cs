namespace PNAGrabber
{
    public partial class PNAGrabber : global::System.Windows.Forms.Form
    {
        internal virtual global::System.Windows.Forms.ComboBox CH1_VoltageRange { get => _CH1_VoltageRange; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
                global::System.EventHandler handler = this.CH1_VoltageRange_SelectedIndexChanged;
                if (_CH1_VoltageRange != null)
                {
                    _CH1_VoltageRange.SelectedIndexChanged -= handler;
                }

                _CH1_VoltageRange = value;
                if (_CH1_VoltageRange != null)
                {
                    _CH1_VoltageRange.SelectedIndexChanged += handler;
                }
            }
        }

        internal virtual global::System.Windows.Forms.ComboBox CH2_Force { get => _CH2_Force; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
                global::System.EventHandler handler = this.CH1_VoltageRange_SelectedIndexChanged;
                if (_CH2_Force != null)
                {
                    _CH2_Force.SelectedIndexChanged -= handler;
                }

                _CH2_Force = value;
                if (_CH2_Force != null)
                {
                    _CH2_Force.SelectedIndexChanged += handler;
                }
            }
        }

        internal virtual global::System.Windows.Forms.ComboBox CH1_Force { get => _CH1_Force; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
                global::System.EventHandler handler = this.CH1_VoltageRange_SelectedIndexChanged;
                if (_CH1_Force != null)
                {
                    _CH1_Force.SelectedIndexChanged -= handler;
                }

                _CH1_Force = value;
                if (_CH1_Force != null)
                {
                    _CH1_Force.SelectedIndexChanged += handler;
                }
            }
        }

        internal virtual global::System.Windows.Forms.Label Label20 { get => _Label20; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set => _Label20 = value; }

        internal virtual global::System.Windows.Forms.NumericUpDown CH2_Avg { get => _CH2_Avg; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
                global::System.EventHandler handler = this.CH1_VoltageRange_SelectedIndexChanged;
                if (_CH2_Avg != null)
                {
                    _CH2_Avg.ValueChanged -= handler;
                }

                _CH2_Avg = value;
                if (_CH2_Avg != null)
                {
                    _CH2_Avg.ValueChanged += handler;
                }
            }
        }

        internal virtual global::System.Windows.Forms.NumericUpDown CH1_Avg { get => _CH1_Avg; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
                global::System.EventHandler handler = this.CH1_VoltageRange_SelectedIndexChanged;
                if (_CH1_Avg != null)
                {
                    _CH1_Avg.ValueChanged -= handler;
                }

                _CH1_Avg = value;
                if (_CH1_Avg != null)
                {
                    _CH1_Avg.ValueChanged += handler;
                }
            }
        }

        internal virtual global::System.Windows.Forms.Label Label19 { get => _Label19; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set => _Label19 = value; }

        internal virtual global::System.Windows.Forms.NumericUpDown CH2_CurrentLimit { get => _CH2_CurrentLimit; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
                global::System.EventHandler handler = this.CH1_VoltageRange_SelectedIndexChanged;
                if (_CH2_CurrentLimit != null)
                {
                    _CH2_CurrentLimit.ValueChanged -= handler;
                }

                _CH2_CurrentLimit = value;
                if (_CH2_CurrentLimit != null)
                {
                    _CH2_CurrentLimit.ValueChanged += handler;
                }
            }
        }

        internal virtual global::System.Windows.Forms.NumericUpDown CH1_CurrentLimit { get => _CH1_CurrentLimit; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
                global::System.EventHandler handler = this.CH1_VoltageRange_SelectedIndexChanged;
                if (_CH1_CurrentLimit != null)
                {
                    _CH1_CurrentLimit.ValueChanged -= handler;
                }

                _CH1_CurrentLimit = value;
                if (_CH1_CurrentLimit != null)
                {
                    _CH1_CurrentLimit.ValueChanged += handler;
                }
            }
        }

        internal virtual global::System.Windows.Forms.Label Label18 { get => _Label18; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set => _Label18 = value; }

        internal virtual global::System.Windows.Forms.NumericUpDown CH2_VoltageLimit { get => _CH2_VoltageLimit; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
                global::System.EventHandler handler = this.CH1_VoltageRange_SelectedIndexChanged;
                if (_CH2_VoltageLimit != null)
                {
                    _CH2_VoltageLimit.ValueChanged -= handler;
                }

                _CH2_VoltageLimit = value;
                if (_CH2_VoltageLimit != null)
                {
                    _CH2_VoltageLimit.ValueChanged += handler;
                }
            }
        }

        internal virtual global::System.Windows.Forms.Label Label17 { get => _Label17; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set => _Label17 = value; }

        internal virtual global::System.Windows.Forms.Label Label16 { get => _Label16; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set => _Label16 = value; }

        internal virtual global::System.Windows.Forms.ComboBox CH1_CurrentRange { get => _CH1_CurrentRange; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
                global::System.EventHandler handler = this.CH1_VoltageRange_SelectedIndexChanged;
                if (_CH1_CurrentRange != null)
                {
                    _CH1_CurrentRange.SelectedIndexChanged -= handler;
                }

                _CH1_CurrentRange = value;
                if (_CH1_CurrentRange != null)
                {
                    _CH1_CurrentRange.SelectedIndexChanged += handler;
                }
            }
        }

        internal virtual global::System.Windows.Forms.ComboBox CH2_VoltageRange { get => _CH2_VoltageRange; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
                global::System.EventHandler handler = this.CH1_VoltageRange_SelectedIndexChanged;
                if (_CH2_VoltageRange != null)
                {
                    _CH2_VoltageRange.SelectedIndexChanged -= handler;
                }

                _CH2_VoltageRange = value;
                if (_CH2_VoltageRange != null)
                {
                    _CH2_VoltageRange.SelectedIndexChanged += handler;
                }
            }
        }

        internal virtual global::System.Windows.Forms.ComboBox CH2_CurrentRange { get => _CH2_CurrentRange; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
                global::System.EventHandler handler = this.CH1_VoltageRange_SelectedIndexChanged;
                if (_CH2_CurrentRange != null)
                {
                    _CH2_CurrentRange.SelectedIndexChanged -= handler;
                }

                _CH2_CurrentRange = value;
                if (_CH2_CurrentRange != null)
                {
                    _CH2_CurrentRange.SelectedIndexChanged += handler;
                }
            }
        }

        internal virtual global::System.Windows.Forms.NumericUpDown CH1_VoltageLimit { get => _CH1_VoltageLimit; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
                global::System.EventHandler handler = this.CH1_VoltageRange_SelectedIndexChanged;
                if (_CH1_VoltageLimit != null)
                {
                    _CH1_VoltageLimit.ValueChanged -= handler;
                }

                _CH1_VoltageLimit = value;
                if (_CH1_VoltageLimit != null)
                {
                    _CH1_VoltageLimit.ValueChanged += handler;
                }
            }
        }

        internal virtual global::System.Windows.Forms.Button Button17 { get => _Button17; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
                global::System.EventHandler handler = this.Button16_Click;
                if (_Button17 != null)
                {
                    _Button17.Click -= handler;
                }

                _Button17 = value;
                if (_Button17 != null)
                {
                    _Button17.Click += handler;
                }
            }
        }

        internal virtual global::System.Windows.Forms.Button Button18 { get => _Button18; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
                global::System.EventHandler handler = this.Button17_Click;
                if (_Button18 != null)
                {
                    _Button18.Click -= handler;
                }

                _Button18 = value;
                if (_Button18 != null)
                {
                    _Button18.Click += handler;
                }
            }
        }

        internal virtual global::System.Windows.Forms.NumericUpDown CH2_Bias_State_Set_Point { get => _CH2_Bias_State_Set_Point; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set => _CH2_Bias_State_Set_Point = value; }

        internal virtual global::System.Windows.Forms.Button SetBiasState { get => _SetBiasState; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
                global::System.EventHandler handler = this.SetBiasState_Click;
                if (_SetBiasState != null)
                {
                    _SetBiasState.Click -= handler;
                }

                _SetBiasState = value;
                if (_SetBiasState != null)
                {
                    _SetBiasState.Click += handler;
                }
            }
        }

        internal virtual global::System.Windows.Forms.NumericUpDown CH1_Bias_State_Set_Point { get => _CH1_Bias_State_Set_Point; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set => _CH1_Bias_State_Set_Point = value; }

        internal virtual global::System.Windows.Forms.Timer Timer1 { get => _Timer1; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set => _Timer1 = value; }

        internal virtual global::System.Windows.Forms.ToolStripMenuItem U2722ASettingsToolStripMenuItem { get => _U2722ASettingsToolStripMenuItem; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set => _U2722ASettingsToolStripMenuItem = value; }

        internal virtual global::System.Windows.Forms.ToolStripMenuItem OverrideInstrumentIDToolStripMenuItem { get => _OverrideInstrumentIDToolStripMenuItem; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set => _OverrideInstrumentIDToolStripMenuItem = value; }

        internal virtual global::System.Windows.Forms.ToolStripTextBox OverrideInstrumentID { get => _OverrideInstrumentID; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set => _OverrideInstrumentID = value; }

        internal virtual global::System.Windows.Forms.ToolStripMenuItem PutPNAInterfaceInDebugModeToolStripMenuItem { get => _PutPNAInterfaceInDebugModeToolStripMenuItem; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
                global::System.EventHandler handler = this.PutPNAInterfaceInDebugModeToolStripMenuItem_Click;
                if (_PutPNAInterfaceInDebugModeToolStripMenuItem != null)
                {
                    _PutPNAInterfaceInDebugModeToolStripMenuItem.Click -= handler;
                }

                _PutPNAInterfaceInDebugModeToolStripMenuItem = value;
                if (_PutPNAInterfaceInDebugModeToolStripMenuItem != null)
                {
                    _PutPNAInterfaceInDebugModeToolStripMenuItem.Click += handler;
                }
            }
        }

        internal virtual global::System.Windows.Forms.ToolStripMenuItem ShowVoltageCurrentWindowToolStripMenuItem { get => _ShowVoltageCurrentWindowToolStripMenuItem; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set => _ShowVoltageCurrentWindowToolStripMenuItem = value; }

        internal virtual global::System.Windows.Forms.ToolStripMenuItem WaveNormalizationToolStripMenuItem { get => _WaveNormalizationToolStripMenuItem; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set => _WaveNormalizationToolStripMenuItem = value; }

        internal virtual global::System.Windows.Forms.ToolStripComboBox WaveNormalization { get => _WaveNormalization; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set => _WaveNormalization = value; }

        internal virtual global::System.Windows.Forms.ToolStripMenuItem BiasNormalizationToolStripMenuItem { get => _BiasNormalizationToolStripMenuItem; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set => _BiasNormalizationToolStripMenuItem = value; }

        internal virtual global::System.Windows.Forms.ToolStripComboBox BiasNormalization { get => _BiasNormalization; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
                global::System.EventHandler handler = this.BiasNormalization_Click;
                if (_BiasNormalization != null)
                {
                    _BiasNormalization.Click -= handler;
                }

                _BiasNormalization = value;
                if (_BiasNormalization != null)
                {
                    _BiasNormalization.Click += handler;
                }
            }
        }

        internal virtual global::System.Windows.Forms.Button ConfigureBiasSupply { get => _ConfigureBiasSupply; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
                global::System.EventHandler handler = this.ConfigureBias;
                if (_ConfigureBiasSupply != null)
                {
                    _ConfigureBiasSupply.Click -= handler;
                }

                _ConfigureBiasSupply = value;
                if (_ConfigureBiasSupply != null)
                {
                    _ConfigureBiasSupply.Click += handler;
                }
            }
        }

        internal virtual global::System.Windows.Forms.Label Label5 { get => _Label5; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set => _Label5 = value; }

        internal virtual global::System.Windows.Forms.GroupBox GroupBox3 { get => _GroupBox3; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set => _GroupBox3 = value; }

        internal virtual global::System.Windows.Forms.NumericUpDown CH1SoakVolts { get => _CH1SoakVolts; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set => _CH1SoakVolts = value; }

        internal virtual global::System.Windows.Forms.NumericUpDown CH2SoakVolts { get => _CH2SoakVolts; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set => _CH2SoakVolts = value; }

        internal virtual global::System.Windows.Forms.Label Label21 { get => _Label21; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set => _Label21 = value; }

        internal virtual global::System.Windows.Forms.Label Label6 { get => _Label6; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set => _Label6 = value; }

        internal virtual global::System.Windows.Forms.NumericUpDown BiasTime { get => _BiasTime; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set => _BiasTime = value; }

        internal virtual global::System.Windows.Forms.NumericUpDown SoakTime { get => _SoakTime; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set => _SoakTime = value; }

        internal virtual global::System.Windows.Forms.ComboBox SoakType { get => _SoakType; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set => _SoakType = value; }

        internal virtual global::System.Windows.Forms.Button MeasureAllFrontPanel { get => _MeasureAllFrontPanel; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
                global::System.EventHandler handler = this.MeasureAll_Click;
                if (_MeasureAllFrontPanel != null)
                {
                    _MeasureAllFrontPanel.Click -= handler;
                }

                _MeasureAllFrontPanel = value;
                if (_MeasureAllFrontPanel != null)
                {
                    _MeasureAllFrontPanel.Click += handler;
                }
            }
        }

        internal virtual global::System.Windows.Forms.Label Label22 { get => _Label22; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set => _Label22 = value; }

        internal virtual global::System.Windows.Forms.NumericUpDown BetaEstimateControl { get => _BetaEstimateControl; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set => _BetaEstimateControl = value; }

        internal virtual global::System.Windows.Forms.ToolStripComboBox CommunicationsMedia { get => _CommunicationsMedia; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
                global::System.EventHandler handler = this.CommunicationsMedia_Click;
                if (_CommunicationsMedia != null)
                {
                    _CommunicationsMedia.Click -= handler;
                }

                _CommunicationsMedia = value;
                if (_CommunicationsMedia != null)
                {
                    _CommunicationsMedia.Click += handler;
                }
            }
        }

        internal virtual global::System.Windows.Forms.TabPage Documentation_Tab { get => _Documentation_Tab; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set => _Documentation_Tab = value; }

        internal virtual global::System.Windows.Forms.TextBox DescriptionTextBox { get => _DescriptionTextBox; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set => _DescriptionTextBox = value; }

        internal virtual global::System.Windows.Forms.Label ECalConnectedTo { get => _ECalConnectedTo; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set => _ECalConnectedTo = value; }

        internal virtual global::System.Windows.Forms.ToolStripComboBox PNAXToolStripComboBox { get => _PNAXToolStripComboBox; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set => _PNAXToolStripComboBox = value; }

        internal virtual global::System.Windows.Forms.ToolStripComboBox FundPhaseNormSource1 { get => _FundPhaseNormSource1; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set => _FundPhaseNormSource1 = value; }

        internal virtual global::System.Windows.Forms.ToolStripComboBox FundPhaseNormSource2 { get => _FundPhaseNormSource2; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set => _FundPhaseNormSource2 = value; }

        internal virtual global::System.Windows.Forms.ToolStripComboBox FundPhaseNormSource3 { get => _FundPhaseNormSource3; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set => _FundPhaseNormSource3 = value; }

        internal virtual global::System.Windows.Forms.ToolStripComboBox FundPhaseNormSource4 { get => _FundPhaseNormSource4; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set => _FundPhaseNormSource4 = value; }

        internal virtual global::System.Windows.Forms.CheckBox PutPNAonHold { get => _PutPNAonHold; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set => _PutPNAonHold = value; }

        internal virtual global::System.Windows.Forms.TabPage Power_Tab { get => _Power_Tab; [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set => _Power_Tab = value; }
    }
}
