/*
 * Recomputes the enabled state, numeric limits and display text of the measurement form's controls
 * from what the user has entered. RefreshScreen first decides which of the fourteen measurement
 * slots can run: each slot needs a file name, an existing save directory, a measurement type, an
 * accepted extension and valid bias entries. It then fits the CH1 and CH2 limit and set-point
 * controls to the selected force mode and range, and checks every bias-step entry against a limit
 * derived along the way. Finally it enables the measure-all controls, copies slot file names into
 * three rows of labels, remembers the save directory and writes a status message. The flags fBias,
 * fReadyToMeasure and BiasCurrentLimitmA are built up step by step, so each later check relies on
 * the steps above it having run first.
 */
using System;
using System.IO;
using System.Windows.Forms;
using Complex_Number_Class;
using CustomFormControls;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.VisualBasic.FileIO;
using Microsoft.VisualBasic.Logging;
using Measurement;
using PNAGrabber.My.Resources;
using PNAUtility;
using U2722Alib;

namespace PNAGrabber
{
	public partial class PNAGrabber : Form
	{
		/// <summary>
		/// Takes no arguments and returns nothing; its result is the new state of the form's
		/// controls plus the fields myDebugOn, myDebugECalOn and CurrentSaveDirectory. Each call
		/// rebuilds those states from the controls' current contents, except CurrentSaveDirectory,
		/// which keeps its old value while the typed directory does not exist.
		/// </summary>
		public void RefreshScreen()
		{
			// While SuspendChangeHandler is set the whole refresh is skipped, so controls can be
			// filled in bulk without this method running part-way through and judging half-set
			// values.
			if (!SuspendChangeHandler)
			{
				// The PNA and ECal debug flags simply mirror their menu check marks on every
				// refresh.
				myDebugOn = PutPNAInterfaceInDebugModeToolStripMenuItem.Checked;
				myDebugECalOn = PutECalInterfaceInDebugModeToolStripMenuItem.Checked;
				// The bias-state setting control can only be used when a bias supply is
				// configured.
				SetBiasState.Enabled = BiasSupplyConfigured;
				// check if the bias is set ok.  If a bias supply is configured, should always be OK...

				bool fBias = true;
				// With no bias supply configured, fBias drops to false as soon as any of the 28
				// bias-step boxes (bcs2_1..14, then bcs1_1..14) holds text that
				// IsNumericInternational accepts. Later, fBias gates every slot button, the ready
				// flag and the status message.
				if (!BiasSupplyConfigured)
				{
					if (modComplexFunctions.IsNumericInternational(bcs2_1.Text))
					{
						fBias = false;
					}

					if (modComplexFunctions.IsNumericInternational(bcs2_2.Text))
					{
						fBias = false;
					}

					if (modComplexFunctions.IsNumericInternational(bcs2_3.Text))
					{
						fBias = false;
					}

					if (modComplexFunctions.IsNumericInternational(bcs2_4.Text))
					{
						fBias = false;
					}

					if (modComplexFunctions.IsNumericInternational(bcs2_5.Text))
					{
						fBias = false;
					}

					if (modComplexFunctions.IsNumericInternational(bcs2_6.Text))
					{
						fBias = false;
					}

					if (modComplexFunctions.IsNumericInternational(bcs2_7.Text))
					{
						fBias = false;
					}

					if (modComplexFunctions.IsNumericInternational(bcs2_8.Text))
					{
						fBias = false;
					}

					if (modComplexFunctions.IsNumericInternational(bcs2_9.Text))
					{
						fBias = false;
					}

					if (modComplexFunctions.IsNumericInternational(bcs2_10.Text))
					{
						fBias = false;
					}

					if (modComplexFunctions.IsNumericInternational(bcs2_11.Text))
					{
						fBias = false;
					}

					if (modComplexFunctions.IsNumericInternational(bcs2_12.Text))
					{
						fBias = false;
					}

					if (modComplexFunctions.IsNumericInternational(bcs2_13.Text))
					{
						fBias = false;
					}

					if (modComplexFunctions.IsNumericInternational(bcs2_14.Text))
					{
						fBias = false;
					}

					// The CH1 boxes follow the same rule as the CH2 boxes above, so the order of
					// these tests does not matter; any single hit is enough.
					if (modComplexFunctions.IsNumericInternational(bcs1_1.Text))
					{
						fBias = false;
					}

					if (modComplexFunctions.IsNumericInternational(bcs1_2.Text))
					{
						fBias = false;
					}

					if (modComplexFunctions.IsNumericInternational(bcs1_3.Text))
					{
						fBias = false;
					}

					if (modComplexFunctions.IsNumericInternational(bcs1_4.Text))
					{
						fBias = false;
					}

					if (modComplexFunctions.IsNumericInternational(bcs1_5.Text))
					{
						fBias = false;
					}

					if (modComplexFunctions.IsNumericInternational(bcs1_6.Text))
					{
						fBias = false;
					}

					if (modComplexFunctions.IsNumericInternational(bcs1_7.Text))
					{
						fBias = false;
					}

					if (modComplexFunctions.IsNumericInternational(bcs1_8.Text))
					{
						fBias = false;
					}

					if (modComplexFunctions.IsNumericInternational(bcs1_9.Text))
					{
						fBias = false;
					}

					if (modComplexFunctions.IsNumericInternational(bcs1_10.Text))
					{
						fBias = false;
					}

					if (modComplexFunctions.IsNumericInternational(bcs1_11.Text))
					{
						fBias = false;
					}

					if (modComplexFunctions.IsNumericInternational(bcs1_12.Text))
					{
						fBias = false;
					}

					if (modComplexFunctions.IsNumericInternational(bcs1_13.Text))
					{
						fBias = false;
					}

					if (modComplexFunctions.IsNumericInternational(bcs1_14.Text))
					{
						fBias = false;
					}
				}
				
				// A slot button is enabled only when the save directory exists, the slot's file
				// name is not empty, a type is chosen in its combo box, CheckExt accepts the name
				// and fBias holds. The && operators stop at the first false term, so CheckExt only
				// sees names that passed the earlier tests. The same pattern repeats for slots 2
				// to 14.
				ButtonM1.Enabled = My.MyProject.Computer.FileSystem.DirectoryExists(DirectoryPath.Text) && (Operators.CompareString(TextBox1.Text, "", false) != 0) && (ComboBox1.SelectedIndex >= 0) && CheckExt(TextBox1.Text) && fBias;
				ButtonM2.Enabled = My.MyProject.Computer.FileSystem.DirectoryExists(DirectoryPath.Text) && (Operators.CompareString(TextBox2.Text, "", false) != 0) && (ComboBox2.SelectedIndex >= 0) && CheckExt(TextBox2.Text) && fBias;
				ButtonM3.Enabled = My.MyProject.Computer.FileSystem.DirectoryExists(DirectoryPath.Text) && (Operators.CompareString(TextBox3.Text, "", false) != 0) && (ComboBox3.SelectedIndex >= 0) && CheckExt(TextBox3.Text) && fBias;
				ButtonM4.Enabled = My.MyProject.Computer.FileSystem.DirectoryExists(DirectoryPath.Text) && (Operators.CompareString(TextBox4.Text, "", false) != 0) && (ComboBox4.SelectedIndex >= 0) && CheckExt(TextBox4.Text) && fBias;
				ButtonM5.Enabled = My.MyProject.Computer.FileSystem.DirectoryExists(DirectoryPath.Text) && (Operators.CompareString(TextBox5.Text, "", false) != 0) && (ComboBox5.SelectedIndex >= 0) && CheckExt(TextBox5.Text) && fBias;
				ButtonM6.Enabled = My.MyProject.Computer.FileSystem.DirectoryExists(DirectoryPath.Text) && (Operators.CompareString(TextBox6.Text, "", false) != 0) && (ComboBox6.SelectedIndex >= 0) && CheckExt(TextBox6.Text) && fBias;
				ButtonM7.Enabled = My.MyProject.Computer.FileSystem.DirectoryExists(DirectoryPath.Text) && (Operators.CompareString(TextBox7.Text, "", false) != 0) && (ComboBox7.SelectedIndex >= 0) && CheckExt(TextBox7.Text) && fBias;
				ButtonM8.Enabled = My.MyProject.Computer.FileSystem.DirectoryExists(DirectoryPath.Text) && (Operators.CompareString(TextBox8.Text, "", false) != 0) && (ComboBox8.SelectedIndex >= 0) && CheckExt(TextBox8.Text) && fBias;
				ButtonM9.Enabled = My.MyProject.Computer.FileSystem.DirectoryExists(DirectoryPath.Text) && (Operators.CompareString(TextBox9.Text, "", false) != 0) && (ComboBox9.SelectedIndex >= 0) && CheckExt(TextBox9.Text) && fBias;
				ButtonM10.Enabled = My.MyProject.Computer.FileSystem.DirectoryExists(DirectoryPath.Text) && (Operators.CompareString(TextBox10.Text, "", false) != 0) && (ComboBox10.SelectedIndex >= 0) && CheckExt(TextBox10.Text) && fBias;
				ButtonM11.Enabled = My.MyProject.Computer.FileSystem.DirectoryExists(DirectoryPath.Text) && (Operators.CompareString(TextBox11.Text, "", false) != 0) && (ComboBox11.SelectedIndex >= 0) && CheckExt(TextBox11.Text) && fBias;
				ButtonM12.Enabled = My.MyProject.Computer.FileSystem.DirectoryExists(DirectoryPath.Text) && (Operators.CompareString(TextBox12.Text, "", false) != 0) && (ComboBox12.SelectedIndex >= 0) && CheckExt(TextBox12.Text) && fBias;
				ButtonM13.Enabled = My.MyProject.Computer.FileSystem.DirectoryExists(DirectoryPath.Text) && (Operators.CompareString(TextBox13.Text, "", false) != 0) && (ComboBox13.SelectedIndex >= 0) && CheckExt(TextBox13.Text) && fBias;
				ButtonM14.Enabled = My.MyProject.Computer.FileSystem.DirectoryExists(DirectoryPath.Text) && (Operators.CompareString(TextBox14.Text, "", false) != 0) && (ComboBox14.SelectedIndex >= 0) && CheckExt(TextBox14.Text) && fBias;

				// Measurement types above index 2 also need a .w1p or .w2p extension. The
				// extension is lowercased and any "_binary" is removed first, so "run.W2P_binary"
				// gives ".w2p" and keeps the button, while "run.s2p" with type 3 disables it. This
				// step can only turn a button off, so it has to run after the enabling lines
				// above. The single & evaluates all three terms.
				if ((ComboBox1.SelectedIndex > 2) & (Operators.CompareString(Path.GetExtension(TextBox1.Text).ToLower().Replace("_binary", ""), ".w1p", false) != 0) & (Operators.CompareString(Path.GetExtension(TextBox1.Text).ToLower().Replace("_binary", ""), ".w2p", false) != 0))
				{
					ButtonM1.Enabled = false;
				}
				if ((ComboBox2.SelectedIndex > 2) & (Operators.CompareString(Path.GetExtension(TextBox2.Text).ToLower().Replace("_binary", ""), ".w1p", false) != 0) & (Operators.CompareString(Path.GetExtension(TextBox2.Text).ToLower().Replace("_binary", ""), ".w2p", false) != 0))
				{
					ButtonM2.Enabled = false;
				}
				if ((ComboBox3.SelectedIndex > 2) & (Operators.CompareString(Path.GetExtension(TextBox3.Text).ToLower().Replace("_binary", ""), ".w1p", false) != 0) & (Operators.CompareString(Path.GetExtension(TextBox3.Text).ToLower().Replace("_binary", ""), ".w2p", false) != 0))
				{
					ButtonM3.Enabled = false;
				}
				if ((ComboBox4.SelectedIndex > 2) & (Operators.CompareString(Path.GetExtension(TextBox4.Text).ToLower().Replace("_binary", ""), ".w1p", false) != 0) & (Operators.CompareString(Path.GetExtension(TextBox4.Text).ToLower().Replace("_binary", ""), ".w2p", false) != 0))
				{
					ButtonM4.Enabled = false;
				}
				if ((ComboBox5.SelectedIndex > 2) & (Operators.CompareString(Path.GetExtension(TextBox5.Text).ToLower().Replace("_binary", ""), ".w1p", false) != 0) & (Operators.CompareString(Path.GetExtension(TextBox5.Text).ToLower().Replace("_binary", ""), ".w2p", false) != 0))
				{
					ButtonM5.Enabled = false;
				}
				if ((ComboBox6.SelectedIndex > 2) & (Operators.CompareString(Path.GetExtension(TextBox6.Text).ToLower().Replace("_binary", ""), ".w1p", false) != 0) & (Operators.CompareString(Path.GetExtension(TextBox6.Text).ToLower().Replace("_binary", ""), ".w2p", false) != 0))
				{
					ButtonM6.Enabled = false;
				}
				if ((ComboBox7.SelectedIndex > 2) & (Operators.CompareString(Path.GetExtension(TextBox7.Text).ToLower().Replace("_binary", ""), ".w1p", false) != 0) & (Operators.CompareString(Path.GetExtension(TextBox7.Text).ToLower().Replace("_binary", ""), ".w2p", false) != 0))
				{
					ButtonM7.Enabled = false;
				}
				if ((ComboBox8.SelectedIndex > 2) & (Operators.CompareString(Path.GetExtension(TextBox8.Text).ToLower().Replace("_binary", ""), ".w1p", false) != 0) & (Operators.CompareString(Path.GetExtension(TextBox8.Text).ToLower().Replace("_binary", ""), ".w2p", false) != 0))
				{
					ButtonM8.Enabled = false;
				}
				if ((ComboBox9.SelectedIndex > 2) & (Operators.CompareString(Path.GetExtension(TextBox9.Text).ToLower().Replace("_binary", ""), ".w1p", false) != 0) & (Operators.CompareString(Path.GetExtension(TextBox9.Text).ToLower().Replace("_binary", ""), ".w2p", false) != 0))
				{
					ButtonM9.Enabled = false;
				}
				if ((ComboBox10.SelectedIndex > 2) & (Operators.CompareString(Path.GetExtension(TextBox10.Text).ToLower().Replace("_binary", ""), ".w1p", false) != 0) & (Operators.CompareString(Path.GetExtension(TextBox10.Text).ToLower().Replace("_binary", ""), ".w2p", false) != 0))
				{
					ButtonM10.Enabled = false;
				}
				if ((ComboBox11.SelectedIndex > 2) & (Operators.CompareString(Path.GetExtension(TextBox11.Text).ToLower().Replace("_binary", ""), ".w1p", false) != 0) & (Operators.CompareString(Path.GetExtension(TextBox11.Text).ToLower().Replace("_binary", ""), ".w2p", false) != 0))
				{
					ButtonM11.Enabled = false;
				}
				if ((ComboBox12.SelectedIndex > 2) & (Operators.CompareString(Path.GetExtension(TextBox12.Text).ToLower().Replace("_binary", ""), ".w1p", false) != 0) & (Operators.CompareString(Path.GetExtension(TextBox12.Text).ToLower().Replace("_binary", ""), ".w2p", false) != 0))
				{
					ButtonM12.Enabled = false;
				}
				if ((ComboBox13.SelectedIndex > 2) & (Operators.CompareString(Path.GetExtension(TextBox13.Text).ToLower().Replace("_binary", ""), ".w1p", false) != 0) & (Operators.CompareString(Path.GetExtension(TextBox13.Text).ToLower().Replace("_binary", ""), ".w2p", false) != 0))
				{
					ButtonM13.Enabled = false;
				}
				if ((ComboBox14.SelectedIndex > 2) & (Operators.CompareString(Path.GetExtension(TextBox14.Text).ToLower().Replace("_binary", ""), ".w1p", false) != 0) & (Operators.CompareString(Path.GetExtension(TextBox14.Text).ToLower().Replace("_binary", ""), ".w2p", false) != 0))
				{
					ButtonM14.Enabled = false;
				}
				// Runs after all fourteen slot buttons have their final enabled state for this
				// refresh.
				UpdateCheckBoxes();

				// Overall readiness starts as true when at least one slot button is enabled.
				bool fReadyToMeasure = ButtonM1.Enabled || ButtonM2.Enabled || ButtonM3.Enabled || ButtonM4.Enabled || ButtonM5.Enabled || ButtonM6.Enabled || ButtonM7.Enabled || ButtonM8.Enabled || ButtonM9.Enabled || ButtonM10.Enabled || ButtonM11.Enabled || ButtonM12.Enabled || ButtonM13.Enabled || ButtonM14.Enabled;

				// The averages count must pass Versioned.IsNumeric, the same test that drives the
				// status message further down.
				fReadyToMeasure = fReadyToMeasure && (Versioned.IsNumeric(GPIBAverages.Text));

				fReadyToMeasure = fReadyToMeasure && My.MyProject.Computer.FileSystem.DirectoryExists(DirectoryPath.Text);

				// In LSNA mode a port must also be chosen in LSNA_CG_Port; outside that mode the
				// port selection is ignored.
				if (LSNAModeON.Checked)
				{
					fReadyToMeasure = fReadyToMeasure && (LSNA_CG_Port.SelectedIndex >= 0);
				}
				
				// Only force mode index 2 uses the beta estimate, so that control and its label
				// are enabled just for that mode.
				BetaEstimateControl.Enabled = (CH1_Force.SelectedIndex == 2);
				Label22.Enabled = (CH1_Force.SelectedIndex == 2);
				
				int Range01Code = CH1_CurrentRange.SelectedIndex;

				// Maps the CH1 current range to the compliance control's maximum, step and
				// decimals, from 120 down to 0.001 in decades. Index -1 (nothing chosen) is
				// treated like range 0. An index above 5 leaves the previous settings in place.
				switch (Range01Code)
				{
					case -1:
					case 0:
						CH1_CurrentLimit.Maximum = 120m;
						CH1_CurrentLimit.Increment = 1m;
						CH1_CurrentLimit.DecimalPlaces = 3;
						break;
					case 1:
						CH1_CurrentLimit.Maximum = 10m;
						CH1_CurrentLimit.Increment = 1m;
						CH1_CurrentLimit.DecimalPlaces = 3;
						break;
					case 2:
						CH1_CurrentLimit.Maximum = 1m;
						CH1_CurrentLimit.Increment = 0.1m;
						CH1_CurrentLimit.DecimalPlaces = 3;
						break;
					case 3:
						CH1_CurrentLimit.Maximum = 0.1m;
						CH1_CurrentLimit.Increment = 0.01m;
						CH1_CurrentLimit.DecimalPlaces = 3;
						break;
					case 4:
						CH1_CurrentLimit.Maximum = 0.01m;
						CH1_CurrentLimit.Increment = 0.001m;
						CH1_CurrentLimit.DecimalPlaces = 4;
						break;
					case 5:
						CH1_CurrentLimit.Maximum = 0.001m;
						CH1_CurrentLimit.Increment = 0.0001m;
						CH1_CurrentLimit.DecimalPlaces = 5;
						break;
				}
				
				// The existing value is pulled back into [0, Maximum] because a smaller range can
				// leave it above the new top. For example, 50 under range 1 becomes 10.
				if (Convert.ToDouble(CH1_CurrentLimit.Value) < 0.0)
				{
					CH1_CurrentLimit.Value = 0.0m;
				}
				
				if (decimal.Compare(CH1_CurrentLimit.Value, CH1_CurrentLimit.Maximum) > 0)
				{
					CH1_CurrentLimit.Value = CH1_CurrentLimit.Maximum;
				}
				
				// BiasCurrentLimitmA holds the symmetric bound for the CH1 set point and then
				// serves as the limit for checking the bcs1 boxes. Later it is reassigned for CH2,
				// so its value at any point depends on which steps have already run.
				double BiasCurrentLimitmA = 20;
				// Force index 0, or no selection, is the voltage-forcing case: the current-limit
				// control is active and the set point is bounded by the voltage range.
				if (CH1_Force.SelectedIndex <= 0)
				{
					// limit is in volts
					CH1_CurrentLimit.Enabled = true;
					CH1_VoltageLimit.Enabled = false;
					if (CH1_Force.SelectedIndex > 1)
					{
						CH1_VoltageLimit.Enabled = true;
					}
					Label10.Text = "CH1 Voltage (V)";

					// Voltage range 0 (or none) allows ±20 in steps of 1 with 2 decimals. Any
					// other range allows ±2 in steps of 0.1 with 3 decimals.
					if (CH1_VoltageRange.SelectedIndex <= 0)
					{
						BiasCurrentLimitmA = 20; // select the max range
						CH1_Bias_State_Set_Point.Increment = 1.00m;
						CH1_Bias_State_Set_Point.DecimalPlaces = 2;
					}
					else
					{
						BiasCurrentLimitmA = 2;
						CH1_Bias_State_Set_Point.Increment = 0.1m;
						CH1_Bias_State_Set_Point.DecimalPlaces = 3;
					}
					
					// Maximum and Minimum are set before the value is clamped, so the control's
					// allowed span and the clamp agree. For example, a set point of 15 under
					// voltage range 1 becomes 2, and -15 becomes -2.
					CH1_Bias_State_Set_Point.Maximum = Convert.ToDecimal(BiasCurrentLimitmA);
					CH1_Bias_State_Set_Point.Minimum = Convert.ToDecimal(-BiasCurrentLimitmA);
					if (Convert.ToDouble(CH1_Bias_State_Set_Point.Value) < -BiasCurrentLimitmA)
					{
						CH1_Bias_State_Set_Point.Value = Convert.ToDecimal(-BiasCurrentLimitmA);
					}
					
					if (Convert.ToDouble(CH1_Bias_State_Set_Point.Value) > BiasCurrentLimitmA)
					{
						CH1_Bias_State_Set_Point.Value = Convert.ToDecimal(BiasCurrentLimitmA);
					}

				}
				else
				{
					// limit is in amps
					CH1_CurrentLimit.Enabled = false;
					// In current-forcing modes the voltage-limit control is active. Modes above 1
					// also keep the current-limit control active, so both limits can be edited.
					CH1_VoltageLimit.Enabled = true;
					if (CH1_Force.SelectedIndex > 1)
					{
						CH1_CurrentLimit.Enabled = true;
					}
					
					// The label follows the force mode: 1 shows CH1 current, 2 and 3 show CH2
					// collector current, and 4 shows CH2 current. Any other index leaves the label
					// text unchanged.
					switch (CH1_Force.SelectedIndex)
					{
						case 1:
							Label10.Text = "CH1 Current (mA)";
							break;
						case 2:
						case 3:
							Label10.Text = "CH2 Collector Current (mA)";
							break;
						case 4:
							Label10.Text = "CH2 Current (mA)";
							break;
					}
					
					// Voltage compliance is 20 with step 1 for range 0 or none, and 2 with step
					// 0.1 for range 1. Other indexes keep the previous settings.
					switch (CH1_VoltageRange.SelectedIndex)
					{
						case -1:
						case 0:
							CH1_VoltageLimit.Maximum = 20m;
							CH1_VoltageLimit.Increment = 1m;
							CH1_VoltageLimit.DecimalPlaces = 2;
							break;
						case 1:
							CH1_VoltageLimit.Maximum = 2m;
							CH1_VoltageLimit.Increment = 0.1m;
							CH1_VoltageLimit.DecimalPlaces = 3;
							break;
					}
					
					// The voltage limit is clamped to [0, Maximum] in the same way as the current
					// limit, so changing the range cannot leave the control out of its own span.
					if (Convert.ToDouble(CH1_VoltageLimit.Value) < 0.0)
					{
						CH1_VoltageLimit.Value = 0.0m;
					}
					
					if (decimal.Compare(CH1_VoltageLimit.Value, CH1_VoltageLimit.Maximum) > 0)
					{
						CH1_VoltageLimit.Value = CH1_VoltageLimit.Maximum;
					}
					
					// In current-forcing modes the set-point bound comes from the current range,
					// one decade per index: 120, 10, 1, 0.1, 0.01, 0.001 mA. The step shrinks and
					// the decimals grow by one at each step down, so index 3 gives ±0.1 with step
					// 0.01 and 4 decimals.
					switch (CH1_CurrentRange.SelectedIndex)
					{
						case -1:
						case 0:
							BiasCurrentLimitmA = 120.0;
							CH1_Bias_State_Set_Point.Increment = 10.0m;
							CH1_Bias_State_Set_Point.DecimalPlaces = 1;
							break;
						case 1:
							BiasCurrentLimitmA = 10.0;
							CH1_Bias_State_Set_Point.Increment = 1.0m;
							CH1_Bias_State_Set_Point.DecimalPlaces = 2;
							break;
						case 2:
							BiasCurrentLimitmA = 1.0;
							CH1_Bias_State_Set_Point.Increment = 0.1m;
							CH1_Bias_State_Set_Point.DecimalPlaces = 3;
							break;
						case 3:
							BiasCurrentLimitmA = 0.1;
							CH1_Bias_State_Set_Point.Increment = 0.01m;
							CH1_Bias_State_Set_Point.DecimalPlaces = 4;
							break;
						case 4:
							BiasCurrentLimitmA = 0.01;
							CH1_Bias_State_Set_Point.Increment = 0.001m;
							CH1_Bias_State_Set_Point.DecimalPlaces = 5;
							break;
						case 5:
							BiasCurrentLimitmA = 0.001;
							CH1_Bias_State_Set_Point.Increment = 0.0001m;
							CH1_Bias_State_Set_Point.DecimalPlaces = 6;
							break;
					}

					// This applies the bound to the set point in the same order as the voltage
					// branch: limits first, then the value is clamped, so a value of 50 under
					// range 2 becomes 1.
					CH1_Bias_State_Set_Point.Maximum = Convert.ToDecimal(BiasCurrentLimitmA);
					CH1_Bias_State_Set_Point.Minimum = Convert.ToDecimal(-BiasCurrentLimitmA);
					
					if (Convert.ToDouble(CH1_Bias_State_Set_Point.Value) < -BiasCurrentLimitmA)
					{
						CH1_Bias_State_Set_Point.Value = Convert.ToDecimal(-BiasCurrentLimitmA);
					}
					
					if (Convert.ToDouble(CH1_Bias_State_Set_Point.Value) > BiasCurrentLimitmA)
					{
						CH1_Bias_State_Set_Point.Value = Convert.ToDecimal(BiasCurrentLimitmA);
					}
				}

				// Force modes above 1 replace the bound with 100 after the set point control has
				// been configured. From here on the bcs1 checks accept magnitudes up to 100 even
				// when the set point itself is held to, say, ±1.
				if (CH1_Force.SelectedIndex > 1)
				{
					BiasCurrentLimitmA = 100.0;
				}
				
				// A non-empty bcs1 box whose text is not numeric blocks measuring; an empty box is
				// allowed. The single & evaluates both tests every time.
				if (!modComplexFunctions.IsNumericInternational(bcs1_1.Text) & (Operators.CompareString(bcs1_1.Text, "", false) != 0))
				{
					fReadyToMeasure = false;
				}
				if (!modComplexFunctions.IsNumericInternational(bcs1_2.Text) & (Operators.CompareString(bcs1_2.Text, "", false) != 0))
				{
					fReadyToMeasure = false;
				}
				if (!modComplexFunctions.IsNumericInternational(bcs1_3.Text) & (Operators.CompareString(bcs1_3.Text, "", false) != 0))
				{
					fReadyToMeasure = false;
				}
				if (!modComplexFunctions.IsNumericInternational(bcs1_4.Text) & (Operators.CompareString(bcs1_4.Text, "", false) != 0))
				{
					fReadyToMeasure = false;
				}
				if (!modComplexFunctions.IsNumericInternational(bcs1_5.Text) & (Operators.CompareString(bcs1_5.Text, "", false) != 0))
				{
					fReadyToMeasure = false;
				}
				if (!modComplexFunctions.IsNumericInternational(bcs1_6.Text) & (Operators.CompareString(bcs1_6.Text, "", false) != 0))
				{
					fReadyToMeasure = false;
				}
				if (!modComplexFunctions.IsNumericInternational(bcs1_7.Text) & (Operators.CompareString(bcs1_7.Text, "", false) != 0))
				{
					fReadyToMeasure = false;
				}
				if (!modComplexFunctions.IsNumericInternational(bcs1_8.Text) & (Operators.CompareString(bcs1_8.Text, "", false) != 0))
				{
					fReadyToMeasure = false;
				}
				if (!modComplexFunctions.IsNumericInternational(bcs1_9.Text) & (Operators.CompareString(bcs1_9.Text, "", false) != 0))
				{
					fReadyToMeasure = false;
				}
				if (!modComplexFunctions.IsNumericInternational(bcs1_10.Text) & (Operators.CompareString(bcs1_10.Text, "", false) != 0))
				{
					fReadyToMeasure = false;
				}
				if (!modComplexFunctions.IsNumericInternational(bcs1_11.Text) & (Operators.CompareString(bcs1_11.Text, "", false) != 0))
				{
					fReadyToMeasure = false;
				}
				if (!modComplexFunctions.IsNumericInternational(bcs1_12.Text) & (Operators.CompareString(bcs1_12.Text, "", false) != 0))
				{
					fReadyToMeasure = false;
				}
				if (!modComplexFunctions.IsNumericInternational(bcs1_13.Text) & (Operators.CompareString(bcs1_13.Text, "", false) != 0))
				{
					fReadyToMeasure = false;
				}
				if (!modComplexFunctions.IsNumericInternational(bcs1_14.Text) & (Operators.CompareString(bcs1_14.Text, "", false) != 0))
				{
					fReadyToMeasure = false;
				}

				// Numeric bcs1 entries are compared by magnitude, so negative values are allowed.
				// With a bound of 20, "-25" fails because 25 > 20, while "-19.5" passes.
				if ((modComplexFunctions.IsNumericInternational(bcs1_1.Text)) && (Math.Abs(modComplexFunctions.ValInternational(bcs1_1.Text)) > BiasCurrentLimitmA))
				{
					fReadyToMeasure = false;
				}
				if ((modComplexFunctions.IsNumericInternational(bcs1_2.Text)) && (Math.Abs(modComplexFunctions.ValInternational(bcs1_2.Text)) > BiasCurrentLimitmA))
				{
					fReadyToMeasure = false;
				}
				if ((modComplexFunctions.IsNumericInternational(bcs1_3.Text)) && (Math.Abs(modComplexFunctions.ValInternational(bcs1_3.Text)) > BiasCurrentLimitmA))
				{
					fReadyToMeasure = false;
				}
				if ((modComplexFunctions.IsNumericInternational(bcs1_4.Text)) && (Math.Abs(modComplexFunctions.ValInternational(bcs1_4.Text)) > BiasCurrentLimitmA))
				{
					fReadyToMeasure = false;
				}
				if ((modComplexFunctions.IsNumericInternational(bcs1_5.Text)) && (Math.Abs(modComplexFunctions.ValInternational(bcs1_5.Text)) > BiasCurrentLimitmA))
				{
					fReadyToMeasure = false;
				}
				if ((modComplexFunctions.IsNumericInternational(bcs1_6.Text)) && (Math.Abs(modComplexFunctions.ValInternational(bcs1_6.Text)) > BiasCurrentLimitmA))
				{
					fReadyToMeasure = false;
				}
				if ((modComplexFunctions.IsNumericInternational(bcs1_7.Text)) && (Math.Abs(modComplexFunctions.ValInternational(bcs1_7.Text)) > BiasCurrentLimitmA))
				{
					fReadyToMeasure = false;
				}
				if ((modComplexFunctions.IsNumericInternational(bcs1_8.Text)) && (Math.Abs(modComplexFunctions.ValInternational(bcs1_8.Text)) > BiasCurrentLimitmA))
				{
					fReadyToMeasure = false;
				}
				if ((modComplexFunctions.IsNumericInternational(bcs1_9.Text)) && (Math.Abs(modComplexFunctions.ValInternational(bcs1_9.Text)) > BiasCurrentLimitmA))
				{
					fReadyToMeasure = false;
				}
				if ((modComplexFunctions.IsNumericInternational(bcs1_10.Text)) && (Math.Abs(modComplexFunctions.ValInternational(bcs1_10.Text)) > BiasCurrentLimitmA))
				{
					fReadyToMeasure = false;
				}
				if ((modComplexFunctions.IsNumericInternational(bcs1_11.Text)) && (Math.Abs(modComplexFunctions.ValInternational(bcs1_11.Text)) > BiasCurrentLimitmA))
				{
					fReadyToMeasure = false;
				}
				if ((modComplexFunctions.IsNumericInternational(bcs1_12.Text)) && (Math.Abs(modComplexFunctions.ValInternational(bcs1_12.Text)) > BiasCurrentLimitmA))
				{
					fReadyToMeasure = false;
				}
				if ((modComplexFunctions.IsNumericInternational(bcs1_13.Text)) && (Math.Abs(modComplexFunctions.ValInternational(bcs1_13.Text)) > BiasCurrentLimitmA))
				{
					fReadyToMeasure = false;
				}
				if ((modComplexFunctions.IsNumericInternational(bcs1_14.Text)) && (Math.Abs(modComplexFunctions.ValInternational(bcs1_14.Text)) > BiasCurrentLimitmA))
				{
					fReadyToMeasure = false;
				}

				// fBias is folded in here, so a numeric bias entry without a configured supply
				// blocks measuring even when every other check passed.
				fReadyToMeasure = fReadyToMeasure && fBias;
				
				// CH2 setup mirrors CH1. Index 0, or no selection, forces voltage with current
				// compliance, and every other index forces current with voltage compliance. There
				// is no beta or collector-current case here.
				switch (CH2_Force.SelectedIndex)
				{
					case -1:
					case 0:
						CH2_CurrentLimit.Enabled = true;
						CH2_VoltageLimit.Enabled = false;
						Label9.Text = "CH2 Voltage (V)";
						
						// This uses the same decade table as CH1 for the CH2 current-compliance
						// control. An index above 5 leaves the earlier settings in place.
						switch (CH2_CurrentRange.SelectedIndex)
						{
							case -1:
							case 0:
								CH2_CurrentLimit.Maximum = 120.0m;
								CH2_CurrentLimit.Increment = 1.00m;
								CH2_CurrentLimit.DecimalPlaces = 3;
								break;
							case 1:
								CH2_CurrentLimit.Maximum = 10.0m;
								CH2_CurrentLimit.Increment = 1.00m;
								CH2_CurrentLimit.DecimalPlaces = 3;
								break;
							case 2:
								CH2_CurrentLimit.Maximum = 1.0m;
								CH2_CurrentLimit.Increment = 0.1m;
								CH2_CurrentLimit.DecimalPlaces = 3;
								break;
							case 3:
								CH2_CurrentLimit.Maximum = 0.1m;
								CH2_CurrentLimit.Increment = 0.01m;
								CH2_CurrentLimit.DecimalPlaces = 3;
								break;
							case 4:
								CH2_CurrentLimit.Maximum = 0.01m;
								CH2_CurrentLimit.Increment = 0.001m;
								CH2_CurrentLimit.DecimalPlaces = 4;
								break;
							case 5:
								CH2_CurrentLimit.Maximum = 0.001m;
								CH2_CurrentLimit.Increment = 0.0001m;
								CH2_CurrentLimit.DecimalPlaces = 5;
								break;
						}
						
						// The CH2 current limit is pulled back into [0, Maximum] after a range
						// change, as was done for CH1.
						if (Convert.ToDouble(CH2_CurrentLimit.Value) < 0.0)
						{
							CH2_CurrentLimit.Value = 0.0m;
						}
						
						if (decimal.Compare(CH2_CurrentLimit.Value, CH2_CurrentLimit.Maximum) > 0)
						{
							CH2_CurrentLimit.Value = CH2_CurrentLimit.Maximum;
						}
						
						// The CH2 bound replaces the CH1 value of BiasCurrentLimitmA here. From
						// this point on, all bcs2 checks use this CH2 value: 20 for voltage range
						// 0 or none, otherwise 2.
						if (CH2_VoltageRange.SelectedIndex <= 0)
						{
							BiasCurrentLimitmA = 20.0; // select the max range
							CH2_Bias_State_Set_Point.Increment = 1.00m;
							CH2_Bias_State_Set_Point.DecimalPlaces = 2;
						}
						else
						{
							BiasCurrentLimitmA = 2.0;
							CH2_Bias_State_Set_Point.Increment = 0.1m;
							CH2_Bias_State_Set_Point.DecimalPlaces = 3;
						}
						
						// The CH2 set point is bounded symmetrically and then clamped. For
						// example, 3 under voltage range 1 becomes 2.
						CH2_Bias_State_Set_Point.Maximum = Convert.ToDecimal(BiasCurrentLimitmA);
						CH2_Bias_State_Set_Point.Minimum = Convert.ToDecimal(-BiasCurrentLimitmA);
						if (Convert.ToDouble(CH2_Bias_State_Set_Point.Value) < -BiasCurrentLimitmA)
						{
							CH2_Bias_State_Set_Point.Value = Convert.ToDecimal(-BiasCurrentLimitmA);
						}
						
						if (Convert.ToDouble(CH2_Bias_State_Set_Point.Value) > BiasCurrentLimitmA)
						{
							CH2_Bias_State_Set_Point.Value = Convert.ToDecimal(BiasCurrentLimitmA);
						}
						
						break;
					// Any force index other than -1 or 0 lands here, including indexes that have
					// no label case of their own.
					default:
						CH2_CurrentLimit.Enabled = false;
						CH2_VoltageLimit.Enabled = true;
						Label9.Text = "CH2 Current (mA)";

						switch (CH2_VoltageRange.SelectedIndex)
						{
							case -1:
							case 0:
								CH2_VoltageLimit.Maximum = 20.0m;
								CH2_VoltageLimit.Increment = 1.00m;
								CH2_VoltageLimit.DecimalPlaces = 2;
                                break;
							case 1:
								CH2_VoltageLimit.Maximum = 2.0m;
								CH2_VoltageLimit.Increment = 0.1m;
								CH2_VoltageLimit.DecimalPlaces = 3;
								break;
						}
						
						// The CH2 voltage limit is kept within [0, Maximum] after the range table
						// above has set the maximum.
						if (Convert.ToDouble(CH2_VoltageLimit.Value) < 0.0)
						{
							CH2_VoltageLimit.Value = 0.0m;
						}
						
						if (decimal.Compare(CH2_VoltageLimit.Value, CH2_VoltageLimit.Maximum) > 0)
						{
							CH2_VoltageLimit.Value = CH2_VoltageLimit.Maximum;
						}
						
						// These are the same current-range decades as for CH1. An index outside
						// -1..5 leaves BiasCurrentLimitmA at the value it had from the CH1 steps.
						switch (CH2_CurrentRange.SelectedIndex)
						{
							case -1:
							case 0:
								BiasCurrentLimitmA = 120.0;
								CH2_Bias_State_Set_Point.Increment = 10m;
								CH2_Bias_State_Set_Point.DecimalPlaces = 1;
								break;
							case 1:
								BiasCurrentLimitmA = 10.0;
								CH2_Bias_State_Set_Point.Increment = 1m;
								CH2_Bias_State_Set_Point.DecimalPlaces = 2;
								break;
							case 2:
								BiasCurrentLimitmA = 1.0;
								CH2_Bias_State_Set_Point.Increment = 0.1m;
								CH2_Bias_State_Set_Point.DecimalPlaces = 3;
								break;
							case 3:
								BiasCurrentLimitmA = 0.1;
								CH2_Bias_State_Set_Point.Increment = 0.01m;
								CH2_Bias_State_Set_Point.DecimalPlaces = 4;
								break;
							case 4:
								BiasCurrentLimitmA = 0.01;
								CH2_Bias_State_Set_Point.Increment = 0.001m;
								CH2_Bias_State_Set_Point.DecimalPlaces = 5;
								break;
							case 5:
								BiasCurrentLimitmA = 0.001;
								CH2_Bias_State_Set_Point.Increment = 0.0001m;
								CH2_Bias_State_Set_Point.DecimalPlaces = 6;
								break;
						}

						// The limits are applied before clamping, so the control cannot hold a
						// value outside the new ±bound.
						CH2_Bias_State_Set_Point.Maximum = Convert.ToDecimal(BiasCurrentLimitmA);
						CH2_Bias_State_Set_Point.Minimum = Convert.ToDecimal(-BiasCurrentLimitmA);
						if (Convert.ToDouble(CH2_Bias_State_Set_Point.Value) < -BiasCurrentLimitmA)
						{
							CH2_Bias_State_Set_Point.Value = Convert.ToDecimal(-BiasCurrentLimitmA);
						}
						
						if (Convert.ToDouble(CH2_Bias_State_Set_Point.Value) > BiasCurrentLimitmA)
						{
							CH2_Bias_State_Set_Point.Value = Convert.ToDecimal(BiasCurrentLimitmA);
						}
						
						break;
				}
				
				// Any bcs2 box with text that is not numeric blocks measuring; empty boxes are
				// allowed, the same as on the CH1 side.
				if (!modComplexFunctions.IsNumericInternational(bcs2_1.Text) & (Operators.CompareString(bcs2_1.Text, "", false) != 0))
				{
					fReadyToMeasure = false;
				}
				if (!modComplexFunctions.IsNumericInternational(bcs2_2.Text) & (Operators.CompareString(bcs2_2.Text, "", false) != 0))
				{
					fReadyToMeasure = false;
				}
				if (!modComplexFunctions.IsNumericInternational(bcs2_3.Text) & (Operators.CompareString(bcs2_3.Text, "", false) != 0))
				{
					fReadyToMeasure = false;
				}
				if (!modComplexFunctions.IsNumericInternational(bcs2_4.Text) & (Operators.CompareString(bcs2_4.Text, "", false) != 0))
				{
					fReadyToMeasure = false;
				}
				if (!modComplexFunctions.IsNumericInternational(bcs2_5.Text) & (Operators.CompareString(bcs2_5.Text, "", false) != 0))
				{
					fReadyToMeasure = false;
				}
				if (!modComplexFunctions.IsNumericInternational(bcs2_6.Text) & (Operators.CompareString(bcs2_6.Text, "", false) != 0))
				{
					fReadyToMeasure = false;
				}
				if (!modComplexFunctions.IsNumericInternational(bcs2_7.Text) & (Operators.CompareString(bcs2_7.Text, "", false) != 0))
				{
					fReadyToMeasure = false;
				}
				if (!modComplexFunctions.IsNumericInternational(bcs2_8.Text) & (Operators.CompareString(bcs2_8.Text, "", false) != 0))
				{
					fReadyToMeasure = false;
				}
				if (!modComplexFunctions.IsNumericInternational(bcs2_9.Text) & (Operators.CompareString(bcs2_9.Text, "", false) != 0))
				{
					fReadyToMeasure = false;
				}
				if (!modComplexFunctions.IsNumericInternational(bcs2_10.Text) & (Operators.CompareString(bcs2_10.Text, "", false) != 0))
				{
					fReadyToMeasure = false;
				}
				if (!modComplexFunctions.IsNumericInternational(bcs2_11.Text) & (Operators.CompareString(bcs2_11.Text, "", false) != 0))
				{
					fReadyToMeasure = false;
				}
				if (!modComplexFunctions.IsNumericInternational(bcs2_12.Text) & (Operators.CompareString(bcs2_12.Text, "", false) != 0))
				{
					fReadyToMeasure = false;
				}
				if (!modComplexFunctions.IsNumericInternational(bcs2_13.Text) & (Operators.CompareString(bcs2_13.Text, "", false) != 0))
				{
					fReadyToMeasure = false;
				}
				if (!modComplexFunctions.IsNumericInternational(bcs2_14.Text) & (Operators.CompareString(bcs2_14.Text, "", false) != 0))
				{
					fReadyToMeasure = false;
				}

				// Unlike CH1, CH2 entries must lie within [0, bound], so negative values fail.
				// With a bound of 10, "-1" and "12" both fail and "5" passes. Each box gets a
				// lower and an upper test.
				if ((modComplexFunctions.IsNumericInternational(bcs2_1.Text)) && (modComplexFunctions.ValInternational(bcs2_1.Text) < 0.0))
				{
					fReadyToMeasure = false;
				}
				if ((modComplexFunctions.IsNumericInternational(bcs2_1.Text)) && (modComplexFunctions.ValInternational(bcs2_1.Text) > BiasCurrentLimitmA))
				{
					fReadyToMeasure = false;
				}
				if ((modComplexFunctions.IsNumericInternational(bcs2_2.Text)) && (modComplexFunctions.ValInternational(bcs2_2.Text) < 0.0))
				{
					fReadyToMeasure = false;
				}
				if ((modComplexFunctions.IsNumericInternational(bcs2_2.Text)) && (modComplexFunctions.ValInternational(bcs2_2.Text) > BiasCurrentLimitmA))
				{
					fReadyToMeasure = false;
				}
				if ((modComplexFunctions.IsNumericInternational(bcs2_3.Text)) && (modComplexFunctions.ValInternational(bcs2_3.Text) < 0.0))
				{
					fReadyToMeasure = false;
				}
				if ((modComplexFunctions.IsNumericInternational(bcs2_3.Text)) && (modComplexFunctions.ValInternational(bcs2_3.Text) > BiasCurrentLimitmA))
				{
					fReadyToMeasure = false;
				}
				if ((modComplexFunctions.IsNumericInternational(bcs2_4.Text)) && (modComplexFunctions.ValInternational(bcs2_4.Text) < 0.0))
				{
					fReadyToMeasure = false;
				}
				if ((modComplexFunctions.IsNumericInternational(bcs2_4.Text)) && (modComplexFunctions.ValInternational(bcs2_4.Text) > BiasCurrentLimitmA))
				{
					fReadyToMeasure = false;
				}
				if ((modComplexFunctions.IsNumericInternational(bcs2_5.Text)) && (modComplexFunctions.ValInternational(bcs2_5.Text) < 0.0))
				{
					fReadyToMeasure = false;
				}
				if ((modComplexFunctions.IsNumericInternational(bcs2_5.Text)) && (modComplexFunctions.ValInternational(bcs2_5.Text) > BiasCurrentLimitmA))
				{
					fReadyToMeasure = false;
				}
				if ((modComplexFunctions.IsNumericInternational(bcs2_6.Text)) && (modComplexFunctions.ValInternational(bcs2_6.Text) < 0.0))
				{
					fReadyToMeasure = false;
				}
				if ((modComplexFunctions.IsNumericInternational(bcs2_6.Text)) && (modComplexFunctions.ValInternational(bcs2_6.Text) > BiasCurrentLimitmA))
				{
					fReadyToMeasure = false;
				}
				if ((modComplexFunctions.IsNumericInternational(bcs2_7.Text)) && (modComplexFunctions.ValInternational(bcs2_7.Text) < 0.0))
				{
					fReadyToMeasure = false;
				}
				if ((modComplexFunctions.IsNumericInternational(bcs2_7.Text)) && (modComplexFunctions.ValInternational(bcs2_7.Text) > BiasCurrentLimitmA))
				{
					fReadyToMeasure = false;
				}
				if ((modComplexFunctions.IsNumericInternational(bcs2_8.Text)) && (modComplexFunctions.ValInternational(bcs2_8.Text) < 0.0))
				{
					fReadyToMeasure = false;
				}
				if ((modComplexFunctions.IsNumericInternational(bcs2_8.Text)) && (modComplexFunctions.ValInternational(bcs2_8.Text) > BiasCurrentLimitmA))
				{
					fReadyToMeasure = false;
				}
				if ((modComplexFunctions.IsNumericInternational(bcs2_9.Text)) && (modComplexFunctions.ValInternational(bcs2_9.Text) < 0.0))
				{
					fReadyToMeasure = false;
				}
				if ((modComplexFunctions.IsNumericInternational(bcs2_9.Text)) && (modComplexFunctions.ValInternational(bcs2_9.Text) > BiasCurrentLimitmA))
				{
					fReadyToMeasure = false;
				}
				if ((modComplexFunctions.IsNumericInternational(bcs2_10.Text)) && (modComplexFunctions.ValInternational(bcs2_10.Text) < 0.0))
				{
					fReadyToMeasure = false;
				}
				if ((modComplexFunctions.IsNumericInternational(bcs2_10.Text)) && (modComplexFunctions.ValInternational(bcs2_10.Text) > BiasCurrentLimitmA))
				{
					fReadyToMeasure = false;
				}
				if ((modComplexFunctions.IsNumericInternational(bcs2_11.Text)) && (modComplexFunctions.ValInternational(bcs2_11.Text) < 0.0))
				{
					fReadyToMeasure = false;
				}
				if ((modComplexFunctions.IsNumericInternational(bcs2_11.Text)) && (modComplexFunctions.ValInternational(bcs2_11.Text) > BiasCurrentLimitmA))
				{
					fReadyToMeasure = false;
				}
				if ((modComplexFunctions.IsNumericInternational(bcs2_12.Text)) && (modComplexFunctions.ValInternational(bcs2_12.Text) < 0.0))
				{
					fReadyToMeasure = false;
				}
				if ((modComplexFunctions.IsNumericInternational(bcs2_12.Text)) && (modComplexFunctions.ValInternational(bcs2_12.Text) > BiasCurrentLimitmA))
				{
					fReadyToMeasure = false;
				}
				if ((modComplexFunctions.IsNumericInternational(bcs2_13.Text)) && (modComplexFunctions.ValInternational(bcs2_13.Text) < 0.0))
				{
					fReadyToMeasure = false;
				}
				if ((modComplexFunctions.IsNumericInternational(bcs2_13.Text)) && (modComplexFunctions.ValInternational(bcs2_13.Text) > BiasCurrentLimitmA))
				{
					fReadyToMeasure = false;
				}
				if ((modComplexFunctions.IsNumericInternational(bcs2_14.Text)) && (modComplexFunctions.ValInternational(bcs2_14.Text) < 0.0))
				{
					fReadyToMeasure = false;
				}
				if ((modComplexFunctions.IsNumericInternational(bcs2_14.Text)) && (modComplexFunctions.ValInternational(bcs2_14.Text) > BiasCurrentLimitmA))
				{
					fReadyToMeasure = false;
				}


				// Only fReadyToALL is lowered by the GPIB address test, before the "measure all"
				// controls take their state, so they and the status text use the same value.
				// Communications index 0 or none is treated as GPIB and needs a numeric address.
				// Other media skip this test.
				bool fReadyToALL = fReadyToMeasure && !(CommunicationsMedia.SelectedIndex <= 0 && !Versioned.IsNumeric(GPIBAddress.Text));

				// The three measure-all controls share the single fReadyToALL value, so they are
				// always enabled or disabled together.
				MeasureAll.Enabled = fReadyToALL;
				Button15.Enabled = fReadyToALL;
				MeasureAllFrontPanel.Enabled = fReadyToALL;
				
				// Each engineering-tab label is first reset to its "<no meas n>" placeholder, so a
				// slot whose name has been cleared stops showing its old file name.
				LabelE1.Text = "<no meas 1>";
				LabelE2.Text = "<no meas 2>";
				LabelE3.Text = "<no meas 3>";
				LabelE4.Text = "<no meas 4>";
				LabelE5.Text = "<no meas 5>";
				LabelE6.Text = "<no meas 6>";
				LabelE7.Text = "<no meas 7>";
				LabelE8.Text = "<no meas 8>";
				LabelE9.Text = "<no meas 9>";
				LabelE10.Text = "<no meas 10>";
				LabelE11.Text = "<no meas 11>";
				LabelE12.Text = "<no meas 12>";
				LabelE13.Text = "<no meas 13>";
				LabelE14.Text = "<no meas 14>";
				
				// Slots with a name show that name. The empty-string test treats a cleared box as
				// having no name.
				if (Operators.CompareString(TextBox1.Text, "", false) != 0)
				{
					LabelE1.Text = TextBox1.Text;
				}
				
				if (Operators.CompareString(TextBox2.Text, "", false) != 0)
				{
					LabelE2.Text = TextBox2.Text;
				}
				
				if (Operators.CompareString(TextBox3.Text, "", false) != 0)
				{
					LabelE3.Text = TextBox3.Text;
				}
				
				if (Operators.CompareString(TextBox4.Text, "", false) != 0)
				{
					LabelE4.Text = TextBox4.Text;
				}
				
				if (Operators.CompareString(TextBox5.Text, "", false) != 0)
				{
					LabelE5.Text = TextBox5.Text;
				}
				
				if (Operators.CompareString(TextBox6.Text, "", false) != 0)
				{
					LabelE6.Text = TextBox6.Text;
				}
				
				if (Operators.CompareString(TextBox7.Text, "", false) != 0)
				{
					LabelE7.Text = TextBox7.Text;
				}
				
				if (Operators.CompareString(TextBox8.Text, "", false) != 0)
				{
					LabelE8.Text = TextBox8.Text;
				}
				
				if (Operators.CompareString(TextBox9.Text, "", false) != 0)
				{
					LabelE9.Text = TextBox9.Text;
				}
				
				if (Operators.CompareString(TextBox10.Text, "", false) != 0)
				{
					LabelE10.Text = TextBox10.Text;
				}
				
				if (Operators.CompareString(TextBox11.Text, "", false) != 0)
				{
					LabelE11.Text = TextBox11.Text;
				}
				
				if (Operators.CompareString(TextBox12.Text, "", false) != 0)
				{
					LabelE12.Text = TextBox12.Text;
				}
				
				if (Operators.CompareString(TextBox13.Text, "", false) != 0)
				{
					LabelE13.Text = TextBox13.Text;
				}
				
				if (Operators.CompareString(TextBox14.Text, "", false) != 0)
				{
					LabelE14.Text = TextBox14.Text;
				}
				
				// The LabelP row repeats the same reset-then-copy pattern from the same fourteen
				// text boxes, so all three label rows always show matching names.
				LabelP1.Text = "<no meas 1>";
				LabelP2.Text = "<no meas 2>";
				LabelP3.Text = "<no meas 3>";
				LabelP4.Text = "<no meas 4>";
				LabelP5.Text = "<no meas 5>";
				LabelP6.Text = "<no meas 6>";
				LabelP7.Text = "<no meas 7>";
				LabelP8.Text = "<no meas 8>";
				LabelP9.Text = "<no meas 9>";
				LabelP10.Text = "<no meas 10>";
				LabelP11.Text = "<no meas 11>";
				LabelP12.Text = "<no meas 12>";
				LabelP13.Text = "<no meas 13>";
				LabelP14.Text = "<no meas 14>";
				
				if (Operators.CompareString(TextBox1.Text, "", false) != 0)
				{
					LabelP1.Text = TextBox1.Text;
				}
				
				if (Operators.CompareString(TextBox2.Text, "", false) != 0)
				{
					LabelP2.Text = TextBox2.Text;
				}
				
				if (Operators.CompareString(TextBox3.Text, "", false) != 0)
				{
					LabelP3.Text = TextBox3.Text;
				}
				
				if (Operators.CompareString(TextBox4.Text, "", false) != 0)
				{
					LabelP4.Text = TextBox4.Text;
				}
				
				if (Operators.CompareString(TextBox5.Text, "", false) != 0)
				{
					LabelP5.Text = TextBox5.Text;
				}
				
				if (Operators.CompareString(TextBox6.Text, "", false) != 0)
				{
					LabelP6.Text = TextBox6.Text;
				}
				
				if (Operators.CompareString(TextBox7.Text, "", false) != 0)
				{
					LabelP7.Text = TextBox7.Text;
				}
				
				if (Operators.CompareString(TextBox8.Text, "", false) != 0)
				{
					LabelP8.Text = TextBox8.Text;
				}
				
				if (Operators.CompareString(TextBox9.Text, "", false) != 0)
				{
					LabelP9.Text = TextBox9.Text;
				}
				
				if (Operators.CompareString(TextBox10.Text, "", false) != 0)
				{
					LabelP10.Text = TextBox10.Text;
				}
				
				if (Operators.CompareString(TextBox11.Text, "", false) != 0)
				{
					LabelP11.Text = TextBox11.Text;
				}
				
				if (Operators.CompareString(TextBox12.Text, "", false) != 0)
				{
					LabelP12.Text = TextBox12.Text;
				}
				
				if (Operators.CompareString(TextBox13.Text, "", false) != 0)
				{
					LabelP13.Text = TextBox13.Text;
				}
				
				if (Operators.CompareString(TextBox14.Text, "", false) != 0)
				{
					LabelP14.Text = TextBox14.Text;
				}
				
				// The LabelB row is the third copy of the slot names, again taken from
				// TextBox1..14 after the placeholders are reset.
				LabelB1.Text = "<no meas 1>";
				LabelB2.Text = "<no meas 2>";
				LabelB3.Text = "<no meas 3>";
				LabelB4.Text = "<no meas 4>";
				LabelB5.Text = "<no meas 5>";
				LabelB6.Text = "<no meas 6>";
				LabelB7.Text = "<no meas 7>";
				LabelB8.Text = "<no meas 8>";
				LabelB9.Text = "<no meas 9>";
				LabelB10.Text = "<no meas 10>";
				LabelB11.Text = "<no meas 11>";
				LabelB12.Text = "<no meas 12>";
				LabelB13.Text = "<no meas 13>";
				LabelB14.Text = "<no meas 14>";
				
				if (Operators.CompareString(TextBox1.Text, "", false) != 0)
				{
					LabelB1.Text = TextBox1.Text;
				}
				
				if (Operators.CompareString(TextBox2.Text, "", false) != 0)
				{
					LabelB2.Text = TextBox2.Text;
				}
				
				if (Operators.CompareString(TextBox3.Text, "", false) != 0)
				{
					LabelB3.Text = TextBox3.Text;
				}
				
				if (Operators.CompareString(TextBox4.Text, "", false) != 0)
				{
					LabelB4.Text = TextBox4.Text;
				}
				
				if (Operators.CompareString(TextBox5.Text, "", false) != 0)
				{
					LabelB5.Text = TextBox5.Text;
				}
				
				if (Operators.CompareString(TextBox6.Text, "", false) != 0)
				{
					LabelB6.Text = TextBox6.Text;
				}
				
				if (Operators.CompareString(TextBox7.Text, "", false) != 0)
				{
					LabelB7.Text = TextBox7.Text;
				}
				
				if (Operators.CompareString(TextBox8.Text, "", false) != 0)
				{
					LabelB8.Text = TextBox8.Text;
				}
				
				if (Operators.CompareString(TextBox9.Text, "", false) != 0)
				{
					LabelB9.Text = TextBox9.Text;
				}
				
				if (Operators.CompareString(TextBox10.Text, "", false) != 0)
				{
					LabelB10.Text = TextBox10.Text;
				}
				
				if (Operators.CompareString(TextBox11.Text, "", false) != 0)
				{
					LabelB11.Text = TextBox11.Text;
				}
				
				if (Operators.CompareString(TextBox12.Text, "", false) != 0)
				{
					LabelB12.Text = TextBox12.Text;
				}
				
				if (Operators.CompareString(TextBox13.Text, "", false) != 0)
				{
					LabelB13.Text = TextBox13.Text;
				}
				
				if (Operators.CompareString(TextBox14.Text, "", false) != 0)
				{
					LabelB14.Text = TextBox14.Text;
				}
				
				// CurrentSaveDirectory is updated only when the typed path exists. While the path
				// is invalid, the last valid directory is kept, and the tooltip shows the full
				// path.
				if (My.MyProject.Computer.FileSystem.DirectoryExists(DirectoryPath.Text))
				{
					CurrentSaveDirectory = DirectoryPath.Text;
					ToolTip1.SetToolTip(DirectoryPath, DirectoryPath.Text);
				}

				// The status line uses the same fReadyToALL that drives the measure-all controls,
				// so the message always agrees with their enabled state.
				if (fReadyToALL)
				{
					ToolStripStatusLabel1.Text = "Ready to measure.";
				}
				else
				{
					// The tests below run in order and each can overwrite the text, so the last
					// failing one wins. The priority is bias, then averages, then GPIB address,
					// then directory. With a missing directory and averages "abc", the averages
					// message is shown. Failures with no test of their own here, such as a bcs
					// value out of range or no LSNA port, leave "Not ready.".
					ToolStripStatusLabel1.Text = "Not ready.";
					if (!My.MyProject.Computer.FileSystem.DirectoryExists(DirectoryPath.Text))
					{
						ToolStripStatusLabel1.Text = "Measurement directory does not exist.";
					}
					
					// This repeats the address rule used for fReadyToALL: communications index 0
					// or none needs a numeric GPIB address.
					if (CommunicationsMedia.SelectedIndex <= 0 & !Versioned.IsNumeric(GPIBAddress.Text))
					{
						ToolStripStatusLabel1.Text = "GPIB address is not numeric.";
					}
					
					// A non-numeric averages count shows this message even though the address and
					// directory tests above may also have failed.
					if (!Versioned.IsNumeric(GPIBAverages.Text))
					{
						ToolStripStatusLabel1.Text = "GPIB averages is not numeric.";
					}
					
					// This message comes last, so it takes priority over all the other reasons.
					if (!fBias)
					{
						ToolStripStatusLabel1.Text = "Bias supply has not been configured.";
					}
				}

				// Application.DoEvents processes the window messages already waiting, so the new
				// texts and enabled states can be drawn before this method returns.
				Application.DoEvents();
			}
		}
	}
}
