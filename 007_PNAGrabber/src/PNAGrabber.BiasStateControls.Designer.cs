namespace PNAGrabber
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Windows.Forms;

    public partial class PNAGrabber : Form
    {
        [AccessedThroughProperty("bcs1_12")]
        private TextBox _bcs1_12;

        [AccessedThroughProperty("bcs2_11")]
        private TextBox _bcs2_11;

        [AccessedThroughProperty("bcs1_11")]
        private TextBox _bcs1_11;

        [AccessedThroughProperty("bcs2_10")]
        private TextBox _bcs2_10;

        [AccessedThroughProperty("bcs1_10")]
        private TextBox _bcs1_10;

        [AccessedThroughProperty("bcs2_9")]
        private TextBox _bcs2_9;

        [AccessedThroughProperty("bcs1_9")]
        private TextBox _bcs1_9;

        [AccessedThroughProperty("bcs2_8")]
        private TextBox _bcs2_8;

        [AccessedThroughProperty("bcs1_8")]
        private TextBox _bcs1_8;

        [AccessedThroughProperty("bcs2_7")]
        private TextBox _bcs2_7;

        [AccessedThroughProperty("bcs1_7")]
        private TextBox _bcs1_7;

        [AccessedThroughProperty("bcs2_6")]
        private TextBox _bcs2_6;

        [AccessedThroughProperty("bcs1_6")]
        private TextBox _bcs1_6;

        [AccessedThroughProperty("bcs2_5")]
        private TextBox _bcs2_5;

        [AccessedThroughProperty("bcs1_5")]
        private TextBox _bcs1_5;

        [AccessedThroughProperty("bcs2_4")]
        private TextBox _bcs2_4;

        [AccessedThroughProperty("bcs1_4")]
        private TextBox _bcs1_4;

        [AccessedThroughProperty("bcs2_3")]
        private TextBox _bcs2_3;

        [AccessedThroughProperty("bcs1_3")]
        private TextBox _bcs1_3;

        [AccessedThroughProperty("bcs2_1")]
        private TextBox _bcs2_1;

        [AccessedThroughProperty("bcs2_2")]
        private TextBox _bcs2_2;

        [AccessedThroughProperty("bcs1_2")]
        private TextBox _bcs1_2;

        [AccessedThroughProperty("bcs1_1")]
        private TextBox _bcs1_1;

        [AccessedThroughProperty("Label9")]
        private Label _Label9;

        [AccessedThroughProperty("Label10")]
        private Label _Label10;

        [AccessedThroughProperty("Label11")]
        private Label _Label11;

        [AccessedThroughProperty("LabelB1")]
        private Label _LabelB1;

        [AccessedThroughProperty("LabelB2")]
        private Label _LabelB2;

        [AccessedThroughProperty("LabelB3")]
        private Label _LabelB3;

        [AccessedThroughProperty("LabelB4")]
        private Label _LabelB4;

        [AccessedThroughProperty("LabelB5")]
        private Label _LabelB5;

        [AccessedThroughProperty("LabelB6")]
        private Label _LabelB6;

        [AccessedThroughProperty("LabelB7")]
        private Label _LabelB7;

        [AccessedThroughProperty("LabelB8")]
        private Label _LabelB8;

        [AccessedThroughProperty("LabelB9")]
        private Label _LabelB9;

        [AccessedThroughProperty("LabelB10")]
        private Label _LabelB10;

        [AccessedThroughProperty("LabelB11")]
        private Label _LabelB11;

        [AccessedThroughProperty("LabelB12")]
        private Label _LabelB12;

        [AccessedThroughProperty("LabelB13")]
        private Label _LabelB13;

        [AccessedThroughProperty("LabelB14")]
        private Label _LabelB14;

        [AccessedThroughProperty("Button15")]
        private Button _Button15;

        [AccessedThroughProperty("LSNAModeON")]
        private ToolStripMenuItem _LSNAModeON;

        [AccessedThroughProperty("LSNA_CG_Port")]
        private ToolStripComboBox _LSNA_CG_Port;

        [AccessedThroughProperty("NormalizeTheFundamentalToolStripMenuItem")]
        private ToolStripMenuItem _NormalizeTheFundamentalToolStripMenuItem;

        [AccessedThroughProperty("NormFreq")]
        private ToolStripTextBox _NormFreq;

        [AccessedThroughProperty("MeasureAllReceiversAtOnce")]
        private ToolStripMenuItem _MeasureAllReceiversAtOnce;

        [AccessedThroughProperty("ADSExampleFilesToolStripMenuItem")]
        private ToolStripMenuItem _ADSExampleFilesToolStripMenuItem;

        [AccessedThroughProperty("Bias_Config_Tab")]
        private TabPage _Bias_Config_Tab;

        [AccessedThroughProperty("SplitContainer4")]
        private SplitContainer _SplitContainer4;

        [AccessedThroughProperty("GroupBox2")]
        private GroupBox _GroupBox2;

        [AccessedThroughProperty("TableLayoutPanel4")]
        private TableLayoutPanel _TableLayoutPanel4;

        [AccessedThroughProperty("Label15")]
        private Label _Label15;

        [AccessedThroughProperty("Label13")]
        private Label _Label13;

        [AccessedThroughProperty("Label14")]
        private Label _Label14;

        [AccessedThroughProperty("Label12")]
        private Label _Label12;

        internal virtual TextBox bcs1_12
        {
            get
            {
                return this._bcs1_12;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.bcs1_1_TextChanged);
                TextBox textBox = this._bcs1_12;
                if (textBox != null)
                {
                    textBox.TextChanged -= handler;
                }
                this._bcs1_12 = value;
                textBox = this._bcs1_12;
                if (textBox != null)
                {
                    textBox.TextChanged += handler;
                }
            }
        }

        internal virtual TextBox bcs2_11
        {
            get
            {
                return this._bcs2_11;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.bcs2_1_TextChanged);
                TextBox textBox = this._bcs2_11;
                if (textBox != null)
                {
                    textBox.TextChanged -= handler;
                }
                this._bcs2_11 = value;
                textBox = this._bcs2_11;
                if (textBox != null)
                {
                    textBox.TextChanged += handler;
                }
            }
        }

        internal virtual TextBox bcs1_11
        {
            get
            {
                return this._bcs1_11;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.bcs1_1_TextChanged);
                TextBox textBox = this._bcs1_11;
                if (textBox != null)
                {
                    textBox.TextChanged -= handler;
                }
                this._bcs1_11 = value;
                textBox = this._bcs1_11;
                if (textBox != null)
                {
                    textBox.TextChanged += handler;
                }
            }
        }

        internal virtual TextBox bcs2_10
        {
            get
            {
                return this._bcs2_10;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.bcs2_1_TextChanged);
                TextBox textBox = this._bcs2_10;
                if (textBox != null)
                {
                    textBox.TextChanged -= handler;
                }
                this._bcs2_10 = value;
                textBox = this._bcs2_10;
                if (textBox != null)
                {
                    textBox.TextChanged += handler;
                }
            }
        }

        internal virtual TextBox bcs1_10
        {
            get
            {
                return this._bcs1_10;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.bcs1_1_TextChanged);
                TextBox textBox = this._bcs1_10;
                if (textBox != null)
                {
                    textBox.TextChanged -= handler;
                }
                this._bcs1_10 = value;
                textBox = this._bcs1_10;
                if (textBox != null)
                {
                    textBox.TextChanged += handler;
                }
            }
        }

        internal virtual TextBox bcs2_9
        {
            get
            {
                return this._bcs2_9;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.bcs2_1_TextChanged);
                TextBox textBox = this._bcs2_9;
                if (textBox != null)
                {
                    textBox.TextChanged -= handler;
                }
                this._bcs2_9 = value;
                textBox = this._bcs2_9;
                if (textBox != null)
                {
                    textBox.TextChanged += handler;
                }
            }
        }

        internal virtual TextBox bcs1_9
        {
            get
            {
                return this._bcs1_9;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.bcs1_1_TextChanged);
                TextBox textBox = this._bcs1_9;
                if (textBox != null)
                {
                    textBox.TextChanged -= handler;
                }
                this._bcs1_9 = value;
                textBox = this._bcs1_9;
                if (textBox != null)
                {
                    textBox.TextChanged += handler;
                }
            }
        }

        internal virtual TextBox bcs2_8
        {
            get
            {
                return this._bcs2_8;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.bcs2_1_TextChanged);
                TextBox textBox = this._bcs2_8;
                if (textBox != null)
                {
                    textBox.TextChanged -= handler;
                }
                this._bcs2_8 = value;
                textBox = this._bcs2_8;
                if (textBox != null)
                {
                    textBox.TextChanged += handler;
                }
            }
        }

        internal virtual TextBox bcs1_8
        {
            get
            {
                return this._bcs1_8;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.bcs1_1_TextChanged);
                TextBox textBox = this._bcs1_8;
                if (textBox != null)
                {
                    textBox.TextChanged -= handler;
                }
                this._bcs1_8 = value;
                textBox = this._bcs1_8;
                if (textBox != null)
                {
                    textBox.TextChanged += handler;
                }
            }
        }

        internal virtual TextBox bcs2_7
        {
            get
            {
                return this._bcs2_7;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.bcs2_1_TextChanged);
                TextBox textBox = this._bcs2_7;
                if (textBox != null)
                {
                    textBox.TextChanged -= handler;
                }
                this._bcs2_7 = value;
                textBox = this._bcs2_7;
                if (textBox != null)
                {
                    textBox.TextChanged += handler;
                }
            }
        }

        internal virtual TextBox bcs1_7
        {
            get
            {
                return this._bcs1_7;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.bcs1_1_TextChanged);
                TextBox textBox = this._bcs1_7;
                if (textBox != null)
                {
                    textBox.TextChanged -= handler;
                }
                this._bcs1_7 = value;
                textBox = this._bcs1_7;
                if (textBox != null)
                {
                    textBox.TextChanged += handler;
                }
            }
        }

        internal virtual TextBox bcs2_6
        {
            get
            {
                return this._bcs2_6;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.bcs2_1_TextChanged);
                TextBox textBox = this._bcs2_6;
                if (textBox != null)
                {
                    textBox.TextChanged -= handler;
                }
                this._bcs2_6 = value;
                textBox = this._bcs2_6;
                if (textBox != null)
                {
                    textBox.TextChanged += handler;
                }
            }
        }

        internal virtual TextBox bcs1_6
        {
            get
            {
                return this._bcs1_6;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.bcs1_1_TextChanged);
                TextBox textBox = this._bcs1_6;
                if (textBox != null)
                {
                    textBox.TextChanged -= handler;
                }
                this._bcs1_6 = value;
                textBox = this._bcs1_6;
                if (textBox != null)
                {
                    textBox.TextChanged += handler;
                }
            }
        }

        internal virtual TextBox bcs2_5
        {
            get
            {
                return this._bcs2_5;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.bcs2_1_TextChanged);
                TextBox textBox = this._bcs2_5;
                if (textBox != null)
                {
                    textBox.TextChanged -= handler;
                }
                this._bcs2_5 = value;
                textBox = this._bcs2_5;
                if (textBox != null)
                {
                    textBox.TextChanged += handler;
                }
            }
        }

        internal virtual TextBox bcs1_5
        {
            get
            {
                return this._bcs1_5;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.bcs1_1_TextChanged);
                TextBox textBox = this._bcs1_5;
                if (textBox != null)
                {
                    textBox.TextChanged -= handler;
                }
                this._bcs1_5 = value;
                textBox = this._bcs1_5;
                if (textBox != null)
                {
                    textBox.TextChanged += handler;
                }
            }
        }

        internal virtual TextBox bcs2_4
        {
            get
            {
                return this._bcs2_4;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.bcs2_1_TextChanged);
                TextBox textBox = this._bcs2_4;
                if (textBox != null)
                {
                    textBox.TextChanged -= handler;
                }
                this._bcs2_4 = value;
                textBox = this._bcs2_4;
                if (textBox != null)
                {
                    textBox.TextChanged += handler;
                }
            }
        }

        internal virtual TextBox bcs1_4
        {
            get
            {
                return this._bcs1_4;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.bcs1_1_TextChanged);
                TextBox textBox = this._bcs1_4;
                if (textBox != null)
                {
                    textBox.TextChanged -= handler;
                }
                this._bcs1_4 = value;
                textBox = this._bcs1_4;
                if (textBox != null)
                {
                    textBox.TextChanged += handler;
                }
            }
        }

        internal virtual TextBox bcs2_3
        {
            get
            {
                return this._bcs2_3;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.bcs2_1_TextChanged);
                TextBox textBox = this._bcs2_3;
                if (textBox != null)
                {
                    textBox.TextChanged -= handler;
                }
                this._bcs2_3 = value;
                textBox = this._bcs2_3;
                if (textBox != null)
                {
                    textBox.TextChanged += handler;
                }
            }
        }

        internal virtual TextBox bcs1_3
        {
            get
            {
                return this._bcs1_3;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.bcs1_1_TextChanged);
                TextBox textBox = this._bcs1_3;
                if (textBox != null)
                {
                    textBox.TextChanged -= handler;
                }
                this._bcs1_3 = value;
                textBox = this._bcs1_3;
                if (textBox != null)
                {
                    textBox.TextChanged += handler;
                }
            }
        }

        internal virtual TextBox bcs2_1
        {
            get
            {
                return this._bcs2_1;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.bcs2_1_TextChanged);
                TextBox textBox = this._bcs2_1;
                if (textBox != null)
                {
                    textBox.TextChanged -= handler;
                }
                this._bcs2_1 = value;
                textBox = this._bcs2_1;
                if (textBox != null)
                {
                    textBox.TextChanged += handler;
                }
            }
        }

        internal virtual TextBox bcs2_2
        {
            get
            {
                return this._bcs2_2;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.bcs2_1_TextChanged);
                TextBox textBox = this._bcs2_2;
                if (textBox != null)
                {
                    textBox.TextChanged -= handler;
                }
                this._bcs2_2 = value;
                textBox = this._bcs2_2;
                if (textBox != null)
                {
                    textBox.TextChanged += handler;
                }
            }
        }

        internal virtual TextBox bcs1_2
        {
            get
            {
                return this._bcs1_2;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.bcs1_1_TextChanged);
                TextBox textBox = this._bcs1_2;
                if (textBox != null)
                {
                    textBox.TextChanged -= handler;
                }
                this._bcs1_2 = value;
                textBox = this._bcs1_2;
                if (textBox != null)
                {
                    textBox.TextChanged += handler;
                }
            }
        }

        internal virtual TextBox bcs1_1
        {
            get
            {
                return this._bcs1_1;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.bcs1_1_TextChanged);
                TextBox textBox = this._bcs1_1;
                if (textBox != null)
                {
                    textBox.TextChanged -= handler;
                }
                this._bcs1_1 = value;
                textBox = this._bcs1_1;
                if (textBox != null)
                {
                    textBox.TextChanged += handler;
                }
            }
        }

        internal virtual Label Label9
        {
            get
            {
                return this._Label9;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._Label9 = value;
            }
        }

        internal virtual Label Label10
        {
            get
            {
                return this._Label10;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._Label10 = value;
            }
        }

        internal virtual Label Label11
        {
            get
            {
                return this._Label11;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._Label11 = value;
            }
        }

        internal virtual Label LabelB1
        {
            get
            {
                return this._LabelB1;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._LabelB1 = value;
            }
        }

        internal virtual Label LabelB2
        {
            get
            {
                return this._LabelB2;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._LabelB2 = value;
            }
        }

        internal virtual Label LabelB3
        {
            get
            {
                return this._LabelB3;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._LabelB3 = value;
            }
        }

        internal virtual Label LabelB4
        {
            get
            {
                return this._LabelB4;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._LabelB4 = value;
            }
        }

        internal virtual Label LabelB5
        {
            get
            {
                return this._LabelB5;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._LabelB5 = value;
            }
        }

        internal virtual Label LabelB6
        {
            get
            {
                return this._LabelB6;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._LabelB6 = value;
            }
        }

        internal virtual Label LabelB7
        {
            get
            {
                return this._LabelB7;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._LabelB7 = value;
            }
        }

        internal virtual Label LabelB8
        {
            get
            {
                return this._LabelB8;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._LabelB8 = value;
            }
        }

        internal virtual Label LabelB9
        {
            get
            {
                return this._LabelB9;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._LabelB9 = value;
            }
        }

        internal virtual Label LabelB10
        {
            get
            {
                return this._LabelB10;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._LabelB10 = value;
            }
        }

        internal virtual Label LabelB11
        {
            get
            {
                return this._LabelB11;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._LabelB11 = value;
            }
        }

        internal virtual Label LabelB12
        {
            get
            {
                return this._LabelB12;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._LabelB12 = value;
            }
        }

        internal virtual Label LabelB13
        {
            get
            {
                return this._LabelB13;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._LabelB13 = value;
            }
        }

        internal virtual Label LabelB14
        {
            get
            {
                return this._LabelB14;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._LabelB14 = value;
            }
        }

        internal virtual Button Button15
        {
            get
            {
                return this._Button15;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.MeasureAll_Click);
                Button button = this._Button15;
                if (button != null)
                {
                    button.Click -= handler;
                }
                this._Button15 = value;
                button = this._Button15;
                if (button != null)
                {
                    button.Click += handler;
                }
            }
        }

        internal virtual ToolStripMenuItem LSNAModeON
        {
            get
            {
                return this._LSNAModeON;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._LSNAModeON = value;
            }
        }

        internal virtual ToolStripComboBox LSNA_CG_Port
        {
            get
            {
                return this._LSNA_CG_Port;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._LSNA_CG_Port = value;
            }
        }

        internal virtual ToolStripMenuItem NormalizeTheFundamentalToolStripMenuItem
        {
            get
            {
                return this._NormalizeTheFundamentalToolStripMenuItem;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._NormalizeTheFundamentalToolStripMenuItem = value;
            }
        }

        internal virtual ToolStripTextBox NormFreq
        {
            get
            {
                return this._NormFreq;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._NormFreq = value;
            }
        }

        internal virtual ToolStripMenuItem MeasureAllReceiversAtOnce
        {
            get
            {
                return this._MeasureAllReceiversAtOnce;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.MeasureAllReceiversAtOnce_Click);
                ToolStripMenuItem item = this._MeasureAllReceiversAtOnce;
                if (item != null)
                {
                    item.Click -= handler;
                }
                this._MeasureAllReceiversAtOnce = value;
                item = this._MeasureAllReceiversAtOnce;
                if (item != null)
                {
                    item.Click += handler;
                }
            }
        }

        internal virtual ToolStripMenuItem ADSExampleFilesToolStripMenuItem
        {
            get
            {
                return this._ADSExampleFilesToolStripMenuItem;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.ADSExampleFilesToolStripMenuItem_Click);
                ToolStripMenuItem item = this._ADSExampleFilesToolStripMenuItem;
                if (item != null)
                {
                    item.Click -= handler;
                }
                this._ADSExampleFilesToolStripMenuItem = value;
                item = this._ADSExampleFilesToolStripMenuItem;
                if (item != null)
                {
                    item.Click += handler;
                }
            }
        }

        internal virtual TabPage Bias_Config_Tab
        {
            get
            {
                return this._Bias_Config_Tab;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._Bias_Config_Tab = value;
            }
        }

        internal virtual SplitContainer SplitContainer4
        {
            get
            {
                return this._SplitContainer4;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._SplitContainer4 = value;
            }
        }

        internal virtual GroupBox GroupBox2
        {
            get
            {
                return this._GroupBox2;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._GroupBox2 = value;
            }
        }

        internal virtual TableLayoutPanel TableLayoutPanel4
        {
            get
            {
                return this._TableLayoutPanel4;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._TableLayoutPanel4 = value;
            }
        }

        internal virtual Label Label15
        {
            get
            {
                return this._Label15;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._Label15 = value;
            }
        }

        internal virtual Label Label13
        {
            get
            {
                return this._Label13;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._Label13 = value;
            }
        }

        internal virtual Label Label14
        {
            get
            {
                return this._Label14;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._Label14 = value;
            }
        }

        internal virtual Label Label12
        {
            get
            {
                return this._Label12;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._Label12 = value;
            }
        }
    }
}
