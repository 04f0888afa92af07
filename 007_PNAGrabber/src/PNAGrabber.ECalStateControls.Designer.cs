using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace PNAGrabber
{
    public partial class PNAGrabber : Form
    {
        #region internal Properties

        internal virtual TableLayoutPanel TableLayoutPanel2
        {
            get => _TableLayoutPanel2;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _TableLayoutPanel2 = value;
        }

        internal virtual Label Label8
        {
            get => _Label8;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _Label8 = value;
        }

        internal virtual Label Label7
        {
            get => _Label7;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _Label7 = value;
        }

        internal virtual Label Label4
        {
            get => _Label4;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _Label4 = value;
        }

        internal virtual Label Label3
        {
            get => _Label3;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _Label3 = value;
        }

        internal virtual Label LabelE0
        {
            get => _LabelE0;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _LabelE0 = value;
        }

        internal virtual Label LabelE1
        {
            get => _LabelE1;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _LabelE1 = value;
        }

        internal virtual Label LabelE2
        {
            get => _LabelE2;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _LabelE2 = value;
        }

        internal virtual Label LabelE3
        {
            get => _LabelE3;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _LabelE3 = value;
        }

        internal virtual Label LabelE4
        {
            get => _LabelE4;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _LabelE4 = value;
        }

        internal virtual Label LabelE5
        {
            get => _LabelE5;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _LabelE5 = value;
        }

        internal virtual Label LabelE6
        {
            get => _LabelE6;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _LabelE6 = value;
        }

        internal virtual Label LabelE7
        {
            get => _LabelE7;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _LabelE7 = value;
        }

        internal virtual Label LabelE8
        {
            get => _LabelE8;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _LabelE8 = value;
        }

        internal virtual Label LabelE9
        {
            get => _LabelE9;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _LabelE9 = value;
        }

        internal virtual Label LabelE10
        {
            get => _LabelE10;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _LabelE10 = value;
        }

        internal virtual Label LabelE11
        {
            get => _LabelE11;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _LabelE11 = value;
        }

        internal virtual Label LabelE12
        {
            get => _LabelE12;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _LabelE12 = value;
        }

        internal virtual Label LabelE13
        {
            get => _LabelE13;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _LabelE13 = value;
        }

        internal virtual Label LabelE14
        {
            get => _LabelE14;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _LabelE14 = value;
        }

        internal virtual TextBox ecs4_6
        {
            get => _ecs4_6;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _ecs4_6 = value;
        }

        internal virtual TextBox ecs3_6
        {
            get => _ecs3_6;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _ecs3_6 = value;
        }

        internal virtual TextBox ecs2_6
        {
            get => _ecs2_6;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _ecs2_6 = value;
        }

        internal virtual TextBox ecs1_6
        {
            get => _ecs1_6;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = ecs6_Changed;
                if (_ecs1_6 != null)
                    _ecs1_6.TextChanged -= handler;
                _ecs1_6 = value;
                if (_ecs1_6 != null)
                    _ecs1_6.TextChanged += handler;
            }
        }

        internal virtual TextBox ecs4_5
        {
            get => _ecs4_5;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _ecs4_5 = value;
        }

        internal virtual TextBox ecs3_5
        {
            get => _ecs3_5;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _ecs3_5 = value;
        }

        internal virtual TextBox ecs2_5
        {
            get => _ecs2_5;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _ecs2_5 = value;
        }

        internal virtual TextBox ecs1_5
        {
            get => _ecs1_5;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = ecs5_Changed;
                if (_ecs1_5 != null)
                    _ecs1_5.TextChanged -= handler;
                _ecs1_5 = value;
                if (_ecs1_5 != null)
                    _ecs1_5.TextChanged += handler;
            }
        }

        internal virtual TextBox ecs4_4
        {
            get => _ecs4_4;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _ecs4_4 = value;
        }

        internal virtual TextBox ecs3_4
        {
            get => _ecs3_4;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _ecs3_4 = value;
        }

        internal virtual TextBox ecs2_4
        {
            get => _ecs2_4;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _ecs2_4 = value;
        }

        internal virtual TextBox ecs1_4
        {
            get => _ecs1_4;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = ecs4_Changed;
                if (_ecs1_4 != null)
                    _ecs1_4.TextChanged -= handler;
                _ecs1_4 = value;
                if (_ecs1_4 != null)
                    _ecs1_4.TextChanged += handler;
            }
        }

        internal virtual TextBox ecs4_3
        {
            get => _ecs4_3;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _ecs4_3 = value;
        }

        internal virtual TextBox ecs3_3
        {
            get => _ecs3_3;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _ecs3_3 = value;
        }

        internal virtual TextBox ecs2_3
        {
            get => _ecs2_3;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _ecs2_3 = value;
        }

        internal virtual TextBox ecs1_3
        {
            get => _ecs1_3;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = ecs3_Changed;
                if (_ecs1_3 != null)
                    _ecs1_3.TextChanged -= handler;
                _ecs1_3 = value;
                if (_ecs1_3 != null)
                    _ecs1_3.TextChanged += handler;
            }
        }

        internal virtual TextBox ecs4_2
        {
            get => _ecs4_2;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _ecs4_2 = value;
        }

        internal virtual TextBox ecs3_2
        {
            get => _ecs3_2;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _ecs3_2 = value;
        }

        internal virtual TextBox ecs2_1
        {
            get => _ecs2_1;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _ecs2_1 = value;
        }

        internal virtual TextBox ecs2_2
        {
            get => _ecs2_2;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _ecs2_2 = value;
        }

        internal virtual TextBox ecs1_2
        {
            get => _ecs1_2;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = ecs2_Changed;
                if (_ecs1_2 != null)
                    _ecs1_2.TextChanged -= handler;
                _ecs1_2 = value;
                if (_ecs1_2 != null)
                    _ecs1_2.TextChanged += handler;
            }
        }

        internal virtual TextBox ecs4_1
        {
            get => _ecs4_1;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _ecs4_1 = value;
        }

        internal virtual TextBox ecs3_1
        {
            get => _ecs3_1;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _ecs3_1 = value;
        }

        internal virtual TextBox ecs1_1
        {
            get => _ecs1_1;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = ecs1_Changed;
                if (_ecs1_1 != null)
                    _ecs1_1.TextChanged -= handler;
                _ecs1_1 = value;
                if (_ecs1_1 != null)
                    _ecs1_1.TextChanged += handler;
            }
        }

        internal virtual TextBox ecs4_14
        {
            get => _ecs4_14;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _ecs4_14 = value;
        }

        internal virtual TextBox ecs3_14
        {
            get => _ecs3_14;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _ecs3_14 = value;
        }

        internal virtual TextBox ecs2_14
        {
            get => _ecs2_14;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _ecs2_14 = value;
        }

        internal virtual TextBox ecs1_14
        {
            get => _ecs1_14;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = ecs14_Changed;
                if (_ecs1_14 != null)
                    _ecs1_14.TextChanged -= handler;
                _ecs1_14 = value;
                if (_ecs1_14 != null)
                    _ecs1_14.TextChanged += handler;
            }
        }

        internal virtual TextBox ecs4_13
        {
            get => _ecs4_13;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _ecs4_13 = value;
        }

        internal virtual TextBox ecs3_13
        {
            get => _ecs3_13;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _ecs3_13 = value;
        }

        internal virtual TextBox ecs2_13
        {
            get => _ecs2_13;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _ecs2_13 = value;
        }

        internal virtual TextBox ecs1_13
        {
            get => _ecs1_13;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = ecs13_Changed;
                if (_ecs1_13 != null)
                    _ecs1_13.TextChanged -= handler;
                _ecs1_13 = value;
                if (_ecs1_13 != null)
                    _ecs1_13.TextChanged += handler;
            }
        }

        internal virtual TextBox ecs4_12
        {
            get => _ecs4_12;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _ecs4_12 = value;
        }

        internal virtual TextBox ecs3_12
        {
            get => _ecs3_12;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _ecs3_12 = value;
        }

        internal virtual TextBox ecs2_12
        {
            get => _ecs2_12;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _ecs2_12 = value;
        }

        internal virtual TextBox ecs1_12
        {
            get => _ecs1_12;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = ecs12_Changed;
                if (_ecs1_12 != null)
                    _ecs1_12.TextChanged -= handler;
                _ecs1_12 = value;
                if (_ecs1_12 != null)
                    _ecs1_12.TextChanged += handler;
            }
        }

        internal virtual TextBox ecs4_11
        {
            get => _ecs4_11;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _ecs4_11 = value;
        }

        internal virtual TextBox ecs3_11
        {
            get => _ecs3_11;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _ecs3_11 = value;
        }

        internal virtual TextBox ecs2_11
        {
            get => _ecs2_11;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _ecs2_11 = value;
        }

        internal virtual TextBox ecs1_11
        {
            get => _ecs1_11;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = ecs11_Changed;
                if (_ecs1_11 != null)
                    _ecs1_11.TextChanged -= handler;
                _ecs1_11 = value;
                if (_ecs1_11 != null)
                    _ecs1_11.TextChanged += handler;
            }
        }

        internal virtual TextBox ecs4_10
        {
            get => _ecs4_10;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _ecs4_10 = value;
        }

        internal virtual TextBox ecs3_10
        {
            get => _ecs3_10;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _ecs3_10 = value;
        }

        internal virtual TextBox ecs2_10
        {
            get => _ecs2_10;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _ecs2_10 = value;
        }

        internal virtual TextBox ecs1_10
        {
            get => _ecs1_10;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = ecs10_Changed;
                if (_ecs1_10 != null)
                    _ecs1_10.TextChanged -= handler;
                _ecs1_10 = value;
                if (_ecs1_10 != null)
                    _ecs1_10.TextChanged += handler;
            }
        }

        internal virtual TextBox ecs4_9
        {
            get => _ecs4_9;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _ecs4_9 = value;
        }

        internal virtual TextBox ecs3_9
        {
            get => _ecs3_9;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _ecs3_9 = value;
        }

        internal virtual TextBox ecs2_9
        {
            get => _ecs2_9;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set => _ecs2_9 = value;
        }

        #endregion internal Properties
    }

}
