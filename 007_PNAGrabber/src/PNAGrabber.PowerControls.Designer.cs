using Microsoft.VisualBasic;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace PNAGrabber
{
	public partial class PNAGrabber : System.Windows.Forms.Form
	{

		internal virtual System.Windows.Forms.TableLayoutPanel TableLayoutPanel5 {
			get { return _TableLayoutPanel5; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _TableLayoutPanel5 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs4_14 {
			get { return _pcs4_14; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _pcs4_14 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs3_14 {
			get { return _pcs3_14; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _pcs3_14 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs2_14 {
			get { return _pcs2_14; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _pcs2_14 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs1_14 {
			get { return _pcs1_14; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_pcs1_14 != null) {
					_pcs1_14.TextChanged -= pcs14_Changed;
				}
				_pcs1_14 = value;
				if (_pcs1_14 != null) {
					_pcs1_14.TextChanged += pcs14_Changed;
				}
			}
		}

		internal virtual System.Windows.Forms.TextBox pcs4_13 {
			get { return _pcs4_13; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _pcs4_13 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs3_13 {
			get { return _pcs3_13; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _pcs3_13 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs2_13 {
			get { return _pcs2_13; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _pcs2_13 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs1_13 {
			get { return _pcs1_13; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_pcs1_13 != null) {
					_pcs1_13.TextChanged -= pcs13_Changed;
				}
				_pcs1_13 = value;
				if (_pcs1_13 != null) {
					_pcs1_13.TextChanged += pcs13_Changed;
				}
			}
		}

		internal virtual System.Windows.Forms.TextBox pcs4_12 {
			get { return _pcs4_12; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _pcs4_12 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs3_12 {
			get { return _pcs3_12; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _pcs3_12 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs2_12 {
			get { return _pcs2_12; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _pcs2_12 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs1_12 {
			get { return _pcs1_12; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_pcs1_12 != null) {
					_pcs1_12.TextChanged -= pcs12_Changed;
				}
				_pcs1_12 = value;
				if (_pcs1_12 != null) {
					_pcs1_12.TextChanged += pcs12_Changed;
				}
			}
		}

		internal virtual System.Windows.Forms.TextBox pcs4_11 {
			get { return _pcs4_11; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _pcs4_11 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs3_11 {
			get { return _pcs3_11; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _pcs3_11 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs2_11 {
			get { return _pcs2_11; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _pcs2_11 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs1_11 {
			get { return _pcs1_11; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_pcs1_11 != null) {
					_pcs1_11.TextChanged -= pcs11_Changed;
				}
				_pcs1_11 = value;
				if (_pcs1_11 != null) {
					_pcs1_11.TextChanged += pcs11_Changed;
				}
			}
		}

		internal virtual System.Windows.Forms.TextBox pcs4_10 {
			get { return _pcs4_10; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _pcs4_10 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs3_10 {
			get { return _pcs3_10; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _pcs3_10 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs2_10 {
			get { return _pcs2_10; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _pcs2_10 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs1_10 {
			get { return _pcs1_10; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_pcs1_10 != null) {
					_pcs1_10.TextChanged -= pcs10_Changed;
				}
				_pcs1_10 = value;
				if (_pcs1_10 != null) {
					_pcs1_10.TextChanged += pcs10_Changed;
				}
			}
		}

		internal virtual System.Windows.Forms.TextBox pcs4_9 {
			get { return _pcs4_9; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _pcs4_9 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs3_9 {
			get { return _pcs3_9; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _pcs3_9 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs2_9 {
			get { return _pcs2_9; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _pcs2_9 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs1_9 {
			get { return _pcs1_9; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_pcs1_9 != null) {
					_pcs1_9.TextChanged -= pcs9_Changed;
				}
				_pcs1_9 = value;
				if (_pcs1_9 != null) {
					_pcs1_9.TextChanged += pcs9_Changed;
				}
			}
		}

		internal virtual System.Windows.Forms.TextBox pcs4_8 {
			get { return _pcs4_8; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _pcs4_8 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs3_8 {
			get { return _pcs3_8; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _pcs3_8 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs2_8 {
			get { return _pcs2_8; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _pcs2_8 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs1_8 {
			get { return _pcs1_8; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_pcs1_8 != null) {
					_pcs1_8.TextChanged -= pcs8_Changed;
				}
				_pcs1_8 = value;
				if (_pcs1_8 != null) {
					_pcs1_8.TextChanged += pcs8_Changed;
				}
			}
		}

		internal virtual System.Windows.Forms.TextBox pcs4_7 {
			get { return _pcs4_7; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _pcs4_7 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs3_7 {
			get { return _pcs3_7; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _pcs3_7 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs2_7 {
			get { return _pcs2_7; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _pcs2_7 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs1_7 {
			get { return _pcs1_7; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_pcs1_7 != null) {
					_pcs1_7.TextChanged -= pcs7_Changed;
				}
				_pcs1_7 = value;
				if (_pcs1_7 != null) {
					_pcs1_7.TextChanged += pcs7_Changed;
				}
			}
		}

		internal virtual System.Windows.Forms.TextBox pcs4_6 {
			get { return _pcs4_6; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _pcs4_6 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs3_6 {
			get { return _pcs3_6; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _pcs3_6 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs2_6 {
			get { return _pcs2_6; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _pcs2_6 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs1_6 {
			get { return _pcs1_6; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_pcs1_6 != null) {
					_pcs1_6.TextChanged -= pcs6_Changed;
				}
				_pcs1_6 = value;
				if (_pcs1_6 != null) {
					_pcs1_6.TextChanged += pcs6_Changed;
				}
			}
		}

		internal virtual System.Windows.Forms.TextBox pcs4_5 {
			get { return _pcs4_5; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _pcs4_5 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs3_5 {
			get { return _pcs3_5; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _pcs3_5 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs2_5 {
			get { return _pcs2_5; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _pcs2_5 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs1_5 {
			get { return _pcs1_5; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_pcs1_5 != null) {
					_pcs1_5.TextChanged -= pcs5_Changed;
				}
				_pcs1_5 = value;
				if (_pcs1_5 != null) {
					_pcs1_5.TextChanged += pcs5_Changed;
				}
			}
		}

		internal virtual System.Windows.Forms.TextBox pcs4_4 {
			get { return _pcs4_4; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _pcs4_4 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs3_4 {
			get { return _pcs3_4; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _pcs3_4 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs2_4 {
			get { return _pcs2_4; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _pcs2_4 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs1_4 {
			get { return _pcs1_4; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_pcs1_4 != null) {
					_pcs1_4.TextChanged -= pcs4_Changed;
				}
				_pcs1_4 = value;
				if (_pcs1_4 != null) {
					_pcs1_4.TextChanged += pcs4_Changed;
				}
			}
		}

		internal virtual System.Windows.Forms.TextBox pcs4_3 {
			get { return _pcs4_3; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _pcs4_3 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs3_3 {
			get { return _pcs3_3; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _pcs3_3 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs2_3 {
			get { return _pcs2_3; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _pcs2_3 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs1_3 {
			get { return _pcs1_3; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_pcs1_3 != null) {
					_pcs1_3.TextChanged -= pcs3_Changed;
				}
				_pcs1_3 = value;
				if (_pcs1_3 != null) {
					_pcs1_3.TextChanged += pcs3_Changed;
				}
			}
		}

		internal virtual System.Windows.Forms.TextBox pcs4_2 {
			get { return _pcs4_2; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _pcs4_2 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs3_2 {
			get { return _pcs3_2; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _pcs3_2 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs2_1 {
			get { return _pcs2_1; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _pcs2_1 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs2_2 {
			get { return _pcs2_2; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _pcs2_2 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs1_2 {
			get { return _pcs1_2; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_pcs1_2 != null) {
					_pcs1_2.TextChanged -= pcs2_Changed;
				}
				_pcs1_2 = value;
				if (_pcs1_2 != null) {
					_pcs1_2.TextChanged += pcs2_Changed;
				}
			}
		}

		internal virtual System.Windows.Forms.TextBox pcs4_1 {
			get { return _pcs4_1; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _pcs4_1 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs3_1 {
			get { return _pcs3_1; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _pcs3_1 = value; }
		}

		internal virtual System.Windows.Forms.TextBox pcs1_1 {
			get { return _pcs1_1; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_pcs1_1 != null) {
					_pcs1_1.TextChanged -= pcs1_Changed;
				}
				_pcs1_1 = value;
				if (_pcs1_1 != null) {
					_pcs1_1.TextChanged += pcs1_Changed;
				}
			}
		}

		internal virtual System.Windows.Forms.Label Label23 {
			get { return _Label23; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _Label23 = value; }
		}

		internal virtual System.Windows.Forms.Label Label24 {
			get { return _Label24; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _Label24 = value; }
		}

		internal virtual System.Windows.Forms.Label Label25 {
			get { return _Label25; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _Label25 = value; }
		}

		internal virtual System.Windows.Forms.Label Label26 {
			get { return _Label26; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _Label26 = value; }
		}

		internal virtual System.Windows.Forms.Label Label27 {
			get { return _Label27; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _Label27 = value; }
		}

		internal virtual System.Windows.Forms.Label LabelP1 {
			get { return _LabelP1; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _LabelP1 = value; }
		}

		internal virtual System.Windows.Forms.Label LabelP2 {
			get { return _LabelP2; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _LabelP2 = value; }
		}

		internal virtual System.Windows.Forms.Label LabelP3 {
			get { return _LabelP3; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _LabelP3 = value; }
		}

		internal virtual System.Windows.Forms.Label LabelP4 {
			get { return _LabelP4; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _LabelP4 = value; }
		}
	}
}
