/*
 * Takes one calibration-standard measurement from the PNA and writes it to FileName, in the format
 * chosen by the file extension. The optional ".._binary" suffix carries through to every temp
 * file. The method checks the IF bandwidth, then optionally soaks and applies or ramps the bias,
 * and resolves the port map and comb-generator port. In LSNA mode it switches to a working file
 * one wave size larger. It then stops the real-time display and holds biasIO_Flag for all
 * instrument I/O. Next it sets bandwidth and source powers, writes the .DC bias file and measures
 * one segment per source port into temp files that are joined column-wise. Finally it can write a
 * .meas file and corrected data using the cached CorrectionMechanismList field, restarts the
 * display and releases the lock.
 */
using System;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace PNAGrabber {
public partial class PNAGrabber : System.Windows.Forms.Form {
/// <summary>
/// FileName's extension picks the measurement branch. MeasurementType picks the route inside it:
/// for example 0 takes all parameters in one sweep, 2 takes one source port at a time, and 3 to 6
/// are the .w1p power-meter routes. ECal1 to ECal4 go to the segment for source ports 1 to 4. Bias1
/// and Bias2 are parsed with ValInternational. A PCal value is applied as a source power only when
/// it is numeric.
/// </summary>
void MeasureStandard(string FileName, int MeasurementType, string ECal1, string ECal2, string ECal3, string ECal4, string Bias1, string Bias2, string PCal1, string PCal2, string PCal3, string PCal4)
{
				// The non-short-circuit & evaluates both sides. An IF bandwidth number is required
				// here because the all-receivers path further down sets the master channel to one
				// unit below that bandwidth.
				if (MeasureAllReceiversAtOnce.Checked & (Complex_Number_Class.modComplexFunctions.IsNumericInternational((((ToolStripControlHost)(IFBW))).Text) == false)) {
					Interaction.MsgBox("The IF Bandwidth setting in PNAGrabber must be set when measuring all recievers at once!", MsgBoxStyle.Exclamation, "PNAGrabber:MeasureStandard");
					return;
				}
				
				//Show what we are doing here
				ToolStripStatusLabel1.Text = "Taking data for " + FileName;
				// Lets the status label repaint before the form is disabled and the long blocking
				// work starts on the UI thread.
				Application.DoEvents();
				// Disables the form so no other action can be started while the instrument is
				// driven from this thread.
				this.Enabled = false;
				myDebugOn = PutPNAInterfaceInDebugModeToolStripMenuItem.Checked;
				myDebugECalOn = PutECalInterfaceInDebugModeToolStripMenuItem.Checked;
				
				// ApplyBias, RampBias and GetBias fill B by reference. Its four values are later
				// written into the .DC file. If no bias is applied, they stay 0.
				double[] B = new double[4];                     //Get the current bias levels
				//Create the name of the bias file
				string BiasFile = Path.GetExtension(FileName).Replace("_binary", "").Replace(".", "");
				BiasFile = ".DC" + BiasFile;
				// The bias file always sits next to the data file and is named from the requested
				// extension, not from the LSNA working extension.
				BiasFile = Path.GetDirectoryName(FileName) + @"\" + Path.GetFileNameWithoutExtension(FileName) + BiasFile;
				
				double V;                                //Volts for ramping
				
				//Set bias if needed
				if (ValidBiasState(Bias1, Bias2)) {
					
					//Apply the soak bias if needed
					if (SoakType.SelectedIndex == 2) {
						// Soak option 2 applies the CH1/CH2 soak voltages before the real bias and
						// holds them for SoakTime.
						SetStatusText("Apply soak voltage");
						ApplyBias(Convert.ToDouble(CH1SoakVolts.Value), Convert.ToDouble(CH2SoakVolts.Value), ref B);
						SetStatusText("Soaking...");
						// Thread.Sleep takes milliseconds, so SoakTime is read as milliseconds.
						// The UI thread is blocked for the whole soak.
						Thread.Sleep(Convert.ToInt32(SoakTime.Value));
						SetStatusText("");
					}
					
					//Check for zero bias.
					if (Complex_Number_Class.modComplexFunctions.ValInternational(Bias1) == 0) {
						ApplyBias(0, Complex_Number_Class.modComplexFunctions.ValInternational(Bias2), ref B);
					}
					else {
						//Not zero bias
						switch (CH1_Force.SelectedIndex) {
							
							// No selection (-1) and force modes 0 and 1 apply both bias values in
							// one step without ramping.
							case -1:
							case 0:
							case 1:
								ApplyBias(Complex_Number_Class.modComplexFunctions.ValInternational(Bias1), Complex_Number_Class.modComplexFunctions.ValInternational(Bias2), ref B);
								break;
							case 2:
								//Let's assume a 10% change per second using the slow forward ramp
								V = 0.1 * Complex_Number_Class.modComplexFunctions.ValInternational(Bias1) / Convert.ToDouble(BetaEstimateControl.Value);
								RampBias(Bias1, Bias2, V, ref B);
								break;
							case 3:
								//Let's assume a 10% change per second using the backwards ramp
								V = -0.1 * Complex_Number_Class.modComplexFunctions.ValInternational(Bias1);
								RampBias(Bias1, Bias2, V, ref B);
								break;
							case 4:
								// The message is shown and then the voltage ramp still runs at the
								// fixed rate below.
								Interaction.MsgBox("Ramp bias for FETs not yet available. Set bias states manually.", MsgBoxStyle.Exclamation, "PNA Grabber error");
								//Ramp the voltage at 0.2 volt/sec
								V = 0.2;
								RampVoltageBias(Bias1, Bias2, V, ref B);
								break;
						}}
					
					// Any soak type above 0 waits BiasTime milliseconds after biasing. Type 0
					// starts measuring immediately.
					if (SoakType.SelectedIndex > 0) {
						//Bias wait or stabilization if not during the sweeps
						SetStatusText("Bias wait...");
						Thread.Sleep(Convert.ToInt32(BiasTime.Value));
						SetStatusText("Bias wait completed.");
					}
				}
				
				// PortMap is passed by reference only to MeasAllLSNADataSegmentsSpecial in the
				// .w2p and .w3p special paths.
				string[] PortMap = {null
, ECal1, ECal2, ECal3, ECal4};
				//The first element is unused because the calibrations map vector always starts with 1
				
				//What if we need to remap the PNA ports?
				//This might not be right for the manual calibration though
				string P1 = "1";
				// Port names are strings because they are concatenated straight into parameter
				// names such as "S21" or "a1,1".
				string P2 = "2";                           //Default map
				string P3 = "3";
				string P4 = "4";
				
				if (PNAPortMappingToolStripMenuItem.Checked) {
					// Combo indexes are zero-based and ports are one-based. For example,
					// PortMapP2.SelectedIndex 3 gives P2 = "4", so "S" + P2 + P1 later becomes
					// "S41". An empty combo keeps the default.
					if (PortMapP1.SelectedIndex >= 0) {P1 = System.Convert.ToString(PortMapP1.SelectedIndex + 1);}
					if (PortMapP2.SelectedIndex >= 0) {P2 = System.Convert.ToString(PortMapP2.SelectedIndex + 1);}
					if (PortMapP3.SelectedIndex >= 0) {P3 = System.Convert.ToString(PortMapP3.SelectedIndex + 1);}
					if (PortMapP4.SelectedIndex >= 0) {P4 = System.Convert.ToString(PortMapP4.SelectedIndex + 1);}
				}
				
				//Where is the comb generator input?
				string PCG = "2";                           //Default port
				// PCG is only checked against "2" in the LSNA and .w2p paths that run without all
				// receivers at once.
				if (LSNA_CG_Port.SelectedIndex >= 0) { PCG = System.Convert.ToString(LSNA_CG_Port.SelectedIndex + 1);
}
				
				
				
				//Check for binary file mode
				bool Bin = Strings.InStr(Path.GetExtension(FileName).ToLower(), "_binary", Microsoft.VisualBasic.CompareMethod.Binary) > 0;
				
				//Special stuff if we are measuring in LSNA mode
				string Ext = Path.GetExtension(FileName).ToLower().Replace("_binary", "");
				string Ext_Local = Ext;
				string LocalFileName = FileName;
				// In LSNA mode the working file is one wave format larger, and CreateLSNAData
				// later reduces it to the requested file. For example, "x.w2p_binary" is measured
				// as "x.w3p_binary".
				if (LSNAModeON.Checked) {
					switch (Ext) {
						
						case ".w1p":       //In LSNA mode we must measure from the .w2p file to get it to the power meter nodes
							Ext_Local = ".w2p";
							LocalFileName = Path.GetDirectoryName(FileName) + @"\" + Path.GetFileNameWithoutExtension(FileName) + Ext_Local;
							if (Bin) {LocalFileName += "_binary"; }
							// A .w1p request in LSNA mode is only allowed with all receivers at
							// once. The return happens before the display is stopped and before
							// the lock is taken.
							if (MeasureAllReceiversAtOnce.Checked == false) {
								Interaction.MsgBox("Cannot measure " + Ext + " file in LSNA mode unless all receivers can be measured at once. Operation aborted.", MsgBoxStyle.Exclamation, "PNA Grabber");
								return;
							}
							break;
						
						case ".w2p":       //In LSNA mode we must measure from the highest file measureable to get power meter nodes
							Ext_Local = ".w3p";
							LocalFileName = Path.GetDirectoryName(FileName) + @"\" + Path.GetFileNameWithoutExtension(FileName) + Ext_Local;
							if (Bin) {LocalFileName = LocalFileName + "_binary"; }
							
							if (MeasureAllReceiversAtOnce.Checked == false) {
								//We allow this if only the standard ports and CG port are used
								if (P1 != "1" | P2 != "2" | P3 != "3" | P4 != "4") {
									Interaction.MsgBox("Cannot measure " + Ext + " file in LSNA mode with port mapping unless all receivers can be measured at once. Operation aborted.", MsgBoxStyle.Exclamation, "PNA Grabber");
									return;
								}
								if (PCG != "2") {
									Interaction.MsgBox("Cannot measure " + Ext + " file in LSNA mode unless comb generator is on port 2 unless all receivers can be measured at once. Operation aborted.", MsgBoxStyle.Exclamation, "PNA Grabber");
									return;
								}
							}
							break;
						
						
						// A requested .w3p is measured through a .w4p working file, which the .w4p
						// branch later reduces with a 37-column .w3p target.
						case ".w3p":       //In LSNA mode we must measure 1 file up from .w3p file to get the power meter data
							Ext_Local = ".w4p";
							LocalFileName = Path.GetDirectoryName(FileName) + @"\" + Path.GetFileNameWithoutExtension(FileName) + Ext_Local;
							if (Bin) {LocalFileName = LocalFileName + "_binary";
}
							
							if (MeasureAllReceiversAtOnce.Checked == false) {
								Interaction.MsgBox("Cannot measure " + Ext + " file in LSNA mode unless all receivers can be measured at once. Operation aborted.", MsgBoxStyle.Exclamation, "PNA Grabber");
								return;
							}
							break;
						
						// Only .w1p, .w2p and .w3p can be requested in LSNA mode. Every other
						// extension, including .s2p, is refused here.
						default:
							Interaction.MsgBox("Cannot measure " + Ext + " file in LSNA mode. Operation aborted.", MsgBoxStyle.Exclamation, "PNA Grabber");
							return;
					}
				}
				
				//Stop RT display
				StopRTdisp();
				// From here on, instrument and bias I/O holds biasIO_Flag. Each return after this
				// point calls StartRTdisp and Monitor.Exit before leaving, and the normal path
				// releases the lock at the end.
				Monitor.Enter(biasIO_Flag);
				//Instantiate a PNAUtility for the PNA connection
				string pelsalio_save_name = PELSALIO1Save.Text;
				// The PELSALIO save name is passed on only when CToolStripMenuItem is checked.
				// Otherwise an empty name is passed.
				if (CToolStripMenuItem.Checked == false) {pelsalio_save_name = "";
}
				// A new PNAUtility is built for each call from the current toolbar settings. The
				// correction combo index is shifted by one to make it one-based.
				PNAUtility.PNAUtility My_PNA_Utility = new PNAUtility.PNAUtility(CommunicationsMedia.SelectedIndex, (((ToolStripControlHost)(GPIBAddress))).Text, (((ToolStripControlHost)(GPIBAverages))).Text, CorrectionONToolStripMenuItem2.Checked, CorrectionONToolStripComboBox.SelectedIndex + 1, myDebugOn, pelsalio_save_name, ECalModuleTypeComboBox.SelectedIndex, (((ToolStripControlHost)(GPIB_TO_String))).Text, myDebugECalOn);
				
				//Set the PNA IF bandwidth
				int BW = 0;
				// BW and BW_Unit form the SCPI bandwidth text. Without a numeric IFBW, no
				// bandwidth command is sent.
				string BW_Unit = "HZ";
				if (Complex_Number_Class.modComplexFunctions.IsNumericInternational((((ToolStripControlHost)(IFBW))).Text)) {
					BW = Convert.ToInt32(Math.Round(Complex_Number_Class.modComplexFunctions.ValInternational((((ToolStripControlHost)(IFBW))).Text)));
					// Values at or below 1 are raised to 2, which keeps BW - 1 in the
					// all-receivers command at least 1.
					if (BW <= 1) {
						BW = 2;
					}
					if (BW > 1000) {
						// Math.Round uses banker's rounding. For example, 2500000 Hz gives 2500,
						// then 2500 is over 1000 so Round(2.5) = 2 MHZ. 1500 Hz gives Round(1.5) =
						// 2 KHZ. 0.4 Hz rounds to 0 and is raised to 2 HZ.
						BW = Convert.ToInt32(Math.Round(BW / 1000.0));
						BW_Unit = "KHZ";
						if (BW > 1000) {
							BW = Convert.ToInt32(Math.Round(BW / 1000.0));
							BW_Unit = "MHZ";
						}
					}
					
					if (MeasureAllReceiversAtOnce.Checked == true) {
						//Need to make the master PNA channel into a dummy and the slaves able to be stimulated
						My_PNA_Utility.ExecutePNACommand1("SENS:BWID " + (BW - 1) + BW_Unit, false);
						My_PNA_Utility.ExecutePNACommand1("Diag:sweep_parm 'CH8',\'1\'");
					}
					
					// Sent in every case where IFBW is numeric, whether or not all receivers are
					// measured at once.
					My_PNA_Utility.ExecutePNACommand1("SENS:BWID " + BW + BW_Unit, false);
				}
				
				//Check to see if we need to set the RF levels manually
				if ((Microsoft.VisualBasic.Information.IsNumeric(PCal1) | Microsoft.VisualBasic.Information.IsNumeric(PCal2) | Microsoft.VisualBasic.Information.IsNumeric(PCal3) | Microsoft.VisualBasic.Information.IsNumeric(PCal4)) & (myDebugOn == false)) {
					My_PNA_Utility.ExecutePNACommand1("SOUR:POW:COUPle OFF", false);
					
					if (Microsoft.VisualBasic.Information.IsNumeric(PCal1)) {
						// A level below -25 asks for confirmation. Answering No restores the
						// display, releases the lock and returns before any measurement, leaving
						// any lower-numbered ports already set.
						if (Microsoft.VisualBasic.Conversion.Val(PCal1) < -25 && Interaction.MsgBox("Warning! Setting source power levels below -25 dBm places attenuation in the receiver path that may be unaccounted for by the calibration. Continue?", MsgBoxStyle.YesNo, "PNA Grabber") == MsgBoxResult.No) { StartRTdisp(); Monitor.Exit(biasIO_Flag); return;
}
						// The PCal text goes into the SCPI command unchanged, so its formatting
						// must be acceptable to the instrument.
						My_PNA_Utility.ExecutePNACommand1("SOUR:POW1 " + PCal1, false);
					}
					if (Microsoft.VisualBasic.Information.IsNumeric(PCal2)) {
						if (Microsoft.VisualBasic.Conversion.Val(PCal2) < -25 && Interaction.MsgBox("Warning! Setting source power levels below -25 dBm places attenuation in the receiver path that may be unaccounted for by the calibration. Continue?", MsgBoxStyle.YesNo, "PNA Grabber") == MsgBoxResult.No) { StartRTdisp(); Monitor.Exit(biasIO_Flag); return;
}
						My_PNA_Utility.ExecutePNACommand1("SOUR:POW2 " + PCal2, false);
					}
					if (Microsoft.VisualBasic.Information.IsNumeric(PCal3)) {
						if (Microsoft.VisualBasic.Conversion.Val(PCal3) < -25 && Interaction.MsgBox("Warning! Setting source power levels below -25 dBm places attenuation in the receiver path that may be unaccounted for by the calibration. Continue?", MsgBoxStyle.YesNo, "PNA Grabber") == MsgBoxResult.No) { StartRTdisp(); Monitor.Exit(biasIO_Flag); return;
}
						My_PNA_Utility.ExecutePNACommand1("SOUR:POW3 " + PCal3, false);
					}
					if (Microsoft.VisualBasic.Information.IsNumeric(PCal4)) {
						if (Microsoft.VisualBasic.Conversion.Val(PCal4) < -25 && Interaction.MsgBox("Warning! Setting source power levels below -25 dBm places attenuation in the receiver path that may be unaccounted for by the calibration. Continue?", MsgBoxStyle.YesNo, "PNA Grabber") == MsgBoxResult.No) { StartRTdisp(); Monitor.Exit(biasIO_Flag); return;
}
						My_PNA_Utility.ExecutePNACommand1("SOUR:POW4 " + PCal4, false);
					}
				}
				
				//Bias checks after source power is established
				//Record the bias file for later de-embedding
				if (ValidBiasState(Bias1, Bias2)) {
					
					// The bias file is tab-separated, starts with a 0 and alternates zeros with
					// the B readings. The block is repeated once per source port for wave files.
					// No bias file is written for .s1p.
					if (Ext == ".w1p") {
						// With the option on, the bias is read again now that RF power is present,
						// so the file records the biased-and-driven state.
						if (RemeasureBiasAfterRFPowerAppliedToolStripMenuItem.Checked) {GetBias(ref B);
}
						global::PNAGrabber.My.MyProject.Computer.FileSystem.WriteAllText(BiasFile, "0\t" + B[0] + "\t0\t" + B[1] + "\t0", false);
					}
					else if (Ext == ".s2p" || Ext == ".raw") {
						// .s2p and .raw take one nine-field line from the bias captured when it
						// was applied, with no re-measure option.
						global::PNAGrabber.My.MyProject.Computer.FileSystem.WriteAllText(BiasFile, "0\t" + B[0] + "\t0\t" + B[1] + "\t0\t" + B[2] + "\t0\t" + B[3] + "\t0", false);
					}
					else if (Ext == ".w2p") {
						if (RemeasureBiasAfterRFPowerAppliedToolStripMenuItem.Checked) {GetBias(ref B);
}
						// The .w2p line has 17 fields: 0, then B0 0 B1 0 B2 0 B3 0, then B0 0 B1 0
						// B2 0 B3 0 again. This matches the 17-column width of the .w2p matrix
						// built further down.
						global::PNAGrabber.My.MyProject.Computer.FileSystem.WriteAllText(BiasFile, "0\t" + B[0] + "\t0\t" + B[1] + "\t0\t" + B[2] + "\t0\t" + B[3] + "\t0" + "\t" + B[0] + "\t0\t" + B[1] + "\t0\t" + B[2] + "\t0\t" + B[3] + "\t0", false);
					}
					else if (Ext == ".w3p") {
						if (RemeasureBiasAfterRFPowerAppliedToolStripMenuItem.Checked) {GetBias(ref B);
}
						// For .w3p the three source-port blocks each end with two extra zeros
						// after the four bias pairs.
						global::PNAGrabber.My.MyProject.Computer.FileSystem.WriteAllText(BiasFile, "0\t" + B[0] + "\t0\t" + B[1] + "\t0\t" + B[2] + "\t0\t" + B[3] + "\t0\t0\t0" + "\t" + B[0] + "\t0\t" + B[1] + "\t0\t" + B[2] + "\t0\t" + B[3] + "\t0\t0\t0" + "\t" + B[0] + "\t0\t" + B[1] + "\t0\t" + B[2] + "\t0\t" + B[3] + "\t0\t0\t0", false);
					}
					else if (Ext == ".w4p") {
						if (RemeasureBiasAfterRFPowerAppliedToolStripMenuItem.Checked) {GetBias(ref B);
}
						// For .w4p the four source-port blocks each end with four extra zeros
						// after the four bias pairs.
						global::PNAGrabber.My.MyProject.Computer.FileSystem.WriteAllText(BiasFile, "0\t" + B[0] + "\t0\t" + B[1] + "\t0\t" + B[2] + "\t0\t" + B[3] + "\t0\t0\t0\t0\t0" + "\t" + B[0] + "\t0\t" + B[1] + "\t0\t" + B[2] + "\t0\t" + B[3] + "\t0\t0\t0\t0\t0" + "\t" + B[0] + "\t0\t" + B[1] + "\t0\t" + B[2] + "\t0\t" + B[3] + "\t0\t0\t0\t0\t0" + "\t" + B[0] + "\t0\t" + B[1] + "\t0\t" + B[2] + "\t0\t" + B[3] + "\t0\t0\t0\t0\t0", false);
					}
				}
				//Measure the local working file based on the file type
				switch (Ext_Local) {
					
					// With the default map this measures only "S11". With P1 = "3" it becomes
					// "S33".
					case ".s1p":
						//The source can be on either port for .s1p files
						My_PNA_Utility.ExecutePNACommand1("SOUR:POW1:MODE AUTO", false);
						My_PNA_Utility.ExecutePNACommand1("SOUR:POW2:MODE AUTO", false);
						My_PNA_Utility.ExecutePNACommand1("SOUR:POW3:MODE AUTO", false);
						My_PNA_Utility.ExecutePNACommand1("SOUR:POW4:MODE AUTO", false);
						My_PNA_Utility.MeasurePNADataSegment(FileName, 1, new string[] {
	"S" + P1 + P1}
, ECal1, false, true);
						break;
					
					// .raw follows the same routes as .s2p.
					case ".s2p":
					case ".raw":
						My_PNA_Utility.ExecutePNACommand1("SOUR:POW1:MODE AUTO", false);
						My_PNA_Utility.ExecutePNACommand1("SOUR:POW2:MODE AUTO", false);
						My_PNA_Utility.ExecutePNACommand1("SOUR:POW3:MODE AUTO", false);
						My_PNA_Utility.ExecutePNACommand1("SOUR:POW4:MODE AUTO", false);
						switch (MeasurementType) {
							
							case 0:
								//S2P
								//First check and see if we are meeting manual doing a one-at-a-time calibration
								if ((Operators.CompareString(ECal1, "", false) != 0 & Operators.CompareString(ECal2, "", false) != 0) && Operators.CompareString(ECal1, ECal2, false) != 0) {
									Interaction.MsgBox("Warning! Not measuring one-at-a-time but ECal State 1 <> ECal State 2. ECal State 2 will be ignored.", MsgBoxStyle.Information, "PNA Grabber");
								}
								// The order is S11, S21, S12, S22 for the default map. With P1 =
								// "3" and P2 = "1" it becomes S33, S13, S31, S11.
								My_PNA_Utility.MeasurePNADataSegment(FileName, 4, new string[] {
	"S" + P1 + P1, "S" + P2 + P1, "S" + P1 + P2, "S" + P2 + P2}
, ECal1, false, true);
								break;
							
							case 1:
								//Measure the waves of both ports and pad the result with empty columns
								Complex_Number_Class.RealMatrix S2Pri = new Complex_Number_Class.RealMatrix(1, 1);
								string tmpFilename = global::PNAGrabber.My.MyProject.Computer.FileSystem.GetTempFileName();
								// The temp name gets the same "_binary" suffix as the target, so
								// the temp file carries the same suffix as FileName.
								if (Bin) {tmpFilename += "_binary";
}
								My_PNA_Utility.MeasurePNADataSegment(tmpFilename, 2, new string[] {
	"a" + P1 + "b" + P1 + "," + P2, "a" + P2 + "b" + P2 + "," + P1}
, ECal1, false, true);
								S2Pri.Read(tmpFilename);
								// S4P is a single zero column with as many rows as the
								// measurement. Augmenting it four times appends four zero columns.
								Complex_Number_Class.RealMatrix S4P = new Complex_Number_Class.RealMatrix(S2Pri.NRows, 1);
								S2Pri = Complex_Number_Class.modComplexFunctions.Augment(S2Pri, S4P);
								S2Pri = Complex_Number_Class.modComplexFunctions.Augment(S2Pri, S4P);
								S2Pri = Complex_Number_Class.modComplexFunctions.Augment(S2Pri, S4P);
								S2Pri = Complex_Number_Class.modComplexFunctions.Augment(S2Pri, S4P);
								S2Pri.Write(FileName);
								Application.DoEvents();
								// The temp file is deleted only after the padded result has been
								// written to FileName.
								global::PNAGrabber.My.MyProject.Computer.FileSystem.DeleteFile(tmpFilename);
								break;
							
							case 2:
								//S2P measured one source port at a time
								string P1Local = global::PNAGrabber.My.MyProject.Computer.FileSystem.GetTempFileName();
								string P2Local = global::PNAGrabber.My.MyProject.Computer.FileSystem.GetTempFileName();
								if (Bin) {
									P1Local += "_binary"; if (Bin) {
										P2Local += "_binary";
		}
		}
								My_PNA_Utility.MeasurePNADataSegment(P1Local, 2, new string[] {
	"S" + P1 + P1, "S" + P2 + P1}
, ECal1, true, true);
								My_PNA_Utility.MeasurePNADataSegment(P2Local, 2, new string[] {
	"S" + P1 + P2, "S" + P2 + P2}
, ECal2, false, false);
								Complex_Number_Class.RealMatrix P1LocalMatrix = new Complex_Number_Class.RealMatrix(1, 1);
								P1LocalMatrix.Read(P1Local);
								Complex_Number_Class.RealMatrix P2LocalMatrix = new Complex_Number_Class.RealMatrix(1, 1);
								P2LocalMatrix.Read(P2Local);
								// The second segment's columns are appended to the right of the
								// first before writing FileName.
								P1LocalMatrix = Complex_Number_Class.modComplexFunctions.Augment(P1LocalMatrix, P2LocalMatrix);
								P1LocalMatrix.Write(FileName);
								Application.DoEvents();
								global::PNAGrabber.My.MyProject.Computer.FileSystem.DeleteFile(P1Local);
								global::PNAGrabber.My.MyProject.Computer.FileSystem.DeleteFile(P2Local);
								break;
						}
						break;
					
					case ".w1p":
						//The source can be on either port for .w1p files
						switch (MeasurementType) {
							
							case 0:
							// MeasurementType values 0 to 2 all take the same single sweep of a
							// and b at P1, with P1 as the source.
							case 1:    //For this route, always must be forward direction measurement
							case 2:
								
								My_PNA_Utility.MeasurePNADataSegment(FileName, 2, new string[] {
	"a" + P1 + "," + P1, "b" + P1 + "," + P1}
, ECal1, false, true);
								
								break;
							
							case 3:
							case 4:
							case 5:
							case 6:
								// Types 3 to 6 choose the port: 3 uses P1, 4 uses P2, 5 uses P3
								// and 6 uses P4.
								string S1P = P1;
								if (MeasurementType == 4) {S1P = P2;
}
								if (MeasurementType == 5) {S1P = P3;
}
								if (MeasurementType == 6) {S1P = P4;
}
								//Pick the power meter for this port
								string PowerMeterName = "Device0";
								if (MeasurementType == 3 & Operators.CompareString((((ToolStripControlHost)(PMName1))).Text, "", false) != 0) {PowerMeterName = (((ToolStripControlHost)(PMName1))).Text;
}
								if (MeasurementType == 4 & Operators.CompareString((((ToolStripControlHost)(PMName2))).Text, "", false) != 0) {PowerMeterName = (((ToolStripControlHost)(PMName2))).Text;
}
								if (MeasurementType == 5 & Operators.CompareString((((ToolStripControlHost)(PMName3))).Text, "", false) != 0) {PowerMeterName = (((ToolStripControlHost)(PMName3))).Text;
}
								if (MeasurementType == 6 & Operators.CompareString((((ToolStripControlHost)(PMName4))).Text, "", false) != 0) {PowerMeterName = (((ToolStripControlHost)(PMName4))).Text;
}
								//Now use the power standard as part of a 3-port measurement
								string PowLocal = global::PNAGrabber.My.MyProject.Computer.FileSystem.GetTempFileName();
								if (Bin) {PowLocal += "_binary";
}
								// The third parameter reads the power meter with the chosen port
								// as the source. No ECal state is passed, and an extra true flag
								// is given only on this call.
								My_PNA_Utility.MeasurePNADataSegment(PowLocal, 3, new string[] {
	"a" + S1P + "," + S1P, "b" + S1P + "," + S1P, PowerMeterName + "," + S1P}
, "", false, true, true);
								Complex_Number_Class.RealMatrix PowBiasedMatrix = new Complex_Number_Class.RealMatrix(1, 1);
								PowBiasedMatrix.Read(PowLocal);
								string PowType = ".w1p";
								if (Bin) {PowType = ".w1p_binary";
}
								// PowBiasedMatrix_Bin has the five .w1p columns and
								// PowerMatrix_Bin has three .power columns. Both take column 1
								// from the measurement and share its row count.
								Complex_Number_Class.RealMatrix PowBiasedMatrix_Bin = new Complex_Number_Class.RealMatrix(PowBiasedMatrix.NRows, 5, PowType);
								PowType = ".power";
								if (Bin) {PowType = ".power_binary";
}
								Complex_Number_Class.RealMatrix PowerMatrix_Bin = new Complex_Number_Class.RealMatrix(PowBiasedMatrix.NRows, 3, PowType);
								PowBiasedMatrix_Bin.set_Vector(1, PowBiasedMatrix.get_Vector(1));
								PowerMatrix_Bin.set_Vector(1, PowBiasedMatrix.get_Vector(1));
								for (int i = 1, loopTo = PowBiasedMatrix.NRows; i <= loopTo; i++) {
									// Columns 6 and 7 follow the five .w1p columns, so they hold
									// the third requested parameter, the power meter reading.
									// PowerC is the sum of their squares.
									double PowerC = PowBiasedMatrix[i, 6] * PowBiasedMatrix[i, 6] + PowBiasedMatrix[i, 7] * PowBiasedMatrix[i, 7];
									PowerMatrix_Bin[i, 2] = PowerC;
									// Column 2 of the _PM file is a wave amplitude derived from
									// PowerC. For example, with PowerC = 0.01, the default gives
									// √0.001 ≈ 0.0316, index 1 gives 0.1 and index 2 gives
									// √0.00001 ≈ 0.00316.
									switch (WaveNormalization.SelectedIndex) {
										case -1:
										case 0:
											PowBiasedMatrix_Bin[i, 2] = Math.Sqrt(0.1 * PowerC);
											break;
										
										case 1:
											PowBiasedMatrix_Bin[i, 2] = Math.Sqrt(PowerC);
											// The i == 1 test shows the warning once per
											// measurement instead of once per row.
											if (i == 1) {Interaction.MsgBox("Warning: You have not selected the standard .w1p normalization!", MsgBoxStyle.Information, "PNAGrabber:MeasureStandard");
}
											break;
										
										case 2:
											PowBiasedMatrix_Bin[i, 2] = Math.Sqrt(PowerC / 1000);
											if (i == 1) {Interaction.MsgBox("Warning: You have not selected the standard .w1p normalization!", MsgBoxStyle.Information, "PNAGrabber:MeasureStandard");
}
											break;
									}
									// Column 3 is zeroed, so the derived amplitude in column 2 is
									// the only non-zero part of that wave entry.
									PowBiasedMatrix_Bin[i, 3] = 0;
								}
			//Write the power data file because this could be valuable info for high power apps
								string PowBiasedDataFile = Path.GetDirectoryName(FileName) + @"\" + Path.GetFileNameWithoutExtension(FileName) + "_PM" + Path.GetExtension(FileName);
								PowBiasedMatrix_Bin.Write(PowBiasedDataFile);
								string PowerDataFile = Path.GetDirectoryName(FileName) + @"\" + Path.GetFileNameWithoutExtension(FileName) + "_PM" + ".power";
								PowerMatrix_Bin.Write(PowerDataFile);
			//Now put back the data we care about from a standard
			//We can do this for all sz cases because the first 5 columns are the definition of the w1p standard
								PowBiasedMatrix_Bin.set_Vector(2, PowBiasedMatrix.get_Vector(2));
								PowBiasedMatrix_Bin.set_Vector(3, PowBiasedMatrix.get_Vector(3));
								PowBiasedMatrix_Bin.set_Vector(4, PowBiasedMatrix.get_Vector(4));
								PowBiasedMatrix_Bin.set_Vector(5, PowBiasedMatrix.get_Vector(5));
			//Write the Biased data
								PowBiasedMatrix_Bin.Write(FileName);
							break;
						
						// Any other MeasurementType measures nothing and writes no .w1p file, but
						// the rest of the method still runs.
						default:
							break;
					}
					
					break;
				
				case ".w2p":
					int MeasurementTypeN = 8;
					string[] W2PMap = new string[8];
					// Without simultaneous receivers, the .w2p is taken through
					// MeasAllLSNADataSegmentsSpecial, and the regular switch below is skipped by
					// the break.
					if (MeasureAllReceiversAtOnce.Checked == false) {
						if (LSNAModeON.Checked) {
							Interaction.MsgBox("Not possible to measure a .w1p file in LSNA mode if you do not have the hardware to measure all recievers at once. Measure a .w2p file instead.", MsgBoxStyle.Exclamation, "PNA Grabber Error");
							// This break leaves the .w2p case with nothing measured. The method
							// still runs the .meas and correction steps and then releases the
							// lock.
							break;
						
						}
						//We allow this if only the standard ports and CG port are used
						if (P1 != "1" | P2 != "2" | P3 != "3" | P4 != "4") {
							Interaction.MsgBox("Cannot measure " + Ext + " file in LSNA mode with port mapping unless all receivers can be measured at once. Operation aborted.", MsgBoxStyle.Exclamation, "PNA Grabber");
							// These aborts happen after the lock is taken, so they restore the
							// display and release biasIO_Flag before returning.
							StartRTdisp(); Monitor.Exit(biasIO_Flag); return;
						}
						if (PCG != "2") {
							Interaction.MsgBox("Cannot measure " + Ext + " file in LSNA mode unless comb generator is on port 2 unless all receivers can be measured at once. Operation aborted.", MsgBoxStyle.Exclamation, "PNA Grabber");
							StartRTdisp(); Monitor.Exit(biasIO_Flag); return;
						}
						
						// A power meter name is passed only for MeasurementType 3 with a non-empty
						// PMName1. Otherwise the empty string is passed.
						string PM1W1P = "";
						if (MeasurementType == 3 & Operators.CompareString((((ToolStripControlHost)(PMName1))).Text, "", false) != 0) {
							PM1W1P = (((ToolStripControlHost)(PMName1))).Text;
						}
						MeasAllLSNADataSegmentsSpecial(FileName, ref PortMap, ref My_PNA_Utility, PM1W1P, MeasurementType == 2);
						break;
					}
					switch (MeasurementType) {
						
						case 0:
						case 1:
							//W2P
							//First check and see if we are meeting manual doing a one-at-a-time calibration
							if ((Operators.CompareString(ECal1, "", false) != 0 & Operators.CompareString(ECal2, "", false) != 0) && Operators.CompareString(ECal1, ECal2, false) != 0) {
								Interaction.MsgBox("Warning! Not measuring one-at-a-time but ECal State 1 <> ECal State 2. ECal State 2 will be ignored.", MsgBoxStyle.Information, "PNA Grabber");
							}
							
							// The number after the comma is the source port, as the
							// one-source-at-a-time splits below show. Each source port gets a and
							// b at P1 and then at P2.
							W2PMap[0] = "a" + P1 + "," + P1;
							W2PMap[1] = "b" + P1 + "," + P1;
							W2PMap[2] = "a" + P2 + "," + P1;
							W2PMap[3] = "b" + P2 + "," + P1;
							W2PMap[4] = "a" + P1 + "," + P2;
							W2PMap[5] = "b" + P1 + "," + P2;
							W2PMap[6] = "a" + P2 + "," + P2;
							W2PMap[7] = "b" + P2 + "," + P2;
							MeasurementTypeN = 8;
							// The sweep writes to LocalFileName, which equals FileName unless a
							// .w1p was requested in LSNA mode.
							My_PNA_Utility.MeasurePNADataSegment(LocalFileName, MeasurementTypeN, W2PMap, ECal1, false, true);
							break;
						
						case 2:
							//W2P measured one source port at a time
							string Local1 = global::PNAGrabber.My.MyProject.Computer.FileSystem.GetTempFileName();
							string Local2 = global::PNAGrabber.My.MyProject.Computer.FileSystem.GetTempFileName();
							if (Bin) {
								Local1 += "_binary"; if (Bin) {
									Local2 += "_binary";
	}
	}
							W2PMap[0] = "a" + P1 + "," + P1;
							W2PMap[1] = "b" + P1 + "," + P1;
							W2PMap[2] = "a" + P2 + "," + P1;
							W2PMap[3] = "b" + P2 + "," + P1;
							MeasurementTypeN = 4;
							// The first pass sources on P1 with ECal1, and the second reuses the
							// first four W2PMap slots with P2 as the source and ECal2.
							My_PNA_Utility.MeasurePNADataSegment(Local1, MeasurementTypeN, W2PMap, ECal1, true, true);
							W2PMap[0] = "a" + P1 + "," + P2;
							W2PMap[1] = "b" + P1 + "," + P2;
							W2PMap[2] = "a" + P2 + "," + P2;
							W2PMap[3] = "b" + P2 + "," + P2;
							My_PNA_Utility.MeasurePNADataSegment(Local2, MeasurementTypeN, W2PMap, ECal2, false, false);
							Complex_Number_Class.RealMatrix Local1M = new Complex_Number_Class.RealMatrix(1, 1);
							Local1M.Read(Local1);
							Complex_Number_Class.RealMatrix Local2M = new Complex_Number_Class.RealMatrix(1, 1);
							Local2M.Read(Local2);
							// The 17 columns are column 1 plus 8 parameters of two columns each.
							// Columns 1 to 9 come from the first pass, and columns 1 to 8 of the
							// second pass land in 10 to 17.
							Complex_Number_Class.RealMatrix W2PSol = new Complex_Number_Class.RealMatrix(Local1M.NRows, 17, ".w2p");
							W2PSol.set_Vector(1, Local1M.get_Vector(1));
							W2PSol.set_Vector(2, Local1M.get_Vector(2));
							W2PSol.set_Vector(3, Local1M.get_Vector(3));
							W2PSol.set_Vector(4, Local1M.get_Vector(4));
							W2PSol.set_Vector(5, Local1M.get_Vector(5));
							W2PSol.set_Vector(6, Local1M.get_Vector(6));
							W2PSol.set_Vector(7, Local1M.get_Vector(7));
							W2PSol.set_Vector(8, Local1M.get_Vector(8));
							W2PSol.set_Vector(9, Local1M.get_Vector(9));
							for (int k = 1; k <= 8; k++) { W2PSol.set_Vector(9 + k, Local2M.get_Vector(k)); }
							W2PSol.Write(LocalFileName);
							Application.DoEvents();
							global::PNAGrabber.My.MyProject.Computer.FileSystem.DeleteFile(Local1);
							global::PNAGrabber.My.MyProject.Computer.FileSystem.DeleteFile(Local2);
							break;
					}
					// The working .w2p is reduced to a 5-column .w1p by CreateLSNAData, which is
					// given the requested FileName. The working file is then deleted.
					if (LSNAModeON.Checked) {
						Complex_Number_Class.RealMatrix LSNAMatrix = new Complex_Number_Class.RealMatrix(1, 1, ".w2p");
						LSNAMatrix.Read(LocalFileName);
						Complex_Number_Class.RealMatrix LSNAData = new Complex_Number_Class.RealMatrix(LSNAMatrix.NRows, 5, ".w1p");
						CreateLSNAData(ref LSNAMatrix, ref LSNAData, FileName);
						global::PNAGrabber.My.MyProject.Computer.FileSystem.DeleteFile(LocalFileName);
					}
					break;
				
				case ".w3p":
					int MeasurementTypeNN;
					// A .w3p working file comes from a requested .w2p in LSNA mode. Without all
					// receivers, it is measured through the special segmented path, which the port
					// and comb-generator checks near the top allowed.
					if (LSNAModeON.Checked & MeasureAllReceiversAtOnce.Checked == false) {
						string PM1W1P = "";
						if (MeasurementType == 3 & Operators.CompareString((((ToolStripControlHost)(PMName1))).Text, "", false) != 0) {
							PM1W1P = (((ToolStripControlHost)(PMName1))).Text;
						}
						MeasAllLSNADataSegmentsSpecial(FileName, ref PortMap, ref My_PNA_Utility, PM1W1P, MeasurementType == 2);
						break;
					}
					
					//This is the only one supported so go ahead
					string[] W3PMap = new string[6];
					string Local2_1 = global::PNAGrabber.My.MyProject.Computer.FileSystem.GetTempFileName();
					string Local2_2 = global::PNAGrabber.My.MyProject.Computer.FileSystem.GetTempFileName();
					string Local2_3 = global::PNAGrabber.My.MyProject.Computer.FileSystem.GetTempFileName();
					if (Bin) {Local2_1 = Local2_1 + "_binary";
						if (Bin) {Local2_2 = Local2_2 + "_binary";
							if (Bin) {Local2_3 = Local2_3 + "_binary";
	}
	}
	}
					// There are three passes, one per source port P1, P2 and P3. Each records a
					// and b at all three ports, giving six parameters.
					W3PMap[0] = "a" + P1 + "," + P1;
					W3PMap[1] = "b" + P1 + "," + P1;
					W3PMap[2] = "a" + P2 + "," + P1;
					W3PMap[3] = "b" + P2 + "," + P1;
					W3PMap[4] = "a" + P3 + "," + P1;
					W3PMap[5] = "b" + P3 + "," + P1;
					MeasurementTypeNN = 6;
					// MeasurementType == 2 is passed as the first flag for the first two passes.
					// The last pass always gets false.
					My_PNA_Utility.MeasurePNADataSegment(Local2_1, MeasurementTypeNN, W3PMap, ECal1, MeasurementType == 2, true);
					W3PMap[0] = "a" + P1 + "," + P2;
					W3PMap[1] = "b" + P1 + "," + P2;
					W3PMap[2] = "a" + P2 + "," + P2;
					W3PMap[3] = "b" + P2 + "," + P2;
					W3PMap[4] = "a" + P3 + "," + P2;
					W3PMap[5] = "b" + P3 + "," + P2;
					My_PNA_Utility.MeasurePNADataSegment(Local2_2, MeasurementTypeNN, W3PMap, ECal2, MeasurementType == 2, false);
					W3PMap[0] = "a" + P1 + "," + P3;
					W3PMap[1] = "b" + P1 + "," + P3;
					W3PMap[2] = "a" + P2 + "," + P3;
					W3PMap[3] = "b" + P2 + "," + P3;
					W3PMap[4] = "a" + P3 + "," + P3;
					W3PMap[5] = "b" + P3 + "," + P3;
					My_PNA_Utility.MeasurePNADataSegment(Local2_3, MeasurementTypeNN, W3PMap, ECal3, false, false);
					Complex_Number_Class.RealMatrix Local2_1M = new Complex_Number_Class.RealMatrix(1, 1);
					Local2_1M.Read(Local2_1);
					Complex_Number_Class.RealMatrix Local2_2M = new Complex_Number_Class.RealMatrix(1, 1);
					Local2_2M.Read(Local2_2);
					Complex_Number_Class.RealMatrix Local2_3M = new Complex_Number_Class.RealMatrix(1, 1);
					Local2_3M.Read(Local2_3);
					// Augment joins the three passes left to right, in source-port order, before
					// the result is written to LocalFileName.
					Local2_1M = Complex_Number_Class.modComplexFunctions.Augment(Local2_1M, Local2_2M);
					Local2_1M = Complex_Number_Class.modComplexFunctions.Augment(Local2_1M, Local2_3M);
					Local2_1M.Write(LocalFileName);
					Application.DoEvents();
					global::PNAGrabber.My.MyProject.Computer.FileSystem.DeleteFile(Local2_1);
					global::PNAGrabber.My.MyProject.Computer.FileSystem.DeleteFile(Local2_2);
					global::PNAGrabber.My.MyProject.Computer.FileSystem.DeleteFile(Local2_3);
					
					if (LSNAModeON.Checked) {
						Complex_Number_Class.RealMatrix LSNAMatrix = new Complex_Number_Class.RealMatrix(1, 1, ".w3p");
						LSNAMatrix.Read(LocalFileName);
						// The LSNA result is a 17-column .w2p built from the working .w3p, and the
						// working file is deleted afterwards.
						Complex_Number_Class.RealMatrix LSNAData = new Complex_Number_Class.RealMatrix(LSNAMatrix.NRows, 17, ".w2p");
						CreateLSNAData(ref LSNAMatrix, ref LSNAData, FileName);
						global::PNAGrabber.My.MyProject.Computer.FileSystem.DeleteFile(LocalFileName);
					}
					break;
					
				case ".w4p":
					// In LSNA mode without simultaneous receivers, this shows a message and
					// measures nothing. The tail of the method still runs.
					if (LSNAModeON.Checked & MeasureAllReceiversAtOnce.Checked == false) {
						Interaction.MsgBox("Not possible to measure a .w3p file in LSNA mode if you do not have the hardware to measure all recievers at once.", MsgBoxStyle.Exclamation, "PNA Grabber Error");
						break;
					}
					
					int MeasurementTypeNNN;
					//This is the only one supported so go ahead
					string[] W4PMap = new string[8];
					string Local3_1 = global::PNAGrabber.My.MyProject.Computer.FileSystem.GetTempFileName();
					string Local3_2 = global::PNAGrabber.My.MyProject.Computer.FileSystem.GetTempFileName();
					string Local3_3 = global::PNAGrabber.My.MyProject.Computer.FileSystem.GetTempFileName();
					string Local3_4 = global::PNAGrabber.My.MyProject.Computer.FileSystem.GetTempFileName();
					if (Bin) {Local3_1 = Local3_1 + "_binary";
						if (Bin) {Local3_2 = Local3_2 + "_binary";
							if (Bin) {Local3_3 = Local3_3 + "_binary";
								if (Bin) {Local3_4 = Local3_4 + "_binary";
		}
		}
		}
	}
					// There are four passes, one per source port, each with eight parameters: a
					// and b at P1 to P4. ECal1 to ECal4 go with sources P1 to P4 in turn.
					W4PMap[0] = "a" + P1 + "," + P1;
					W4PMap[1] = "b" + P1 + "," + P1;
					W4PMap[2] = "a" + P2 + "," + P1;
					W4PMap[3] = "b" + P2 + "," + P1;
					W4PMap[4] = "a" + P3 + "," + P1;
					W4PMap[5] = "b" + P3 + "," + P1;
					W4PMap[6] = "a" + P4 + "," + P1;
					W4PMap[7] = "b" + P4 + "," + P1;
					MeasurementTypeNNN = 8;
					My_PNA_Utility.MeasurePNADataSegment(Local3_1, MeasurementTypeNNN, W4PMap, ECal1, MeasurementType == 2, true);
					W4PMap[0] = "a" + P1 + "," + P2;
					W4PMap[1] = "b" + P1 + "," + P2;
					W4PMap[2] = "a" + P2 + "," + P2;
					W4PMap[3] = "b" + P2 + "," + P2;
					W4PMap[4] = "a" + P3 + "," + P2;
					W4PMap[5] = "b" + P3 + "," + P2;
					W4PMap[6] = "a" + P4 + "," + P2;
					W4PMap[7] = "b" + P4 + "," + P2;
					My_PNA_Utility.MeasurePNADataSegment(Local3_2, MeasurementTypeNNN, W4PMap, ECal2, MeasurementType == 2, false);
					W4PMap[0] = "a" + P1 + "," + P3;
					W4PMap[1] = "b" + P1 + "," + P3;
					W4PMap[2] = "a" + P2 + "," + P3;
					W4PMap[3] = "b" + P2 + "," + P3;
					W4PMap[4] = "a" + P3 + "," + P3;
					W4PMap[5] = "b" + P3 + "," + P3;
					W4PMap[6] = "a" + P4 + "," + P3;
					W4PMap[7] = "b" + P4 + "," + P3;
					My_PNA_Utility.MeasurePNADataSegment(Local3_3, MeasurementTypeNNN, W4PMap, ECal3, MeasurementType == 2, false);
					W4PMap[0] = "a" + P1 + "," + P4;
					W4PMap[1] = "b" + P1 + "," + P4;
					W4PMap[2] = "a" + P2 + "," + P4;
					W4PMap[3] = "b" + P2 + "," + P4;
					W4PMap[4] = "a" + P3 + "," + P4;
					W4PMap[5] = "b" + P3 + "," + P4;
					W4PMap[6] = "a" + P4 + "," + P4;
					W4PMap[7] = "b" + P4 + "," + P4;
					// The last pass always gets false for both flags, while the earlier passes
					// pass MeasurementType == 2 as the first flag.
					My_PNA_Utility.MeasurePNADataSegment(Local3_4, MeasurementTypeNNN, W4PMap, ECal4, false, false);
					Complex_Number_Class.RealMatrix Local3_1M = new Complex_Number_Class.RealMatrix(1, 1);
					Local3_1M.Read(Local3_1);
					Complex_Number_Class.RealMatrix Local3_2M = new Complex_Number_Class.RealMatrix(1, 1);
					Local3_2M.Read(Local3_2);
					Complex_Number_Class.RealMatrix Local3_3M = new Complex_Number_Class.RealMatrix(1, 1);
					Local3_3M.Read(Local3_3);
					Complex_Number_Class.RealMatrix Local3_4M = new Complex_Number_Class.RealMatrix(1, 1);
					Local3_4M.Read(Local3_4);
					Local3_1M = Complex_Number_Class.modComplexFunctions.Augment(Local3_1M, Local3_2M);
					Local3_1M = Complex_Number_Class.modComplexFunctions.Augment(Local3_1M, Local3_3M);
					Local3_1M = Complex_Number_Class.modComplexFunctions.Augment(Local3_1M, Local3_4M);
					Local3_1M.Write(LocalFileName);
					Application.DoEvents();
					global::PNAGrabber.My.MyProject.Computer.FileSystem.DeleteFile(Local3_1);
					global::PNAGrabber.My.MyProject.Computer.FileSystem.DeleteFile(Local3_2);
					global::PNAGrabber.My.MyProject.Computer.FileSystem.DeleteFile(Local3_3);
					global::PNAGrabber.My.MyProject.Computer.FileSystem.DeleteFile(Local3_4);
					if (LSNAModeON.Checked) {
						Complex_Number_Class.RealMatrix LSNAMatrix = new Complex_Number_Class.RealMatrix(1, 1, ".w4p");
						LSNAMatrix.Read(LocalFileName);
						// 37 columns is column 1 plus 18 parameters of two columns each, the .w3p
						// layout that CreateLSNAData fills from the .w4p data.
						Complex_Number_Class.RealMatrix LSNAData = new Complex_Number_Class.RealMatrix(LSNAMatrix.NRows, 37, ".w3p");
						CreateLSNAData(ref LSNAMatrix, ref LSNAData, FileName);
						global::PNAGrabber.My.MyProject.Computer.FileSystem.DeleteFile(LocalFileName);
					}
					break;
				
				default:
					// This handles extensions with no branch, such as .s3p or .txt. The form is
					// re-enabled here, and the method then falls through to the tail, which
					// restarts the display and releases the lock.
					ToolStripStatusLabel1.Text = "Error while taking data for " + FileName;
					this.Enabled = true;
					Application.DoEvents();
					Interaction.MsgBox("PNAGrabber:MeasureStandard: Valid measurement type not found.", MsgBoxStyle.Exclamation, "PNAGrabber");
					break;
			}
			
			//Create a measurement file that ties the data file to its bias file
			if ((ValidBiasState(Bias1, Bias2) && CreateCorrectedMeasurementToolStripMenuItem.Checked)) {
				// For example, "x.s2p_binary" becomes "x.meas", since ChangeExtension replaces the
				// whole suffix.
				string GETSOLFile = Path.ChangeExtension(FileName, ".meas");
				
				string[] Parameters = new string[1];
				string[] Value = new string[1];
				
				Parameters[0] = "Bias";
				// The single measurement condition "Bias" points at the .DC file built near the
				// top.
				Value[0] = BiasFile;         //If the bias is populated then it is needed.
				
				Measurement.Measurement MyMeasurement = new Measurement.Measurement();
				
				//Have to open before adding probelms for .net
				MyMeasurement.Show();
				MyMeasurement.StartNewMenu(global::PNAGrabber.My.MyProject.Application.Info.AssemblyName, global::PNAGrabber.My.MyProject.Application.Info.Version.ToString(), GETSOLFile);
				MyMeasurement.Documentation = "Measurement file " + FileName + "\r\n\r\n" + DescriptionTextBox.Text;
				MyMeasurement.StuffMainFile(FileName);
				MyMeasurement.AddMeasurementConditions(Parameters, Value);
				MyMeasurement.SaveMenuHere(GETSOLFile);
				// The Measurement form is opened, filled, saved to the .meas path and closed
				// within this call.
				MyMeasurement.Close();
			}
			
			//If we have a valid correction terms file then also save the corrected data
			if (SaveCorrectedDataWithRawDataToolStripMenuItem.Checked && global::PNAGrabber.My.MyProject.Computer.FileSystem.FileExists((((ToolStripControlHost)(CorrectionTermsFile))).Text)) {
				bool ValidCorrection = false;
				// The terms file must describe twice as many ports as the data. .s2p terms pair
				// with .s1p or .w1p data, .s4p with .s2p or .w2p, .s6p with .w3p and .s8p with
				// .w4p.
				if ((Operators.CompareString(Path.GetExtension((((ToolStripControlHost)(CorrectionTermsFile))).Text).ToLower().Replace("_binary", ""), ".s2p", false) == 0 & (Operators.CompareString(Path.GetExtension(FileName).ToLower().Replace("_binary", ""), ".s1p", false) == 0 | Operators.CompareString(Path.GetExtension(FileName).ToLower().Replace("_binary", ""), ".w1p", false) == 0))) {
					ValidCorrection = true;
				}
				if ((Operators.CompareString(Path.GetExtension((((ToolStripControlHost)(CorrectionTermsFile))).Text).ToLower().Replace("_binary", ""), ".s4p", false) == 0 & (Operators.CompareString(Path.GetExtension(FileName).ToLower().Replace("_binary", ""), ".s2p", false) == 0 | Operators.CompareString(Path.GetExtension(FileName).ToLower().Replace("_binary", ""), ".w2p", false) == 0))) {
					ValidCorrection = true;
				}
				if ((Operators.CompareString(Path.GetExtension((((ToolStripControlHost)(CorrectionTermsFile))).Text).ToLower().Replace("_binary", ""), ".s6p", false) == 0 & Operators.CompareString(Path.GetExtension(FileName).ToLower().Replace("_binary", ""), ".w3p", false) == 0)) {
					ValidCorrection = true;
				}
				if ((Operators.CompareString(Path.GetExtension((((ToolStripControlHost)(CorrectionTermsFile))).Text).ToLower().Replace("_binary", ""), ".s8p", false) == 0 & Operators.CompareString(Path.GetExtension(FileName).ToLower().Replace("_binary", ""), ".w4p", false) == 0)) {
					ValidCorrection = true;
				}

				if (ValidCorrection) {
					// The mechanism list is built only when the field is null. Later calls reuse
					// the cached list and its switch terms.
					if (Information.IsNothing(CorrectionMechanismList)) {
						Complex_Number_Class.RealMatrix CorMech = new Complex_Number_Class.RealMatrix(1, 1);
						CorMech.Read(((ToolStripControlHost)CorrectionTermsFile).Text);
						// Column 1 of the terms file becomes the list's frequency vector, and the
						// terms matrix is stored as PreSolution.
						CorrectionMechanismList = new Complex_Number_Class.MechanismList(CorMech.get_Vector(1), 1, -0.001, false, "", 0, false, 0, false, 0, 0, 0, 5, 0.001);
						CorrectionMechanismList.PreSolution = CorMech;
						CorrectionMechanismList.InitializeFlag = true;

						//  Now, in addition to this terms file, we have the option of a switch
						if (global::PNAGrabber.My.MyProject.Computer.FileSystem.FileExists((((ToolStripControlHost)(SwitchTermsFile))).Text) && ((Operators.CompareString(Path.GetExtension(FileName).ToLower().Replace("_binary", ""), ".s2p", false) == 0))) {
							//First see if it exists, then see if we are in the specific measurment to use it
							Complex_Number_Class.RealMatrix CorSwitch = new Complex_Number_Class.RealMatrix(1, 1);
							CorSwitch.Read((((ToolStripControlHost)(SwitchTermsFile))).Text);
							CorrectionMechanismList.SwitchTerms = CorSwitch;
						}
					}
					//Check compatibility with the measurement we have by comparing es file and the actual measurement files!
					
					//Open and correct away
					Complex_Number_Class.RealMatrix Corrected = new Complex_Number_Class.RealMatrix(1, 1);
					// The file just written is read back, so correction works on exactly what was
					// saved.
					Corrected.Read(FileName);

					// For example, a 2-port .w2p needs a 4-port terms set. If the port count or
					// frequency row count does not match, nothing corrected is written and no
					// message is shown.
					if (Corrected.NPorts > 0 && ((2 * Corrected.NPorts) == CorrectionMechanismList.PreSolution.NPorts)) {
						if (Corrected.NRows == CorrectionMechanismList.FrequencyList.NRows) {

							Corrected.Calibrate(CorrectionMechanismList, true);

							//Write the corrected data into the Corrected folder
							if (!global::PNAGrabber.My.MyProject.Computer.FileSystem.DirectoryExists(Path.GetDirectoryName(FileName) + @"\Corrected")) {
								// The Corrected folder is created beside the data on first use and
								// keeps the original file name.
								global::PNAGrabber.My.MyProject.Computer.FileSystem.CreateDirectory(Path.GetDirectoryName(FileName) + @"\Corrected");
							}
							string CorrectedFile = Path.GetDirectoryName(FileName) + @"\Corrected\" + Path.GetFileName(FileName);
							Corrected.Write(CorrectedFile);

							//If we have a Sxp result then write it too
							string Ext2 = Path.GetExtension(FileName).ToLower().Replace("_binary", "");
							switch (Ext2) {
								case ".w1p":
								case ".w2p":
								case ".w3p":
								case ".w4p":

									Complex_Number_Class.RealMatrix CorrectedSnP = Corrected.WnP_to_SnP();
									// Wave results are also converted to S-parameters. Replacing
									// ".w" with ".s" turns "x.w2p" into "x.s2p" and ".w2p_binary"
									// into ".s2p_binary".
									CorrectedFile = Path.GetDirectoryName(FileName) + @"\Corrected\" + Path.GetFileNameWithoutExtension(FileName) + Path.GetExtension(FileName).Replace(".w", ".s");
									CorrectedSnP.Write(CorrectedFile);
									break;
							}


						}
					}
				}
			}
			
			// The normal end mirrors the early exits: the real-time display is restarted and
			// biasIO_Flag is released.
			StartRTdisp();
			Monitor.Exit(biasIO_Flag);
			// Both the status helper and the label itself show the saved file name, and
			// UpdateCheckBoxes then refreshes the check boxes.
			SetStatusText("Data saved to " + FileName);
			ToolStripStatusLabel1.Text = "Data saved to " + FileName;
			UpdateCheckBoxes();
			Application.DoEvents();
			
		}
}
}
