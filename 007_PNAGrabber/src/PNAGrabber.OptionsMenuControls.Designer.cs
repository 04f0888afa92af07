namespace PNAGrabber {
  using Microsoft.VisualBasic.CompilerServices;
  
  public partial class PNAGrabber : System.Windows.Forms.Form {
    internal virtual System.Windows.Forms.TextBox ecs1_9 {
      get {
        return _ecs1_9;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        System.EventHandler value_TextChanged = this.ecs9_Changed;	
        System.Windows.Forms.TextBox temp = this._ecs1_9;
        if ((temp != null)) {
          temp.TextChanged -= value_TextChanged;
        }
        this._ecs1_9 = value;
        temp = this._ecs1_9;
        if ((temp != null)) {
          temp.TextChanged += value_TextChanged;
        }
      }
    }
    internal virtual System.Windows.Forms.TextBox ecs4_8 {
      get {
        return _ecs4_8;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        this._ecs4_8 = value;
      }
    }
    internal virtual System.Windows.Forms.TextBox ecs3_8 {
      get {
        return _ecs3_8;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        this._ecs3_8 = value;
      }
    }
    internal virtual System.Windows.Forms.TextBox ecs2_8 {
      get {
        return _ecs2_8;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        this._ecs2_8 = value;
      }
    }
    internal virtual System.Windows.Forms.TextBox ecs1_8 {
      get {
        return _ecs1_8;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        System.EventHandler value_TextChanged = this.ecs8_Changed;	
        System.Windows.Forms.TextBox temp = this._ecs1_8;
        if ((temp != null)) {
          temp.TextChanged -= value_TextChanged;
        }
        this._ecs1_8 = value;
        temp = this._ecs1_8;
        if ((temp != null)) {
          temp.TextChanged += value_TextChanged;
        }
      }
    }
    internal virtual System.Windows.Forms.TextBox ecs4_7 {
      get {
        return _ecs4_7;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        this._ecs4_7 = value;
      }
    }
    internal virtual System.Windows.Forms.TextBox ecs3_7 {
      get {
        return _ecs3_7;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        this._ecs3_7 = value;
      }
    }
    internal virtual System.Windows.Forms.TextBox ecs2_7 {
      get {
        return _ecs2_7;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        this._ecs2_7 = value;
      }
    }
    internal virtual System.Windows.Forms.TextBox ecs1_7 {
      get {
        return _ecs1_7;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        System.EventHandler value_TextChanged = this.ecs7_Changed;	
        System.Windows.Forms.TextBox temp = this._ecs1_7;
        if ((temp != null)) {
          temp.TextChanged -= value_TextChanged;
        }
        this._ecs1_7 = value;
        temp = this._ecs1_7;
        if ((temp != null)) {
          temp.TextChanged += value_TextChanged;
        }
      }
    }
    internal virtual System.Windows.Forms.Button MeasureAll {
      get {
        return _MeasureAll;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        System.EventHandler value_Click = this.MeasureAll_Click;	
        System.Windows.Forms.Button temp = this._MeasureAll;
        if ((temp != null)) {
          temp.Click -= value_Click;
        }
        this._MeasureAll = value;
        temp = this._MeasureAll;
        if ((temp != null)) {
          temp.Click += value_Click;
        }
      }
    }
    internal virtual System.Windows.Forms.ToolStripSeparator ToolStripSeparator2 {
      get {
        return _ToolStripSeparator2;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        this._ToolStripSeparator2 = value;
      }
    }
    internal virtual System.Windows.Forms.ToolStripMenuItem PowerMeterSettingsToolStripMenuItem {
      get {
        return _PowerMeterSettingsToolStripMenuItem;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        this._PowerMeterSettingsToolStripMenuItem = value;
      }
    }
    internal virtual System.Windows.Forms.ToolStripMenuItem DeviceNameP1ToolStripMenuItem {
      get {
        return _DeviceNameP1ToolStripMenuItem;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        this._DeviceNameP1ToolStripMenuItem = value;
      }
    }
    internal virtual System.Windows.Forms.ToolStripTextBox PMName1 {
      get {
        return _PMName1;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        this._PMName1 = value;
      }
    }
    internal virtual System.Windows.Forms.ToolStripMenuItem DeviceNameP2ToolStripMenuItem {
      get {
        return _DeviceNameP2ToolStripMenuItem;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        this._DeviceNameP2ToolStripMenuItem = value;
      }
    }
    internal virtual System.Windows.Forms.ToolStripTextBox PMName2 {
      get {
        return _PMName2;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        this._PMName2 = value;
      }
    }
    internal virtual System.Windows.Forms.ToolStripMenuItem DeviceNameP3ToolStripMenuItem {
      get {
        return _DeviceNameP3ToolStripMenuItem;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        this._DeviceNameP3ToolStripMenuItem = value;
      }
    }
    internal virtual System.Windows.Forms.ToolStripTextBox PMName3 {
      get {
        return _PMName3;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        this._PMName3 = value;
      }
    }
    internal virtual System.Windows.Forms.ToolStripMenuItem DeviceNameP4ToolStripMenuItem {
      get {
        return _DeviceNameP4ToolStripMenuItem;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        this._DeviceNameP4ToolStripMenuItem = value;
      }
    }
    internal virtual System.Windows.Forms.ToolStripTextBox PMName4 {
      get {
        return _PMName4;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        this._PMName4 = value;
      }
    }
    internal virtual System.Windows.Forms.ToolStripSeparator ToolStripSeparator3 {
      get {
        return _ToolStripSeparator3;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        this._ToolStripSeparator3 = value;
      }
    }
    internal virtual System.Windows.Forms.ToolStripMenuItem CToolStripMenuItem {
      get {
        return _CToolStripMenuItem;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        System.EventHandler value_Click = this.ECalPassword_Click;	
        System.Windows.Forms.ToolStripMenuItem temp = this._CToolStripMenuItem;
        if ((temp != null)) {
          temp.Click -= value_Click;
        }
        this._CToolStripMenuItem = value;
        temp = this._CToolStripMenuItem;
        if ((temp != null)) {
          temp.Click += value_Click;
        }
      }
    }
    internal virtual System.Windows.Forms.ToolStripTextBox ECalPassword {
      get {
        return _ECalPassword;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        this._ECalPassword = value;
      }
    }
    internal virtual System.Windows.Forms.ToolStripSeparator ToolStripSeparator4 {
      get {
        return _ToolStripSeparator4;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        this._ToolStripSeparator4 = value;
      }
    }
    internal virtual System.Windows.Forms.TextBox PELSALIO1Save {
      get {
        return _PELSALIO1Save;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        System.EventHandler value_TextChanged = this.ECalPasswordSave_TextChanged;	
        System.Windows.Forms.TextBox temp = this._PELSALIO1Save;
        if ((temp != null)) {
          temp.TextChanged -= value_TextChanged;
        }
        this._PELSALIO1Save = value;
        temp = this._PELSALIO1Save;
        if ((temp != null)) {
          temp.TextChanged += value_TextChanged;
        }
      }
    }
    internal virtual System.Windows.Forms.ToolStripMenuItem PNAPortMappingToolStripMenuItem {
      get {
        return _PNAPortMappingToolStripMenuItem;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        this._PNAPortMappingToolStripMenuItem = value;
      }
    }
    internal virtual System.Windows.Forms.ToolStripMenuItem DataFilePort1ToolStripMenuItem {
      get {
        return _DataFilePort1ToolStripMenuItem;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        this._DataFilePort1ToolStripMenuItem = value;
      }
    }
    internal virtual System.Windows.Forms.ToolStripComboBox PortMapP1 {
      get {
        return _PortMapP1;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        this._PortMapP1 = value;
      }
    }
    internal virtual System.Windows.Forms.ToolStripMenuItem DataFilePort2ToolStripMenuItem {
      get {
        return _DataFilePort2ToolStripMenuItem;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        this._DataFilePort2ToolStripMenuItem = value;
      }
    }
    internal virtual System.Windows.Forms.ToolStripComboBox PortMapP2 {
      get {
        return _PortMapP2;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        this._PortMapP2 = value;
      }
    }
    internal virtual System.Windows.Forms.ToolStripMenuItem DataFilePort3ToolStripMenuItem {
      get {
        return _DataFilePort3ToolStripMenuItem;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        this._DataFilePort3ToolStripMenuItem = value;
      }
    }
    internal virtual System.Windows.Forms.ToolStripComboBox PortMapP3 {
      get {
        return _PortMapP3;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        this._PortMapP3 = value;
      }
    }
    internal virtual System.Windows.Forms.ToolStripMenuItem DataFilePort4ToolStripMenuItem {
      get {
        return _DataFilePort4ToolStripMenuItem;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        this._DataFilePort4ToolStripMenuItem = value;
      }
    }
    internal virtual System.Windows.Forms.ToolStripComboBox PortMapP4 {
      get {
        return _PortMapP4;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        this._PortMapP4 = value;
      }
    }
    internal virtual System.Windows.Forms.ToolStripMenuItem SourceControlCommand {
      get {
        return _SourceControlCommand;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        this._SourceControlCommand = value;
      }
    }
    internal virtual System.Windows.Forms.ToolStripMenuItem SourceOnPort1OnToolStripMenuItem {
      get {
        return _SourceOnPort1OnToolStripMenuItem;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        System.EventHandler value_Click = this.SourceOnPort1OnToolStripMenuItem_Click;	
        System.Windows.Forms.ToolStripMenuItem temp = this._SourceOnPort1OnToolStripMenuItem;
        if ((temp != null)) {
          temp.Click -= value_Click;
        }
        this._SourceOnPort1OnToolStripMenuItem = value;
        temp = this._SourceOnPort1OnToolStripMenuItem;
        if ((temp != null)) {
          temp.Click += value_Click;
        }
      }
    }
    internal virtual System.Windows.Forms.ToolStripMenuItem SourceAtPort2OnToolStripMenuItem {
      get {
        return _SourceAtPort2OnToolStripMenuItem;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        System.EventHandler value_Click = this.SourceOnPort1OnToolStripMenuItem_Click;	
        System.Windows.Forms.ToolStripMenuItem temp = this._SourceAtPort2OnToolStripMenuItem;
        if ((temp != null)) {
          temp.Click -= value_Click;
        }
        this._SourceAtPort2OnToolStripMenuItem = value;
        temp = this._SourceAtPort2OnToolStripMenuItem;
        if ((temp != null)) {
          temp.Click += value_Click;
        }
      }
    }
    internal virtual System.Windows.Forms.ToolStripMenuItem ExecuteCommandToolStripMenuItem {
      get {
        return _ExecuteCommandToolStripMenuItem;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        System.EventHandler value_Click = this.SourceOnPort1OnToolStripMenuItem_Click;	
        System.Windows.Forms.ToolStripMenuItem temp = this._ExecuteCommandToolStripMenuItem;
        if ((temp != null)) {
          temp.Click -= value_Click;
        }
        this._ExecuteCommandToolStripMenuItem = value;
        temp = this._ExecuteCommandToolStripMenuItem;
        if ((temp != null)) {
          temp.Click += value_Click;
        }
      }
    }
    internal virtual System.Windows.Forms.ToolStripTextBox CommandToolStripTextBox2 {
      get {
        return _CommandToolStripTextBox2;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        this._CommandToolStripTextBox2 = value;
      }
    }
    internal virtual System.Windows.Forms.ToolStripMenuItem ExecuteCommand2ToolStripMenuItem {
      get {
        return _ExecuteCommand2ToolStripMenuItem;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        System.EventHandler value_Click = this.SourceOnPort1OnToolStripMenuItem_Click;	
        System.Windows.Forms.ToolStripMenuItem temp = this._ExecuteCommand2ToolStripMenuItem;
        if ((temp != null)) {
          temp.Click -= value_Click;
        }
        this._ExecuteCommand2ToolStripMenuItem = value;
        temp = this._ExecuteCommand2ToolStripMenuItem;
        if ((temp != null)) {
          temp.Click += value_Click;
        }
      }
    }
    internal virtual System.Windows.Forms.ToolStripTextBox Command2ToolStripTextBox1 {
      get {
        return _Command2ToolStripTextBox1;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        this._Command2ToolStripTextBox1 = value;
      }
    }
    internal virtual System.Windows.Forms.ToolStripMenuItem SendQueryToolStripMenuItem {
      get {
        return _SendQueryToolStripMenuItem;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        System.EventHandler value_Click = this.SourceOnPort1OnToolStripMenuItem_Click;	
        System.Windows.Forms.ToolStripMenuItem temp = this._SendQueryToolStripMenuItem;
        if ((temp != null)) {
          temp.Click -= value_Click;
        }
        this._SendQueryToolStripMenuItem = value;
        temp = this._SendQueryToolStripMenuItem;
        if ((temp != null)) {
          temp.Click += value_Click;
        }
      }
    }
    internal virtual System.Windows.Forms.ToolStripTextBox QueryToolStripTextBox1 {
      get {
        return _QueryToolStripTextBox1;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        this._QueryToolStripTextBox1 = value;
      }
    }
    internal virtual System.Windows.Forms.ToolStripMenuItem CorrectionONToolStripMenuItem2 {
      get {
        return _CorrectionONToolStripMenuItem2;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        this._CorrectionONToolStripMenuItem2 = value;
      }
    }
    internal virtual System.Windows.Forms.ToolStripComboBox CorrectionONToolStripComboBox {
      get {
        return _CorrectionONToolStripComboBox;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        this._CorrectionONToolStripComboBox = value;
      }
    }
    internal virtual System.Windows.Forms.ToolStripMenuItem ECalTypeToolStripMenuItem {
      get {
        return _ECalTypeToolStripMenuItem;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        this._ECalTypeToolStripMenuItem = value;
      }
    }
    internal virtual System.Windows.Forms.ToolStripComboBox ECalModuleTypeComboBox {
      get {
        return _ECalModuleTypeComboBox;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        this._ECalModuleTypeComboBox = value;
      }
    }
    internal virtual System.Windows.Forms.ToolStripMenuItem GPIBTimeoutmsToolStripMenuItem {
      get {
        return _GPIBTimeoutmsToolStripMenuItem;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        this._GPIBTimeoutmsToolStripMenuItem = value;
      }
    }
    internal virtual System.Windows.Forms.ToolStripTextBox GPIB_TO_String {
      get {
        return _GPIB_TO_String;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        this._GPIB_TO_String = value;
      }
    }
    internal virtual System.Windows.Forms.TabPage Bias_States_Tab {
      get {
        return _Bias_States_Tab;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        this._Bias_States_Tab = value;
      }
    }
    internal virtual System.Windows.Forms.SplitContainer SplitContainer3 {
      get {
        return _SplitContainer3;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        this._SplitContainer3 = value;
      }
    }
    internal virtual System.Windows.Forms.TableLayoutPanel TableLayoutPanel3 {
      get {
        return _TableLayoutPanel3;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        this._TableLayoutPanel3 = value;
      }
    }
    internal virtual System.Windows.Forms.TextBox bcs2_14 {
      get {
        return _bcs2_14;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        System.EventHandler value_TextChanged = this.bcs2_1_TextChanged;	
        System.Windows.Forms.TextBox temp = this._bcs2_14;
        if ((temp != null)) {
          temp.TextChanged -= value_TextChanged;
        }
        this._bcs2_14 = value;
        temp = this._bcs2_14;
        if ((temp != null)) {
          temp.TextChanged += value_TextChanged;
        }
      }
    }
    internal virtual System.Windows.Forms.TextBox bcs1_14 {
      get {
        return _bcs1_14;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        System.EventHandler value_TextChanged = this.bcs1_1_TextChanged;	
        System.Windows.Forms.TextBox temp = this._bcs1_14;
        if ((temp != null)) {
          temp.TextChanged -= value_TextChanged;
        }
        this._bcs1_14 = value;
        temp = this._bcs1_14;
        if ((temp != null)) {
          temp.TextChanged += value_TextChanged;
        }
      }
    }
    internal virtual System.Windows.Forms.TextBox bcs2_13 {
      get {
        return _bcs2_13;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        System.EventHandler value_TextChanged = this.bcs2_1_TextChanged;	
        System.Windows.Forms.TextBox temp = this._bcs2_13;
        if ((temp != null)) {
          temp.TextChanged -= value_TextChanged;
        }
        this._bcs2_13 = value;
        temp = this._bcs2_13;
        if ((temp != null)) {
          temp.TextChanged += value_TextChanged;
        }
      }
    }
    internal virtual System.Windows.Forms.TextBox bcs1_13 {
      get {
        return _bcs1_13;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        System.EventHandler value_TextChanged = this.bcs1_1_TextChanged;	
        System.Windows.Forms.TextBox temp = this._bcs1_13;
        if ((temp != null)) {
          temp.TextChanged -= value_TextChanged;
        }
        this._bcs1_13 = value;
        temp = this._bcs1_13;
        if ((temp != null)) {
          temp.TextChanged += value_TextChanged;
        }
      }
    }
    internal virtual System.Windows.Forms.TextBox bcs2_12 {
      get {
        return _bcs2_12;
      }
      [System.Diagnostics.DebuggerNonUserCode()]
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      set {
        System.EventHandler value_TextChanged = this.bcs2_1_TextChanged;	
        System.Windows.Forms.TextBox temp = this._bcs2_12;
        if ((temp != null)) {
          temp.TextChanged -= value_TextChanged;
        }
        this._bcs2_12 = value;
        temp = this._bcs2_12;
        if ((temp != null)) {
          temp.TextChanged += value_TextChanged;
        }
      }
    }
  }
}
