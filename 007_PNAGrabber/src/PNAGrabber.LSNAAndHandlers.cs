/*
 * Measures large-signal wave data through PNAUtility, rotates the phases against a reference
 * receiver, and writes the assembled wave matrices to files. The rest of the code handles E-Cal
 * availability, direct instrument commands and the bias-supply buttons. MeasAllLSNADataSegments
 * and MeasAllLSNADataSegmentsSpecial measure into temp files and read each one into a RealMatrix.
 * They phase-rotate each segment with NormalizeLSNADataSegment or NormalizeLSNADataSegmentSpecial,
 * then pack the results into a matrix with frequencies in column 1 and complex values as
 * real/imaginary column pairs. When its menu item is checked, NormalizeFundamental runs last on
 * the packed matrix. Handlers that talk to the instrument or bias supply directly stop the
 * real-time display and hold the biasIO_Flag monitor around that access.
 */
using System;
using System.Windows.Forms;
using System.Resources;
using System.ComponentModel;
using System.IO;
using System.Threading;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace PNAGrabber
{
	public partial class PNAGrabber : System.Windows.Forms.Form
	{
		/// <summary>
		/// Ticks each of the 14 checkboxes when DirectoryPath plus "\" plus the matching TextBox's
		/// file name exists on disk, so each row shows whether its output file is already present.
		/// </summary>
		private void UpdateCheckBoxes()
		{
			CheckBox1.Checked = global::PNAGrabber.My.MyProject.Computer.FileSystem.FileExists(DirectoryPath.Text + "\\" + TextBox1.Text);
			CheckBox2.Checked = global::PNAGrabber.My.MyProject.Computer.FileSystem.FileExists(DirectoryPath.Text + "\\" + TextBox2.Text);
			CheckBox3.Checked = global::PNAGrabber.My.MyProject.Computer.FileSystem.FileExists(DirectoryPath.Text + "\\" + TextBox3.Text);
			CheckBox4.Checked = global::PNAGrabber.My.MyProject.Computer.FileSystem.FileExists(DirectoryPath.Text + "\\" + TextBox4.Text);
			CheckBox5.Checked = global::PNAGrabber.My.MyProject.Computer.FileSystem.FileExists(DirectoryPath.Text + "\\" + TextBox5.Text);
			CheckBox6.Checked = global::PNAGrabber.My.MyProject.Computer.FileSystem.FileExists(DirectoryPath.Text + "\\" + TextBox6.Text);
			CheckBox7.Checked = global::PNAGrabber.My.MyProject.Computer.FileSystem.FileExists(DirectoryPath.Text + "\\" + TextBox7.Text);
			CheckBox8.Checked = global::PNAGrabber.My.MyProject.Computer.FileSystem.FileExists(DirectoryPath.Text + "\\" + TextBox8.Text);
			CheckBox9.Checked = global::PNAGrabber.My.MyProject.Computer.FileSystem.FileExists(DirectoryPath.Text + "\\" + TextBox9.Text);
			CheckBox10.Checked = global::PNAGrabber.My.MyProject.Computer.FileSystem.FileExists(DirectoryPath.Text + "\\" + TextBox10.Text);
			CheckBox11.Checked = global::PNAGrabber.My.MyProject.Computer.FileSystem.FileExists(DirectoryPath.Text + "\\" + TextBox11.Text);
			CheckBox12.Checked = global::PNAGrabber.My.MyProject.Computer.FileSystem.FileExists(DirectoryPath.Text + "\\" + TextBox12.Text);
			CheckBox13.Checked = global::PNAGrabber.My.MyProject.Computer.FileSystem.FileExists(DirectoryPath.Text + "\\" + TextBox13.Text);
			CheckBox14.Checked = global::PNAGrabber.My.MyProject.Computer.FileSystem.FileExists(DirectoryPath.Text + "\\" + TextBox14.Text);
		}

		/// <summary>
		/// Rotates the phase of every complex pair in DataIn, one source-port block at a time.
		/// After the rotation the chosen reference pair has zero phase at the fundamental row, and
		/// every other row is rotated in proportion to its frequency. Column 1 must hold
		/// frequencies, and the data must be laid out as NPorts blocks of 4*NPorts columns, as
		/// MeasAllLSNADataSegments builds them. The matrix is changed in place.
		/// </summary>
		private void NormalizeFundamental(ref Complex_Number_Class.RealMatrix DataIn, string NormFreq)
		{
			// -1 means no row chosen yet; it survives the search only when no row lies closer than
			// the starting threshold.
			int FundamentalSpotNumber = -1;
			int NPorts;

			if (Complex_Number_Class.modComplexFunctions.IsNumericInternational(NormFreq)) {
				double Frequency = Complex_Number_Class.modComplexFunctions.ValInternational(NormFreq);
				// The threshold starts at the last row's frequency value, not at a distance.
				// Example: frequencies 1e9, 2e9, 3e9 and NormFreq 2.1e9: row 1 (1.1e9 < 3e9) is
				// taken, then row 2 (0.1e9); row 3 (0.9e9) is not, so the result is row 2. With
				// NormFreq 10e9 the distances 9e9, 8e9 and 7e9 are all at least 3e9, so no row is
				// taken and the message below appears.
				double Diff = DataIn[DataIn.NRows, 1];
				int loopTo = DataIn.NRows;
				for (int Index = 1; Index <= loopTo; Index++) {
					// The strict comparison means a tie keeps the earlier row.
					if (Math.Abs(DataIn[Index, 1] - Frequency) < Diff) {
						FundamentalSpotNumber = Index;
						Diff = Math.Abs(DataIn[Index, 1] - Frequency);
					}
				}

				if (FundamentalSpotNumber < 1) {
					Interaction.MsgBox("Could not determine fundamental frequency. Phase normalization will be performed to first frequency point.", MsgBoxStyle.Information, "PNAGrabber:Normalize Fundamental");
					FundamentalSpotNumber = 1;
				}
			}
			else {
				// Non-numeric NormFreq, including empty text, falls back to row 1 without a
				// message.
				FundamentalSpotNumber = 1;
			}



			NPorts = DataIn.NPorts;
			int loopTo1 = NPorts;
			// One pass per source port: PList selects both the combo box naming the reference pair
			// and the block of columns to rotate.
			for (int PList = 1; PList <= loopTo1; PList++) {
				// Ports above 4 have no combo box and keep pair index 0.
				int PhaseNormSource = 0;

				switch (PList) {
					case 1:
						PhaseNormSource = FundPhaseNormSource1.SelectedIndex;
						break;
					case 2:
						PhaseNormSource = FundPhaseNormSource2.SelectedIndex;
						break;
					case 3:
						PhaseNormSource = FundPhaseNormSource3.SelectedIndex;
						break;
					case 4:
						PhaseNormSource = FundPhaseNormSource4.SelectedIndex;
						break;
				}

				// /////////////////////////////
				// Determine relative phase point
				// /////////////////////////////
				double FactAbsSum = 0d;
				// Each source port owns 4*NPorts columns (NPorts receivers, two waves, re/im).
				// With NPorts 2, PList 1 covers columns 2–9 and PList 2 covers columns 10–17.
				int StartPt = (PList - 1) * 4 * NPorts;

				Complex_Number_Class.Complex FactAbs;
				int II;
				// PhaseNormSource counts complex pairs inside the block. Example: NPorts 2, PList
				// 2, index 2 gives 2 + 8 + 4 = column 14, the pair in columns 14/15.
				int RefColumn = 2 + StartPt + 2 * PhaseNormSource;

				// Rejects a pair that lies past the matrix or beyond the block's 2*NPorts pairs.
				// Returning here leaves earlier ports' blocks already rotated and later blocks
				// untouched.
				if ((RefColumn > DataIn.NCols) | (PhaseNormSource >= 2 * NPorts)) {
					Microsoft.VisualBasic.Interaction.MsgBox("Warning: Reciever choice for fundamental phase normalization invalid! Exiting normalization routine.", MsgBoxStyle.Exclamation, "PNA Grabber");
					return;
				}

				// Phase of the reference pair at the fundamental row; this single angle drives the
				// rotation of every row in the block.
				FactAbsSum = Complex_Number_Class.modComplexFunctions.Arg(Complex_Number_Class.modComplexFunctions.toComplex(DataIn[FundamentalSpotNumber, RefColumn], DataIn[FundamentalSpotNumber, RefColumn + 1]));

				int loopTo2 = DataIn.NRows;
				for (II = 1; II <= loopTo2; II++) {
					// Scales the angle by the frequency ratio. A phase of 0.5 at a 1e9 fundamental
					// becomes 1.0 at a 2e9 row and 1.5 at a 3e9 row; a row at frequency 0 gets
					// angle 0, so no rotation.
					double A = FactAbsSum * DataIn[II, 1] / DataIn[FundamentalSpotNumber, 1];
					// Unit-magnitude phasor, so dividing by it changes only the phase, never the
					// magnitude.
					FactAbs = new Complex_Number_Class.Complex(Math.Cos(A), Math.Sin(A));
					int SP = 2 + StartPt;
					// Start of the last pair in the block. For NPorts 2 and StartPt 0 this is 8,
					// so pairs 2/3, 4/5, 6/7 and 8/9 are rotated.
					int loopTo3 = 2 + StartPt + 4 * NPorts - 2;
					for (int PP = SP; PP <= loopTo3; PP += 2) {
						Complex_Number_Class.Complex Tmp = new Complex_Number_Class.Complex(DataIn[II, PP], DataIn[II, PP + 1]);
						Tmp = Tmp / FactAbs;
						DataIn[II, PP] = Tmp.Re;
						DataIn[II, PP + 1] = Tmp.Im;
					}  // PP = SP To 2 + StartPt + 4 * NPorts - 2 Step 2
				}  // II = 1 To DataIn.NRows
			}  // PList = 1 To NPorts
		}

		/// <summary>
		/// Two-step measurement into a 17-column .w2p file: first with source 1 on and source 3
		/// off, then the reverse. Columns from both steps are placed in TmpVNAData, optionally
		/// phase-normalized, and written to FileName. When PowerMeterName is set, the first step
		/// also captures a power-meter reading and writes _PM.w1p, _PM.power and .w1p side files.
		/// OneAtATime leaves columns 6–9 and 10–13 unfilled and may prompt for the standard to be
		/// moved. ECals must have indices 1 and 2.
		/// </summary>
		private void MeasAllLSNADataSegmentsSpecial(string FileName, ref string[] ECals, ref PNAUtility.PNAUtility myPNA, string PowerMeterName, bool OneAtATime = false)
		{
			int NRows = 5;
			string[] TheStrings = new string[NRows];
			int NRows1 = 6;
			string[] TheStrings1 = new string[NRows1];
			// This diagnostic sweep parameter is set back to 'False' only at the end, after both
			// steps.
			myPNA.ExecutePNACommand1("diag:sweep_parm 'R1D', 'True'", false);

			// The order of these strings fixes the column pairs read back later: frequencies in
			// column 1, then one re/im pair per string.
			TheStrings[0] = "D,3";
			TheStrings[1] = "b1,3";
			TheStrings[2] = "a3,3";
			TheStrings[3] = "b3,3";
			TheStrings[4] = "b2,3";

			TheStrings1[0] = "D,3";
			TheStrings1[1] = "b1,3";
			TheStrings1[2] = "a3,3";
			TheStrings1[3] = "b3,3";
			TheStrings1[4] = "b2,3";
			// This sixth entry is used only when a power meter is named; its values are later read
			// from columns 12 and 13.
			TheStrings1[5] = PowerMeterName + ",3";



			// First step: source 1 on, source 3 off. The two are swapped before the second step.
			myPNA.ExecutePNACommand1("SOUR:POW1:MODE ON", false);
			myPNA.ExecutePNACommand1("SOUR:POW3:MODE OFF", false);

			string TmpDataFile = global::PNAGrabber.My.MyProject.Computer.FileSystem.GetTempFileName();
			// A null or empty name both mean no power meter.
			if ((PowerMeterName ?? "") != "") {
				myPNA.MeasurePNADataSegment(TmpDataFile, NRows1, TheStrings1, ECals[1], WaitAfterMeasurement: false, IncludeFrequencies: true, PowerMeterMeasurement: true);
			}
			else {
				myPNA.MeasurePNADataSegment(TmpDataFile, NRows, TheStrings, ECals[1], WaitAfterMeasurement: false, IncludeFrequencies: true, PowerMeterMeasurement: false);
			}

			Complex_Number_Class.RealMatrix TmpMatrix = new Complex_Number_Class.RealMatrix(1, 1);
			TmpMatrix.Read(TmpDataFile);

			// 17 columns hold the frequency plus eight complex values: two steps of four pairs
			// each.
			Complex_Number_Class.RealMatrix TmpVNAData = new Complex_Number_Class.RealMatrix(TmpMatrix.NRows, 17, ".w2p");

			TmpVNAData.set_Vector(1, TmpMatrix.get_Vector(1));
			if (LSNAModeON.Checked) {
				// In LSNA mode the pairs in columns 2–9 are rotated against the pair in columns
				// 10/11 before they are copied.
				NormalizeLSNADataSegmentSpecial(ref TmpMatrix);
			}
			TmpVNAData.set_Vector(2, TmpMatrix.get_Vector(2));
			TmpVNAData.set_Vector(3, TmpMatrix.get_Vector(3));
			TmpVNAData.set_Vector(4, TmpMatrix.get_Vector(4));
			TmpVNAData.set_Vector(5, TmpMatrix.get_Vector(5));


			// In one-at-a-time mode, columns 6–9 of the first step are not copied.
			if (!OneAtATime) {

				TmpVNAData.set_Vector(6, TmpMatrix.get_Vector(6));
				TmpVNAData.set_Vector(7, TmpMatrix.get_Vector(7));
				TmpVNAData.set_Vector(8, TmpMatrix.get_Vector(8));
				TmpVNAData.set_Vector(9, TmpMatrix.get_Vector(9));
			}




			// The power-meter side files come from the first step's matrix only.
			if ((PowerMeterName ?? "") != "") {
				Complex_Number_Class.RealMatrix PHONEY = new Complex_Number_Class.RealMatrix(TmpMatrix.NRows, 5, ".w1p");
				PHONEY.set_Vector(1, TmpMatrix.get_Vector(1));
				Complex_Number_Class.RealMatrix PMPower = new Complex_Number_Class.RealMatrix(TmpMatrix.NRows, 3, ".power");
				PMPower.set_Vector(1, TmpMatrix.get_Vector(1));
				int loopTo = TmpMatrix.NRows;
				for (int Index = 1; Index <= loopTo; Index++) {
					// Squared magnitude of the power-meter pair; it is stored unchanged in the
					// .power file.
					double TmpPow = TmpMatrix[Index, 12] * TmpMatrix[Index, 12] + TmpMatrix[Index, 13] * TmpMatrix[Index, 13];
					PMPower[Index, 2] = TmpPow;
					// Index 0, or no selection, gives sqrt(0.1·P), so P = 10 gives 1. Index 1 uses
					// sqrt(P) and index 2 uses sqrt(P/1000). Any other index leaves column 2 as
					// constructed. The warning box for indices 1 and 2 sits inside the row loop.
					switch (WaveNormalization.SelectedIndex) {
						case 0:
						case -1:
							PHONEY[Index, 2] = Math.Sqrt(0.1 * TmpPow);
							break;

						case 1:
							PHONEY[Index, 2] = Math.Sqrt(TmpPow);
							Microsoft.VisualBasic.Interaction.MsgBox("Warning: You have not selected the standard .w1p normalization!", MsgBoxStyle.Information, "PNAGrabber:MeasAllLSNADataSegmentsSpecial");
							break;

						case 2:
							PHONEY[Index, 2] = Math.Sqrt(TmpPow / 1000.0);
							Microsoft.VisualBasic.Interaction.MsgBox("Warning: You have not selected the standard .w1p normalization!", MsgBoxStyle.Information, "PNAGrabber:MeasAllLSNADataSegmentsSpecial");
							break;
					}


				}
				string TmpFileName;
				// Side-file names come from FileName's folder and base name. Example:
				// "C:\d\m.w2p_binary" has extension ".w2p_binary", so the name becomes
				// "C:\d\m_PM.w1p" with "_binary" appended.
				TmpFileName = Path.GetDirectoryName(FileName) + "\\" + Path.GetFileNameWithoutExtension(FileName) + "_PM.w1p";

				if ((Strings.InStr(Path.GetExtension(FileName).ToLower(), "_binary", CompareMethod.Binary)) > 0) {
					TmpFileName += "_binary";
				}
				PHONEY.Write(TmpFileName);
				TmpFileName = Path.GetDirectoryName(FileName) + "\\" + Path.GetFileNameWithoutExtension(FileName) + "_PM.power";
				if ((Strings.InStr(Path.GetExtension(FileName).ToLower(), "_binary", CompareMethod.Binary)) > 0) {
					TmpFileName += "_binary";
				}
				PMPower.Write(TmpFileName);
				// The same matrix is reused for the plain .w1p. Columns 2–5 are overwritten with
				// the first step's pairs (normalized in LSNA mode), which replaces the power-meter
				// magnitude in column 2.
				PHONEY.set_Vector(2, TmpMatrix.get_Vector(2));
				PHONEY.set_Vector(3, TmpMatrix.get_Vector(3));
				PHONEY.set_Vector(4, TmpMatrix.get_Vector(4));
				PHONEY.set_Vector(5, TmpMatrix.get_Vector(5));
				TmpFileName = Path.GetDirectoryName(FileName) + "\\" + Path.GetFileNameWithoutExtension(FileName) + ".w1p";
				if ((Strings.InStr(Path.GetExtension(FileName).ToLower(), "_binary", CompareMethod.Binary)) > 0) {
					TmpFileName += "_binary";
				}
				PHONEY.Write(TmpFileName);
			}
			// Prompts only in one-at-a-time mode when both ECal names are empty; null counts as
			// empty.
			if (OneAtATime & (ECals[1] ?? "") == (ECals[2] ?? "") & (ECals[2] ?? "") == "") {
				Microsoft.VisualBasic.Interaction.MsgBox("Connect calibration standard to port 2 and press OK to continue.", MsgBoxStyle.OkOnly, "PNA Grabber");
			}
			myPNA.ExecutePNACommand1("SOUR:POW1:MODE OFF", false);
			myPNA.ExecutePNACommand1("SOUR:POW3:MODE ON", false);

			string TmpDataFile2 = global::PNAGrabber.My.MyProject.Computer.FileSystem.GetTempFileName();
			// The second step always measures the five strings without the power meter and uses
			// ECals[2]. TmpMatrix is reused and refilled by Read.
			myPNA.MeasurePNADataSegment(TmpDataFile2, NRows, TheStrings, ECals[2], WaitAfterMeasurement: false, IncludeFrequencies: true, PowerMeterMeasurement: false);
			TmpMatrix.Read(TmpDataFile2);
			if (LSNAModeON.Checked) {
				NormalizeLSNADataSegmentSpecial(ref TmpMatrix);
			}
			if (!OneAtATime) {

				// The second step's columns 2–5 fill columns 10–13, and its columns 6–9 fill 14–17
				// in every mode.
				TmpVNAData.set_Vector(10, TmpMatrix.get_Vector(2));
				TmpVNAData.set_Vector(11, TmpMatrix.get_Vector(3));
				TmpVNAData.set_Vector(12, TmpMatrix.get_Vector(4));
				TmpVNAData.set_Vector(13, TmpMatrix.get_Vector(5));
			}

			TmpVNAData.set_Vector(14, TmpMatrix.get_Vector(6));
			TmpVNAData.set_Vector(15, TmpMatrix.get_Vector(7));
			TmpVNAData.set_Vector(16, TmpMatrix.get_Vector(8));
			TmpVNAData.set_Vector(17, TmpMatrix.get_Vector(9));

			if (NormalizeTheFundamentalToolStripMenuItem.Checked) {
				// Runs only after all 16 data columns are placed, because it reads a reference
				// pair from each block and rewrites the whole block.
				NormalizeFundamental(ref TmpVNAData, NormFreq.Text);
			}

			TmpVNAData.Write(FileName);

			// The temp files are deleted only after the final write.
			global::PNAGrabber.My.MyProject.Computer.FileSystem.DeleteFile(TmpDataFile);
			global::PNAGrabber.My.MyProject.Computer.FileSystem.DeleteFile(TmpDataFile2);

			// Both sources go back to AUTO and the diagnostic parameter is reset.
			myPNA.ExecutePNACommand1("SOUR:POW1:MODE AUTO", false);
			myPNA.ExecutePNACommand1("SOUR:POW3:MODE AUTO", false);
			myPNA.ExecutePNACommand1("diag:sweep_parm 'R1D', 'False'", false);
		}

		/// <summary>
		/// Measures an NPorts-port wave matrix. For each driven port it measures every receiver
		/// port's a and b waves plus the b wave at a separate reference port, rotates them against
		/// that reference, and stores them in 1 + 4·NPorts² columns. NPorts 1, 2 and 3 are sized as
		/// .w1p (5 columns), .w2p (17) and .w3p (37). ECals is indexed 1–4 by logical port.
		/// </summary>
		private void MeasAllLSNADataSegments(string FileName, int NPorts, ref string[] ECals, ref PNAUtility.PNAUtility myPNA)
		{
			int Sources = 0;
			int[] ThePorts = new int[5];
			int[] pList = new int[5];
			string[] SourceECals = new string[5];

			// Slot 0 holds the reference port (default 2). Slots 1–4 map logical ports to
			// instrument ports.
			pList[0] = 2;
			if (LSNA_CG_Port.SelectedIndex >= 0) {
				pList[0] = LSNA_CG_Port.SelectedIndex + 1;
			}
			ThePorts[0] = pList[0];
			pList[1] = 1;
			pList[2] = 2;
			pList[3] = 3;
			pList[4] = 4;
			if (PNAPortMappingToolStripMenuItem.Checked) {
				if (PortMapP1.SelectedIndex >= 0)
					pList[1] = PortMapP1.SelectedIndex + 1;
				if (PortMapP2.SelectedIndex >= 0)
					pList[2] = PortMapP2.SelectedIndex + 1;
				if (PortMapP3.SelectedIndex >= 0)
					pList[3] = PortMapP3.SelectedIndex + 1;
				if (PortMapP4.SelectedIndex >= 0)
					pList[4] = PortMapP4.SelectedIndex + 1;
			}

			// Collects every mapped port other than the reference into ThePorts[1..], with that
			// port's ECal. Example: reference 2 with identity mapping gives ThePorts {2,1,3,4},
			// SourceECals[1] = ECals[1], [2] = ECals[3] and [3] = ECals[4].
			for (int port = 1; port <= 4; port++) {
				if (pList[port] != pList[0]) {
					Sources++;
					ThePorts[Sources] = pList[port];
					SourceECals[Sources] = ECals[port];
				}
			}

			Complex_Number_Class.RealMatrix MainMatrix = new Complex_Number_Class.RealMatrix(1, 1);

			int CurrentColumn = 0;
			int MeasC = 3;
			string[] Meas_List = new string[3];
			for (int FromPList = 1; FromPList <= NPorts; FromPList++) {
				for (int ToPList = 1; ToPList <= NPorts; ToPList++) {
					// With ThePorts {2,1,3,4}, From 1 and To 2 this gives "a3,1", "b3,1" and
					// "b2,1": the receiver port comes first and the driven port after the comma.
					// The third string is always the reference port's b wave.
					Meas_List[0] = "a" + ThePorts[ToPList].ToString() + "," + ThePorts[FromPList].ToString();
					Meas_List[1] = "b" + ThePorts[ToPList].ToString() + "," + ThePorts[FromPList].ToString();
					Meas_List[2] = "b" + ThePorts[0].ToString() + "," + ThePorts[FromPList].ToString();

					string TmpDataFile = global::PNAGrabber.My.MyProject.Computer.FileSystem.GetTempFileName();
					myPNA.MeasurePNADataSegment(TmpDataFile, MeasC, Meas_List, SourceECals[FromPList], WaitAfterMeasurement: false, IncludeFrequencies: true, PowerMeterMeasurement: false);
					Complex_Number_Class.RealMatrix TmpMatrix = new Complex_Number_Class.RealMatrix(1, 1);
					TmpMatrix.Read(TmpDataFile);
					// The matrix is sized on the first segment; its row count and frequencies
					// serve every later segment.
					if (ToPList == 1 & FromPList == 1) {
						switch (NPorts) {
							case 1:
								MainMatrix = new Complex_Number_Class.RealMatrix(TmpMatrix.NRows, 5, ".w1p");
								break;

							case 2:
								MainMatrix = new Complex_Number_Class.RealMatrix(TmpMatrix.NRows, 17, ".w2p");
								break;

							case 3:
								MainMatrix = new Complex_Number_Class.RealMatrix(TmpMatrix.NRows, 37, ".w3p");
								break;
						}
						MainMatrix.set_Vector(1, TmpMatrix.get_Vector(1));
					}

					// Rotates columns 2–5 against the reference pair in 6/7; that pair is then not
					// stored.
					NormalizeLSNADataSegment(ref TmpMatrix);

					MainMatrix.set_Vector(2 + CurrentColumn, TmpMatrix.get_Vector(2));
					MainMatrix.set_Vector(3 + CurrentColumn, TmpMatrix.get_Vector(3));
					MainMatrix.set_Vector(4 + CurrentColumn, TmpMatrix.get_Vector(4));
					MainMatrix.set_Vector(5 + CurrentColumn, TmpMatrix.get_Vector(5));
					// Blocks are stored From-major, then To, four columns each. For NPorts 2:
					// (1,1) is 2–5, (1,2) is 6–9, (2,1) is 10–13 and (2,2) is 14–17. These are the
					// per-source blocks NormalizeFundamental walks.
					CurrentColumn += 4;
				}
			}

			// /////////////////
			// Normalize fundamental
			// ///////////////////
			if (NormalizeTheFundamentalToolStripMenuItem.Checked) {
				NormalizeFundamental(ref MainMatrix, NormFreq.Text);
			}

			MainMatrix.Write(FileName);
		}

		/// <summary>
		/// For each row, divides the four complex values in columns 2–9 by the unit phasor of the
		/// pair in columns 10/11. They keep their magnitudes and lose that pair's phase, and
		/// columns 10/11 stay as read. Example: a reference of 0+2j gives unit j, and a value of
		/// 1+0j becomes 0−1j.
		/// </summary>
		private void NormalizeLSNADataSegmentSpecial(ref Complex_Number_Class.RealMatrix DataIn)
		{
			int loopTo = DataIn.NRows;
			for (int Index = 1; Index <= loopTo; Index++) {
				Complex_Number_Class.Complex A = new Complex_Number_Class.Complex(DataIn[Index, 2], DataIn[Index, 3]);
				Complex_Number_Class.Complex B = new Complex_Number_Class.Complex(DataIn[Index, 4], DataIn[Index, 5]);
				Complex_Number_Class.Complex C = new Complex_Number_Class.Complex(DataIn[Index, 6], DataIn[Index, 7]);
				Complex_Number_Class.Complex D = new Complex_Number_Class.Complex(DataIn[Index, 8], DataIn[Index, 9]);

				Complex_Number_Class.Complex CH = new Complex_Number_Class.Complex(DataIn[Index, 10], DataIn[Index, 11]);
				CH = CH / Complex_Number_Class.modComplexFunctions.Abs(CH);
				A = A / CH;
				DataIn[Index, 2] = A.Re;
				DataIn[Index, 3] = A.Im;
				B = B / CH;
				DataIn[Index, 4] = B.Re;
				DataIn[Index, 5] = B.Im;
				C = C / CH;
				DataIn[Index, 6] = C.Re;
				DataIn[Index, 7] = C.Im;
				D = D / CH;
				DataIn[Index, 8] = D.Re;
				DataIn[Index, 9] = D.Im;
			}
		}

		/// <summary>
		/// Same rotation for the two values in columns 2–5, using the pair in columns 6/7 as the
		/// reference; columns 6/7 are left as read.
		/// </summary>
		private void NormalizeLSNADataSegment(ref Complex_Number_Class.RealMatrix DataIn)
		{
			int loopTo = DataIn.NRows;
			for (int Index = 1; Index <= loopTo; Index++) {
				Complex_Number_Class.Complex A = new Complex_Number_Class.Complex(DataIn[Index, 2], DataIn[Index, 3]);
				Complex_Number_Class.Complex B = new Complex_Number_Class.Complex(DataIn[Index, 4], DataIn[Index, 5]);
				Complex_Number_Class.Complex C = new Complex_Number_Class.Complex(DataIn[Index, 6], DataIn[Index, 7]);

				C = C / Complex_Number_Class.modComplexFunctions.Abs(C);
				A = A / C;
				DataIn[Index, 2] = A.Re;
				DataIn[Index, 3] = A.Im;
				B = B / C;
				DataIn[Index, 4] = B.Re;
				DataIn[Index, 5] = B.Im;
			}
		}

		/// <summary>
		/// Builds a reduced matrix from a full one. It drops every From or To sub-block that
		/// touches the LSNA_CG_Port port and rotates the kept pairs against the second pair of that
		/// port's sub-block for the same source. Output is packed densely from column 2, so DataOut
		/// must already have 1 + 4·(NPorts−1)² columns. DCData skips fundamental normalization; the
		/// result is written to FileName.
		/// </summary>
		private void CreateLSNAData(ref Complex_Number_Class.RealMatrix DataIn, ref Complex_Number_Class.RealMatrix DataOut, string FileName, bool DCData = false)
		{
			DataOut.set_Vector(1, DataIn.get_Vector(1));
			// CurrentIn walks every input pair, while CurrentOut advances only when a pair is
			// kept.
			int CurrentIn = 2;
			int CurrentOut = 2;
			int CurGamPort = LSNA_CG_Port.SelectedIndex + 1;
			int FPort, TPort;
			int Index;
			int StartIN;
			int CurrentRow;
			Complex_Number_Class.Complex B, A;
			int loopTo = DataIn.NPorts;
			for (FPort = 1; FPort <= loopTo; FPort++) {
				int loopTo1 = DataIn.NPorts;
				for (TPort = 1; TPort <= loopTo1; TPort++) {
					for (Index = 1; Index <= 2; Index++) {
						if ((FPort != CurGamPort) & (TPort != CurGamPort)) {
							// Example: NPorts 3, reference port 2, From 1 gives 4 + 4 + 0 = 8, the
							// second pair (8/9) of the To-2 sub-block in columns 6–9. Eight kept
							// pairs make 17 output columns.
							StartIN = 4 + (CurGamPort - 1) * 4 + (FPort - 1) * 4 * DataIn.NPorts;
							int loopTo2 = DataIn.NRows;
							for (CurrentRow = 1; CurrentRow <= loopTo2; CurrentRow++) {
								B = new Complex_Number_Class.Complex(DataIn[CurrentRow, CurrentIn], DataIn[CurrentRow, CurrentIn + 1]);
								A = new Complex_Number_Class.Complex(DataIn[CurrentRow, StartIN], DataIn[CurrentRow, StartIN + 1]);
								A = A / Complex_Number_Class.modComplexFunctions.Abs(A);
								B = B / A;
								DataOut[CurrentRow, CurrentOut] = B.Re;
								DataOut[CurrentRow, CurrentOut + 1] = B.Im;
							}
							CurrentOut += 2;
						}
						// Advances once per input pair, two per (From, To) sub-block, which
						// matches the four-column sub-block size.
						CurrentIn += 2;
					}
				}
			}
			// DC data skips phase normalization whatever the menu setting.
			if (NormalizeTheFundamentalToolStripMenuItem.Checked & !DCData) {
				NormalizeFundamental(ref DataOut, NormFreq.Text);
			}
			DataOut.Write(FileName);
		}

		/// <summary>
		/// Accepts a new E-Cal password only when the text is non-blank and the C menu item is
		/// checked. The box is cleared before the confirmation, so choosing No or Cancel discards
		/// the entry.
		/// </summary>
		private void ECalPassword_Click(object sender, System.EventArgs e)
		{
			if (ECalPassword.Text.Trim() != "" & CToolStripMenuItem.Checked) {
				string NewPassword = ECalPassword.Text;
				ECalPassword.Text = "";
				if (Interaction.MsgBox("Using this feature requires signing a written agreement with Agilent.\r\nI acknowledge that I have signed this agreement.", MsgBoxStyle.YesNoCancel, "PNA Grabber") == MsgBoxResult.Yes) {
					// ECalPasswordChanged checks this stored text when deciding ECalEnabled.
					PELSALIO1Save.Text = NewPassword;
					Interaction.MsgBox("Password set. E-cal should now be plugged into the PC.", MsgBoxStyle.Information, "PNA Grabber");
				}
			}
		}

		private void ECalPasswordSave_TextChanged(object sender, System.EventArgs e)
		{
			ECalPasswordChanged();
		}

		/// <summary>
		/// Sets ECalEnabled when a saved password exists and both DLLs are in the startup folder,
		/// then refreshes the labels. This method never sets the flag back to false, so clearing
		/// the password leaves it unchanged.
		/// </summary>
		private void ECalPasswordChanged()
		{
			if ((PELSALIO1Save.Text ?? "") != "" && global::PNAGrabber.My.MyProject.Computer.FileSystem.FileExists(Application.StartupPath + "\\ECalFunctions.dll") & global::PNAGrabber.My.MyProject.Computer.FileSystem.FileExists(Application.StartupPath + "\\ecalusb.dll"))
				ECalEnabled = true;
			RefreshECal();
		}

		/// <summary>
		/// The menu item is visible only when both DLLs are present. The label follows ECalEnabled
		/// then, and reads "PNA" whenever the DLLs are missing, whatever the flag.
		/// </summary>
		private void RefreshECal()
		{
			if (global::PNAGrabber.My.MyProject.Computer.FileSystem.FileExists(Application.StartupPath + "\\ECalFunctions.dll") & global::PNAGrabber.My.MyProject.Computer.FileSystem.FileExists(Application.StartupPath + "\\ecalusb.dll")) {
				ECalConnectedTo.Text = "";
				if (ECalEnabled) {
					CToolStripMenuItem.Visible = true;
					ECalConnectedTo.Text = "E-Cal is connected to and controlled by the PC";
				}
				else {
					CToolStripMenuItem.Visible = true;
					ECalConnectedTo.Text = "E-Cal is connected to and controlled by the PNA";
				}
			}
			else {
				CToolStripMenuItem.Visible = false;
				ECalConnectedTo.Text = "E-Cal is connected to and controlled by the PNA";
			}
		}

		/// <summary>
		/// Pauses the real-time display and holds biasIO_Flag while a fresh PNAUtility sends a
		/// command or query chosen by the sender's Tag. Port1 and Port2 do nothing beyond the
		/// pause.
		/// </summary>
		private void SourceOnPort1OnToolStripMenuItem_Click(object sender, System.EventArgs e)
		{
			StopRTdisp();
			Monitor.Enter(biasIO_Flag);
			// A new instrument object is built per click from the current communication and
			// correction settings.
			PNAUtility.PNAUtility tmpPNA = new PNAUtility.PNAUtility(CommunicationsMedia.SelectedIndex, GPIBAddress.Text, GPIBAverages.Text, CorrectionONToolStripMenuItem2.Checked, CorrectionONToolStripComboBox.SelectedIndex + 1, myDebugOn, PELSALIO1Save.Text, 1, "-1", myDebugECalOn);

			// The late-bound "tag" resolves to Tag through VB's case-insensitive binding. Tags not
			// listed fall through with no action.
			switch (Conversions.ToString(NewLateBinding.LateGet(sender, null, "tag", new object[] {}, null, null, null))) {
				case "Command":
					tmpPNA.ExecutePNACommand1(CommandToolStripTextBox2.Text, true);
					break;

				case "Command2":
					tmpPNA.ExecutePNACommand1(Command2ToolStripTextBox1.Text, true);
					break;
				case "Query":
					Interaction.MsgBox(tmpPNA.ExecutePNAQuery1(QueryToolStripTextBox1.Text), MsgBoxStyle.Information, "PNA Grabber Query Result");
					break;

				case "Port1":
				case "Port2":
					break;
			}

			StartRTdisp();
			Monitor.Exit(biasIO_Flag);
		}

		/// <summary>
		/// Copies the ADSExamples folder from the program folder into one the user picks,
		/// overwriting files of the same name. Browsing starts in the loaded menu file's folder
		/// when that file exists.
		/// </summary>
		private void ADSExampleFilesToolStripMenuItem_Click(object sender, System.EventArgs e)
		{
			string ADSExamplePath = Application.StartupPath + "\\ADSExamples";
			if (global::PNAGrabber.My.MyProject.Computer.FileSystem.FileExists(MenuFile)) {
				FolderBrowserDialog1.SelectedPath = Path.GetDirectoryName(MenuFile);
			}
			FolderBrowserDialog1.ShowNewFolderButton = true;
			FolderBrowserDialog1.Description = "Select a directory for the ADS example files";
			if (FolderBrowserDialog1.ShowDialog() != System.Windows.Forms.DialogResult.Cancel) {
				global::PNAGrabber.My.MyProject.Computer.FileSystem.CopyDirectory(ADSExamplePath, FolderBrowserDialog1.SelectedPath, true);
			}
		}


		/// <summary>
		/// Checks CH1_Force, not a voltage range: an index above 1 forces CH2_Force to index 0. Any
		/// change marks the bias supply as unconfigured.
		/// </summary>
		private void CH1_VoltageRange_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			if (CH1_Force.SelectedIndex > 1)
				CH2_Force.SelectedIndex = 0;
			BiasSupplyConfigured = false;
			RefreshScreen();
		}

		private void bcs1_1_TextChanged(object sender, System.EventArgs e)
		{
			RefreshScreen();
		}

		private void bcs2_1_TextChanged(object sender, System.EventArgs e)
		{
			RefreshScreen();
		}

		private void Button16_Click(object sender, System.EventArgs e)
		{
			TurnBiasSourceOff();
		}

		private void Button17_Click(object sender, System.EventArgs e)
		{
			GotoSafeBiasState();
		}

		/// <summary>
		/// Chooses unit labels for the confirmation box. CH1 force indices −1, 0 and 4 show volts
		/// and the rest mA; CH2 indices −1 and 0 show volts. Cancel skips ApplyBias.
		/// </summary>
		private void SetBiasState_Click(object sender, System.EventArgs e)
		{
			string P1_Unit;

			switch (CH1_Force.SelectedIndex) {
				case -1:
				case 0:
				case 4:
					P1_Unit = " V";
					break;

				default:
					P1_Unit = " mA";
					break;
			}

			string P2_Unit;

			switch (CH2_Force.SelectedIndex) {
				case -1:
				case 0:
					P2_Unit = " V";
					break;

				default:
					P2_Unit = " mA";
					break;
			}
			if (Interaction.MsgBox("Ready to set CH1 bias to " + CH1_Bias_State_Set_Point.Value.ToString() + P1_Unit + " and CH2 bias to " + CH2_Bias_State_Set_Point.Value.ToString() + P2_Unit, MsgBoxStyle.OkCancel, "Ready to apply bias to DUT") != MsgBoxResult.Cancel) {
				double[] Tmp = new double[4];
				// Tmp receives ApplyBias's four outputs but is not read here.
				ApplyBias(Conversions.ToDouble(CH1_Bias_State_Set_Point.Value), Conversions.ToDouble(CH2_Bias_State_Set_Point.Value), ref Tmp);
			}
		}

		/// <summary>
		/// Puts the bias into the safe state first, then disables both outputs under the monitor.
		/// The finally releases the monitor even if Enable_port throws.
		/// </summary>
		public void TurnBiasSourceOff()
		{
			GotoSafeBiasState();
			StopRTdisp();
			Monitor.Enter(biasIO_Flag);
			try {
				myU2722A.Enable_port("Output1", false);
				myU2722A.Enable_port("Output2", false);
			}
			finally {
				Monitor.Exit(biasIO_Flag);
			}
			StartRTdisp();
		}


	}


}
