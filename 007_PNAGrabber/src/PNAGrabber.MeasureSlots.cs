/*
 * Gathers the settings of a form with fourteen measurement slots and hands them to
 * MeasureStandard, either for one slot picked by a string number or for all fourteen in turn. Each
 * slot has a file name text box, a type combo box, four ecs, four pcs and two bcs text boxes, all
 * named with the slot number as a suffix. Before each call the file name is joined to
 * DirectoryPath.Text with a backslash. MeasureEverything can first apply a soak bias, skips slots
 * with no file name, and, when slot 14's name has a .s2p extension and a menu file exists, fills a
 * 65-entry line table from the slots and writes ECal and analyzer identity text to E-CALSN.txt.
 * The setStandard indexer writes a slot's file name and type back into the form, and every method
 * here refreshes the screen directly or, for the click handler, through MeasureEverything.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Windows.Forms;

namespace PNAGrabber
{
    public partial class PNAGrabber : System.Windows.Forms.Form
    {

        /// <summary>
        /// Measures one slot chosen by MeasurementNumber, which must be one of the exact strings
        /// "1" to "14". It copies that slot's control values into locals, prefixes the directory
        /// and calls MeasureStandard, then leaves the form enabled and refreshes it. Unlike
        /// MeasureEverything it does not test for an empty file name, does not soak, and does not
        /// copy the debug menu items into myDebugOn and myDebugECalOn, so those fields keep
        /// whatever values they last had.
        /// </summary>
        public void MeasureSingleStandard(string MeasurementNumber)
        {

            // These defaults are what MeasureStandard receives when MeasurementNumber matches no
            // case: an empty name, which becomes just the directory plus a trailing backslash, and
            // combo index -1.
            string Textbox_Text = "";
            int ComboBox_SelectedIndex = -1;
            string ecs1_Text = "";
            string ecs2_Text = "";
            string ecs3_Text = "";
            string ecs4_Text = "";
            string pcs1_Text = "";
            string pcs2_Text = "";
            string pcs3_Text = "";
            string pcs4_Text = "";
            string bcs1_Text = "";
            string bcs2_Text = "";

            // Matching is on exact text, so "01", " 1" or "15" fall through every case and the
            // defaults above are sent on.
            switch ( MeasurementNumber )
            {
                // Slot 1 reads TextBox1, ComboBox1 and the ecs, pcs and bcs boxes ending in _1.
                // Cases "2" to "14" follow the same pattern, each with its own suffix.
                case "1":
                    {
                        Textbox_Text = TextBox1.Text;
                        // SelectedIndex is -1 when nothing is selected in the combo, and that
                        // value is passed on unchanged.
                        ComboBox_SelectedIndex = ComboBox1.SelectedIndex;
                        ecs1_Text = ecs1_1.Text;
                        ecs2_Text = ecs2_1.Text;
                        ecs3_Text = ecs3_1.Text;
                        ecs4_Text = ecs4_1.Text;
                        pcs1_Text = pcs1_1.Text;
                        pcs2_Text = pcs2_1.Text;
                        pcs3_Text = pcs3_1.Text;
                        pcs4_Text = pcs4_1.Text;
                        bcs1_Text = bcs1_1.Text;
                        bcs2_Text = bcs2_1.Text;
                        break;
                    }

                case "2":
                    {
                        Textbox_Text = TextBox2.Text;
                        ComboBox_SelectedIndex = ComboBox2.SelectedIndex;
                        ecs1_Text = ecs1_2.Text;
                        ecs2_Text = ecs2_2.Text;
                        ecs3_Text = ecs3_2.Text;
                        ecs4_Text = ecs4_2.Text;
                        pcs1_Text = pcs1_2.Text;
                        pcs2_Text = pcs2_2.Text;
                        pcs3_Text = pcs3_2.Text;
                        pcs4_Text = pcs4_2.Text;
                        bcs1_Text = bcs1_2.Text;
                        bcs2_Text = bcs2_2.Text;
                        break;
                    }

                case "3":
                    {
                        Textbox_Text = TextBox3.Text;
                        ComboBox_SelectedIndex = ComboBox3.SelectedIndex;
                        ecs1_Text = ecs1_3.Text;
                        ecs2_Text = ecs2_3.Text;
                        ecs3_Text = ecs3_3.Text;
                        ecs4_Text = ecs4_3.Text;
                        pcs1_Text = pcs1_3.Text;
                        pcs2_Text = pcs2_3.Text;
                        pcs3_Text = pcs3_3.Text;
                        pcs4_Text = pcs4_3.Text;
                        bcs1_Text = bcs1_3.Text;
                        bcs2_Text = bcs2_3.Text;
                        break;
                    }

                case "4":
                    {
                        Textbox_Text = TextBox4.Text;
                        ComboBox_SelectedIndex = ComboBox4.SelectedIndex;
                        ecs1_Text = ecs1_4.Text;
                        ecs2_Text = ecs2_4.Text;
                        ecs3_Text = ecs3_4.Text;
                        ecs4_Text = ecs4_4.Text;
                        pcs1_Text = pcs1_4.Text;
                        pcs2_Text = pcs2_4.Text;
                        pcs3_Text = pcs3_4.Text;
                        pcs4_Text = pcs4_4.Text;
                        bcs1_Text = bcs1_4.Text;
                        bcs2_Text = bcs2_4.Text;
                        break;
                    }

                case "5":
                    {
                        Textbox_Text = TextBox5.Text;
                        ComboBox_SelectedIndex = ComboBox5.SelectedIndex;
                        ecs1_Text = ecs1_5.Text;
                        ecs2_Text = ecs2_5.Text;
                        ecs3_Text = ecs3_5.Text;
                        ecs4_Text = ecs4_5.Text;
                        pcs1_Text = pcs1_5.Text;
                        pcs2_Text = pcs2_5.Text;
                        pcs3_Text = pcs3_5.Text;
                        pcs4_Text = pcs4_5.Text;
                        bcs1_Text = bcs1_5.Text;
                        bcs2_Text = bcs2_5.Text;
                        break;
                    }

                case "6":
                    {
                        Textbox_Text = TextBox6.Text;
                        ComboBox_SelectedIndex = ComboBox6.SelectedIndex;
                        ecs1_Text = ecs1_6.Text;
                        ecs2_Text = ecs2_6.Text;
                        ecs3_Text = ecs3_6.Text;
                        ecs4_Text = ecs4_6.Text;
                        pcs1_Text = pcs1_6.Text;
                        pcs2_Text = pcs2_6.Text;
                        pcs3_Text = pcs3_6.Text;
                        pcs4_Text = pcs4_6.Text;
                        bcs1_Text = bcs1_6.Text;
                        bcs2_Text = bcs2_6.Text;
                        break;
                    }

                case "7":
                    {
                        Textbox_Text = TextBox7.Text;
                        ComboBox_SelectedIndex = ComboBox7.SelectedIndex;
                        ecs1_Text = ecs1_7.Text;
                        ecs2_Text = ecs2_7.Text;
                        ecs3_Text = ecs3_7.Text;
                        ecs4_Text = ecs4_7.Text;
                        pcs1_Text = pcs1_7.Text;
                        pcs2_Text = pcs2_7.Text;
                        pcs3_Text = pcs3_7.Text;
                        pcs4_Text = pcs4_7.Text;
                        bcs1_Text = bcs1_7.Text;
                        bcs2_Text = bcs2_7.Text;
                        break;
                    }

                case "8":
                    {
                        Textbox_Text = TextBox8.Text;
                        ComboBox_SelectedIndex = ComboBox8.SelectedIndex;
                        ecs1_Text = ecs1_8.Text;
                        ecs2_Text = ecs2_8.Text;
                        ecs3_Text = ecs3_8.Text;
                        ecs4_Text = ecs4_8.Text;
                        pcs1_Text = pcs1_8.Text;
                        pcs2_Text = pcs2_8.Text;
                        pcs3_Text = pcs3_8.Text;
                        pcs4_Text = pcs4_8.Text;
                        bcs1_Text = bcs1_8.Text;
                        bcs2_Text = bcs2_8.Text;
                        break;
                    }

                case "9":
                    {
                        Textbox_Text = TextBox9.Text;
                        ComboBox_SelectedIndex = ComboBox9.SelectedIndex;
                        ecs1_Text = ecs1_9.Text;
                        ecs2_Text = ecs2_9.Text;
                        ecs3_Text = ecs3_9.Text;
                        ecs4_Text = ecs4_9.Text;
                        pcs1_Text = pcs1_9.Text;
                        pcs2_Text = pcs2_9.Text;
                        pcs3_Text = pcs3_9.Text;
                        pcs4_Text = pcs4_9.Text;
                        bcs1_Text = bcs1_9.Text;
                        bcs2_Text = bcs2_9.Text;
                        break;
                    }

                case "10":
                    {
                        Textbox_Text = TextBox10.Text;
                        ComboBox_SelectedIndex = ComboBox10.SelectedIndex;
                        ecs1_Text = ecs1_10.Text;
                        ecs2_Text = ecs2_10.Text;
                        ecs3_Text = ecs3_10.Text;
                        ecs4_Text = ecs4_10.Text;
                        pcs1_Text = pcs1_10.Text;
                        pcs2_Text = pcs2_10.Text;
                        pcs3_Text = pcs3_10.Text;
                        pcs4_Text = pcs4_10.Text;
                        bcs1_Text = bcs1_10.Text;
                        bcs2_Text = bcs2_10.Text;
                        break;
                    }

                case "11":
                    {
                        Textbox_Text = TextBox11.Text;
                        ComboBox_SelectedIndex = ComboBox11.SelectedIndex;
                        ecs1_Text = ecs1_11.Text;
                        ecs2_Text = ecs2_11.Text;
                        ecs3_Text = ecs3_11.Text;
                        ecs4_Text = ecs4_11.Text;
                        pcs1_Text = pcs1_11.Text;
                        pcs2_Text = pcs2_11.Text;
                        pcs3_Text = pcs3_11.Text;
                        pcs4_Text = pcs4_11.Text;
                        bcs1_Text = bcs1_11.Text;
                        bcs2_Text = bcs2_11.Text;
                        break;
                    }

                case "12":
                    {
                        Textbox_Text = TextBox12.Text;
                        ComboBox_SelectedIndex = ComboBox12.SelectedIndex;
                        ecs1_Text = ecs1_12.Text;
                        ecs2_Text = ecs2_12.Text;
                        ecs3_Text = ecs3_12.Text;
                        ecs4_Text = ecs4_12.Text;
                        pcs1_Text = pcs1_12.Text;
                        pcs2_Text = pcs2_12.Text;
                        pcs3_Text = pcs3_12.Text;
                        pcs4_Text = pcs4_12.Text;
                        bcs1_Text = bcs1_12.Text;
                        bcs2_Text = bcs2_12.Text;
                        break;
                    }

                case "13":
                    {
                        Textbox_Text = TextBox13.Text;
                        ComboBox_SelectedIndex = ComboBox13.SelectedIndex;
                        ecs1_Text = ecs1_13.Text;
                        ecs2_Text = ecs2_13.Text;
                        ecs3_Text = ecs3_13.Text;
                        ecs4_Text = ecs4_13.Text;
                        pcs1_Text = pcs1_13.Text;
                        pcs2_Text = pcs2_13.Text;
                        pcs3_Text = pcs3_13.Text;
                        pcs4_Text = pcs4_13.Text;
                        bcs1_Text = bcs1_13.Text;
                        bcs2_Text = bcs2_13.Text;
                        break;
                    }

                // Slot 14 is the last case. The switch has no default branch, so any other number
                // leaves the defaults in place.
                case "14":
                    {
                        Textbox_Text = TextBox14.Text;
                        ComboBox_SelectedIndex = ComboBox14.SelectedIndex;
                        ecs1_Text = ecs1_14.Text;
                        ecs2_Text = ecs2_14.Text;
                        ecs3_Text = ecs3_14.Text;
                        ecs4_Text = ecs4_14.Text;
                        pcs1_Text = pcs1_14.Text;
                        pcs2_Text = pcs2_14.Text;
                        pcs3_Text = pcs3_14.Text;
                        pcs4_Text = pcs4_14.Text;
                        bcs1_Text = bcs1_14.Text;
                        bcs2_Text = bcs2_14.Text;
                        break;
                    }
            }

            // Example: DirectoryPath "C:\data" and a slot name "thru.s2p" give "C:\data\thru.s2p".
            // No separator check is made, so a directory that already ends in a backslash gives a
            // doubled one.
            Textbox_Text = DirectoryPath.Text + @"\" + Textbox_Text;
            // The argument order differs from the order of the locals: after the name and combo
            // index come ecs1 to ecs4, then bcs1 and bcs2, then pcs1 to pcs4. Keep that order if
            // MeasureStandard's parameters change.
            MeasureStandard(Textbox_Text, ComboBox_SelectedIndex, ecs1_Text, ecs2_Text, ecs3_Text, ecs4_Text, bcs1_Text, bcs2_Text, pcs1_Text, pcs2_Text, pcs3_Text, pcs4_Text);

            // The form is set enabled after the measurement, whatever state MeasureStandard left
            // it in, and then redrawn.
            Enabled = true;
            RefreshScreen();

        }

        /// <summary>
        /// Set-only indexer that the attribute publishes under the metadata name setStandard
        /// instead of Item. Example: form["3", 2] = "load.s2p" puts the name into TextBox3 and
        /// selects item 2 in ComboBox3. form["3"] = "load.s2p" leaves ComboBox3 as it was, because
        /// MeasurementType defaults to -1 and the check below skips any negative value.
        /// </summary>
        [System.Runtime.CompilerServices.IndexerName("setStandard")]
        public string this[string MeasurementNumber, int MeasurementType = -1]
        {
            set
            {
                switch ( MeasurementNumber )
                {
                    case "1":
                        {
                            TextBox1.Text = value;
                            // Only values of 0 or more are assigned. A value at or beyond the
                            // combo's item count makes the WinForms ComboBox throw
                            // ArgumentOutOfRangeException, which leaves the method before
                            // RefreshScreen.
                            if ( MeasurementType >= 0 )
                            {
                                ComboBox1.SelectedIndex = MeasurementType;
                            }

                            break;
                        }

                    case "2":
                        {
                            TextBox2.Text = value;
                            if ( MeasurementType >= 0 )
                            {
                                ComboBox2.SelectedIndex = MeasurementType;
                            }

                            break;
                        }

                    case "3":
                        {
                            TextBox3.Text = value;
                            if ( MeasurementType >= 0 )
                            {
                                ComboBox3.SelectedIndex = MeasurementType;
                            }

                            break;
                        }

                    case "4":
                        {
                            TextBox4.Text = value;
                            if ( MeasurementType >= 0 )
                            {
                                ComboBox4.SelectedIndex = MeasurementType;
                            }

                            break;
                        }

                    case "5":
                        {
                            TextBox5.Text = value;
                            if ( MeasurementType >= 0 )
                            {
                                ComboBox5.SelectedIndex = MeasurementType;
                            }

                            break;
                        }

                    case "6":
                        {
                            TextBox6.Text = value;
                            if ( MeasurementType >= 0 )
                            {
                                ComboBox6.SelectedIndex = MeasurementType;
                            }

                            break;
                        }

                    case "7":
                        {
                            TextBox7.Text = value;
                            if ( MeasurementType >= 0 )
                            {
                                ComboBox7.SelectedIndex = MeasurementType;
                            }

                            break;
                        }

                    case "8":
                        {
                            TextBox8.Text = value;
                            if ( MeasurementType >= 0 )
                            {
                                ComboBox8.SelectedIndex = MeasurementType;
                            }

                            break;
                        }

                    case "9":
                        {
                            TextBox9.Text = value;
                            if ( MeasurementType >= 0 )
                            {
                                ComboBox9.SelectedIndex = MeasurementType;
                            }

                            break;
                        }

                    case "10":
                        {
                            TextBox10.Text = value;
                            if ( MeasurementType >= 0 )
                            {
                                ComboBox10.SelectedIndex = MeasurementType;
                            }

                            break;
                        }

                    case "11":
                        {
                            TextBox11.Text = value;
                            if ( MeasurementType >= 0 )
                            {
                                ComboBox11.SelectedIndex = MeasurementType;
                            }

                            break;
                        }

                    case "12":
                        {
                            TextBox12.Text = value;
                            if ( MeasurementType >= 0 )
                            {
                                ComboBox12.SelectedIndex = MeasurementType;
                            }

                            break;
                        }

                    case "13":
                        {
                            TextBox13.Text = value;
                            if ( MeasurementType >= 0 )
                            {
                                ComboBox13.SelectedIndex = MeasurementType;
                            }

                            break;
                        }

                    // Slot 14 is the last case. There is no default branch, so an unknown number
                    // changes nothing here.
                    case "14":
                        {
                            TextBox14.Text = value;
                            if ( MeasurementType >= 0 )
                            {
                                ComboBox14.SelectedIndex = MeasurementType;
                            }

                            break;
                        }
                }
                // Runs for every call, including numbers that matched no case and so changed
                // nothing.
                RefreshScreen();
            }
        }

        /// <summary>
        /// Click handler for measuring all slots. The work is in the public MeasureEverything, so
        /// code can start the same run without a click.
        /// </summary>
        private void MeasureAll_Click(object sender, EventArgs e)
        {
            MeasureEverything();
        }

        /// <summary>
        /// Measures slots 1 to 14 in order. Each slot goes through the same steps: copy its
        /// controls into the shared locals, set DoMeasurement from whether the file name is
        /// non-empty, prefix the directory, and call MeasureStandard only if DoMeasurement is true.
        /// The locals are overwritten for each slot, so after slot 14 they hold slot 14's values,
        /// and the .s2p check near the end depends on that.
        /// </summary>
        public void MeasureEverything()
        {
            string Textbox_Text = "";
            int ComboBox_SelectedIndex = -1;
            string ecs1_Text = "";
            string ecs2_Text = "";
            string ecs3_Text = "";
            string ecs4_Text = "";
            string pcs1_Text = "";
            string pcs2_Text = "";
            string pcs3_Text = "";
            string pcs4_Text = "";
            string bcs1_Text = "";
            string bcs2_Text = "";
            // The two debug flags are read from their menu items once, at the start. Toggling
            // those items during the run does not reach the PNAUtility created near the end.
            myDebugOn = PutPNAInterfaceInDebugModeToolStripMenuItem.Checked;
            myDebugECalOn = PutECalInterfaceInDebugModeToolStripMenuItem.Checked;
            Textbox_Text = TextBox1.Text;
            ComboBox_SelectedIndex = ComboBox1.SelectedIndex;
            ecs1_Text = ecs1_1.Text;
            ecs2_Text = ecs2_1.Text;
            ecs3_Text = ecs3_1.Text;
            ecs4_Text = ecs4_1.Text;
            pcs1_Text = pcs1_1.Text;
            pcs2_Text = pcs2_1.Text;
            pcs3_Text = pcs3_1.Text;
            pcs4_Text = pcs4_1.Text;
            bcs1_Text = bcs1_1.Text;
            bcs2_Text = bcs2_1.Text;
            // CompareString with false uses a binary comparison and returns 0 on equality, and
            // Visual Basic string comparison treats a null string as equal to "". An empty or null
            // name therefore skips the slot. The test must come before the directory is prefixed,
            // because the prefixed text is never empty.
            var DoMeasurement = Operators.CompareString(Textbox_Text, "", false) != 0;
            Textbox_Text = DirectoryPath.Text + @"\" + Textbox_Text;
            // The soak runs once, before slot 1. It needs SoakType's item at index 1 to be
            // selected and ValidBiasState to accept slot 1's bcs1 and bcs2. The single & does not
            // short-circuit, so ValidBiasState is called even when SoakType is at another index.
            // The soak also runs when slot 1's name is empty, because DoMeasurement is only
            // checked afterwards.
            if ( SoakType.SelectedIndex == 1 & ValidBiasState(bcs1_Text, bcs2_Text) )
            {
                // ApplyBias receives the two soak voltages and this four-element array by ref.
                // Whatever it writes into the array is not read in this method.
                var VoltsSet = new double[4];
                SetStatusText( "Apply soak voltage" );
                ApplyBias( Convert.ToDouble( CH1SoakVolts.Value ), Convert.ToDouble( CH2SoakVolts.Value ), ref VoltsSet );
                SetStatusText( "Soaking..." );
                // Thread.Sleep takes milliseconds and blocks the calling thread. With SoakTime at
                // 5000 the form does not respond for five seconds before the status is cleared.
                System.Threading.Thread.Sleep( Convert.ToInt32( SoakTime.Value ) );
                SetStatusText( "" );
            }

            // Slot 1 is measured only after any soak has finished.
            if ( DoMeasurement )
            {
                MeasureStandard( Textbox_Text, ComboBox_SelectedIndex, ecs1_Text, ecs2_Text, ecs3_Text, ecs4_Text, bcs1_Text, bcs2_Text, pcs1_Text, pcs2_Text, pcs3_Text, pcs4_Text );
            }

            // Slots 2 to 14 repeat slot 1's steps without a soak, each reading the controls with
            // its own suffix.
            Textbox_Text = TextBox2.Text;
            ComboBox_SelectedIndex = ComboBox2.SelectedIndex;
            ecs1_Text = ecs1_2.Text;
            ecs2_Text = ecs2_2.Text;
            ecs3_Text = ecs3_2.Text;
            ecs4_Text = ecs4_2.Text;
            pcs1_Text = pcs1_2.Text;
            pcs2_Text = pcs2_2.Text;
            pcs3_Text = pcs3_2.Text;
            pcs4_Text = pcs4_2.Text;
            bcs1_Text = bcs1_2.Text;
            bcs2_Text = bcs2_2.Text;
            DoMeasurement = Operators.CompareString(Textbox_Text, "", false) != 0;
            Textbox_Text = DirectoryPath.Text + @"\" + Textbox_Text;
            if ( DoMeasurement )
            {
                MeasureStandard( Textbox_Text, ComboBox_SelectedIndex, ecs1_Text, ecs2_Text, ecs3_Text, ecs4_Text, bcs1_Text, bcs2_Text, pcs1_Text, pcs2_Text, pcs3_Text, pcs4_Text );
            }

            Textbox_Text = TextBox3.Text;
            ComboBox_SelectedIndex = ComboBox3.SelectedIndex;
            ecs1_Text = ecs1_3.Text;
            ecs2_Text = ecs2_3.Text;
            ecs3_Text = ecs3_3.Text;
            ecs4_Text = ecs4_3.Text;
            pcs1_Text = pcs1_3.Text;
            pcs2_Text = pcs2_3.Text;
            pcs3_Text = pcs3_3.Text;
            pcs4_Text = pcs4_3.Text;
            bcs1_Text = bcs1_3.Text;
            bcs2_Text = bcs2_3.Text;
            DoMeasurement = Operators.CompareString(Textbox_Text, "", false) != 0;
            Textbox_Text = DirectoryPath.Text + @"\" + Textbox_Text;
            if ( DoMeasurement )
            {
                MeasureStandard( Textbox_Text, ComboBox_SelectedIndex, ecs1_Text, ecs2_Text, ecs3_Text, ecs4_Text, bcs1_Text, bcs2_Text, pcs1_Text, pcs2_Text, pcs3_Text, pcs4_Text );
            }

            Textbox_Text = TextBox4.Text;
            ComboBox_SelectedIndex = ComboBox4.SelectedIndex;
            ecs1_Text = ecs1_4.Text;
            ecs2_Text = ecs2_4.Text;
            ecs3_Text = ecs3_4.Text;
            ecs4_Text = ecs4_4.Text;
            pcs1_Text = pcs1_4.Text;
            pcs2_Text = pcs2_4.Text;
            pcs3_Text = pcs3_4.Text;
            pcs4_Text = pcs4_4.Text;
            bcs1_Text = bcs1_4.Text;
            bcs2_Text = bcs2_4.Text;
            DoMeasurement = Operators.CompareString(Textbox_Text, "", false) != 0;
            Textbox_Text = DirectoryPath.Text + @"\" + Textbox_Text;
            if ( DoMeasurement )
            {
                MeasureStandard( Textbox_Text, ComboBox_SelectedIndex, ecs1_Text, ecs2_Text, ecs3_Text, ecs4_Text, bcs1_Text, bcs2_Text, pcs1_Text, pcs2_Text, pcs3_Text, pcs4_Text );
            }

            Textbox_Text = TextBox5.Text;
            ComboBox_SelectedIndex = ComboBox5.SelectedIndex;
            ecs1_Text = ecs1_5.Text;
            ecs2_Text = ecs2_5.Text;
            ecs3_Text = ecs3_5.Text;
            ecs4_Text = ecs4_5.Text;
            pcs1_Text = pcs1_5.Text;
            pcs2_Text = pcs2_5.Text;
            pcs3_Text = pcs3_5.Text;
            pcs4_Text = pcs4_5.Text;
            bcs1_Text = bcs1_5.Text;
            bcs2_Text = bcs2_5.Text;
            DoMeasurement = Operators.CompareString(Textbox_Text, "", false) != 0;
            Textbox_Text = DirectoryPath.Text + @"\" + Textbox_Text;
            if ( DoMeasurement )
            {
                MeasureStandard( Textbox_Text, ComboBox_SelectedIndex, ecs1_Text, ecs2_Text, ecs3_Text, ecs4_Text, bcs1_Text, bcs2_Text, pcs1_Text, pcs2_Text, pcs3_Text, pcs4_Text );
            }

            Textbox_Text = TextBox6.Text;
            ComboBox_SelectedIndex = ComboBox6.SelectedIndex;
            ecs1_Text = ecs1_6.Text;
            ecs2_Text = ecs2_6.Text;
            ecs3_Text = ecs3_6.Text;
            ecs4_Text = ecs4_6.Text;
            pcs1_Text = pcs1_6.Text;
            pcs2_Text = pcs2_6.Text;
            pcs3_Text = pcs3_6.Text;
            pcs4_Text = pcs4_6.Text;
            bcs1_Text = bcs1_6.Text;
            bcs2_Text = bcs2_6.Text;
            DoMeasurement = Operators.CompareString(Textbox_Text, "", false) != 0;
            Textbox_Text = DirectoryPath.Text + @"\" + Textbox_Text;
            if ( DoMeasurement )
            {
                MeasureStandard( Textbox_Text, ComboBox_SelectedIndex, ecs1_Text, ecs2_Text, ecs3_Text, ecs4_Text, bcs1_Text, bcs2_Text, pcs1_Text, pcs2_Text, pcs3_Text, pcs4_Text );
            }

            Textbox_Text = TextBox7.Text;
            ComboBox_SelectedIndex = ComboBox7.SelectedIndex;
            ecs1_Text = ecs1_7.Text;
            ecs2_Text = ecs2_7.Text;
            ecs3_Text = ecs3_7.Text;
            ecs4_Text = ecs4_7.Text;
            pcs1_Text = pcs1_7.Text;
            pcs2_Text = pcs2_7.Text;
            pcs3_Text = pcs3_7.Text;
            pcs4_Text = pcs4_7.Text;
            bcs1_Text = bcs1_7.Text;
            bcs2_Text = bcs2_7.Text;
            DoMeasurement = Operators.CompareString(Textbox_Text, "", false) != 0;
            Textbox_Text = DirectoryPath.Text + @"\" + Textbox_Text;
            if ( DoMeasurement )
            {
                MeasureStandard( Textbox_Text, ComboBox_SelectedIndex, ecs1_Text, ecs2_Text, ecs3_Text, ecs4_Text, bcs1_Text, bcs2_Text, pcs1_Text, pcs2_Text, pcs3_Text, pcs4_Text );
            }

            Textbox_Text = TextBox8.Text;
            ComboBox_SelectedIndex = ComboBox8.SelectedIndex;
            ecs1_Text = ecs1_8.Text;
            ecs2_Text = ecs2_8.Text;
            ecs3_Text = ecs3_8.Text;
            ecs4_Text = ecs4_8.Text;
            pcs1_Text = pcs1_8.Text;
            pcs2_Text = pcs2_8.Text;
            pcs3_Text = pcs3_8.Text;
            pcs4_Text = pcs4_8.Text;
            bcs1_Text = bcs1_8.Text;
            bcs2_Text = bcs2_8.Text;
            DoMeasurement = Operators.CompareString(Textbox_Text, "", false) != 0;
            Textbox_Text = DirectoryPath.Text + @"\" + Textbox_Text;
            if ( DoMeasurement )
            {
                MeasureStandard( Textbox_Text, ComboBox_SelectedIndex, ecs1_Text, ecs2_Text, ecs3_Text, ecs4_Text, bcs1_Text, bcs2_Text, pcs1_Text, pcs2_Text, pcs3_Text, pcs4_Text );
            }

            Textbox_Text = TextBox9.Text;
            ComboBox_SelectedIndex = ComboBox9.SelectedIndex;
            ecs1_Text = ecs1_9.Text;
            ecs2_Text = ecs2_9.Text;
            ecs3_Text = ecs3_9.Text;
            ecs4_Text = ecs4_9.Text;
            pcs1_Text = pcs1_9.Text;
            pcs2_Text = pcs2_9.Text;
            pcs3_Text = pcs3_9.Text;
            pcs4_Text = pcs4_9.Text;
            bcs1_Text = bcs1_9.Text;
            bcs2_Text = bcs2_9.Text;
            DoMeasurement = Operators.CompareString(Textbox_Text, "", false) != 0;
            Textbox_Text = DirectoryPath.Text + @"\" + Textbox_Text;
            if ( DoMeasurement )
            {
                MeasureStandard( Textbox_Text, ComboBox_SelectedIndex, ecs1_Text, ecs2_Text, ecs3_Text, ecs4_Text, bcs1_Text, bcs2_Text, pcs1_Text, pcs2_Text, pcs3_Text, pcs4_Text );
            }

            Textbox_Text = TextBox10.Text;
            ComboBox_SelectedIndex = ComboBox10.SelectedIndex;
            ecs1_Text = ecs1_10.Text;
            ecs2_Text = ecs2_10.Text;
            ecs3_Text = ecs3_10.Text;
            ecs4_Text = ecs4_10.Text;
            pcs1_Text = pcs1_10.Text;
            pcs2_Text = pcs2_10.Text;
            pcs3_Text = pcs3_10.Text;
            pcs4_Text = pcs4_10.Text;
            bcs1_Text = bcs1_10.Text;
            bcs2_Text = bcs2_10.Text;
            DoMeasurement = Operators.CompareString(Textbox_Text, "", false) != 0;
            Textbox_Text = DirectoryPath.Text + @"\" + Textbox_Text;
            if ( DoMeasurement )
            {
                MeasureStandard( Textbox_Text, ComboBox_SelectedIndex, ecs1_Text, ecs2_Text, ecs3_Text, ecs4_Text, bcs1_Text, bcs2_Text, pcs1_Text, pcs2_Text, pcs3_Text, pcs4_Text );
            }

            Textbox_Text = TextBox11.Text;
            ComboBox_SelectedIndex = ComboBox11.SelectedIndex;
            ecs1_Text = ecs1_11.Text;
            ecs2_Text = ecs2_11.Text;
            ecs3_Text = ecs3_11.Text;
            ecs4_Text = ecs4_11.Text;
            pcs1_Text = pcs1_11.Text;
            pcs2_Text = pcs2_11.Text;
            pcs3_Text = pcs3_11.Text;
            pcs4_Text = pcs4_11.Text;
            bcs1_Text = bcs1_11.Text;
            bcs2_Text = bcs2_11.Text;
            DoMeasurement = Operators.CompareString(Textbox_Text, "", false) != 0;
            Textbox_Text = DirectoryPath.Text + @"\" + Textbox_Text;
            if ( DoMeasurement )
            {
                MeasureStandard( Textbox_Text, ComboBox_SelectedIndex, ecs1_Text, ecs2_Text, ecs3_Text, ecs4_Text, bcs1_Text, bcs2_Text, pcs1_Text, pcs2_Text, pcs3_Text, pcs4_Text );
            }

            Textbox_Text = TextBox12.Text;
            ComboBox_SelectedIndex = ComboBox12.SelectedIndex;
            ecs1_Text = ecs1_12.Text;
            ecs2_Text = ecs2_12.Text;
            ecs3_Text = ecs3_12.Text;
            ecs4_Text = ecs4_12.Text;
            pcs1_Text = pcs1_12.Text;
            pcs2_Text = pcs2_12.Text;
            pcs3_Text = pcs3_12.Text;
            pcs4_Text = pcs4_12.Text;
            bcs1_Text = bcs1_12.Text;
            bcs2_Text = bcs2_12.Text;
            DoMeasurement = Operators.CompareString(Textbox_Text, "", false) != 0;
            Textbox_Text = DirectoryPath.Text + @"\" + Textbox_Text;
            if ( DoMeasurement )
            {
                MeasureStandard( Textbox_Text, ComboBox_SelectedIndex, ecs1_Text, ecs2_Text, ecs3_Text, ecs4_Text, bcs1_Text, bcs2_Text, pcs1_Text, pcs2_Text, pcs3_Text, pcs4_Text );
            }

            Textbox_Text = TextBox13.Text;
            ComboBox_SelectedIndex = ComboBox13.SelectedIndex;
            ecs1_Text = ecs1_13.Text;
            ecs2_Text = ecs2_13.Text;
            ecs3_Text = ecs3_13.Text;
            ecs4_Text = ecs4_13.Text;
            pcs1_Text = pcs1_13.Text;
            pcs2_Text = pcs2_13.Text;
            pcs3_Text = pcs3_13.Text;
            pcs4_Text = pcs4_13.Text;
            bcs1_Text = bcs1_13.Text;
            bcs2_Text = bcs2_13.Text;
            DoMeasurement = Operators.CompareString(Textbox_Text, "", false) != 0;
            Textbox_Text = DirectoryPath.Text + @"\" + Textbox_Text;
            if ( DoMeasurement )
            {
                MeasureStandard( Textbox_Text, ComboBox_SelectedIndex, ecs1_Text, ecs2_Text, ecs3_Text, ecs4_Text, bcs1_Text, bcs2_Text, pcs1_Text, pcs2_Text, pcs3_Text, pcs4_Text );
            }

            // Slot 14 is the last slot. Its directory-prefixed name stays in Textbox_Text and
            // decides the extension check below.
            Textbox_Text = TextBox14.Text;
            ComboBox_SelectedIndex = ComboBox14.SelectedIndex;
            ecs1_Text = ecs1_14.Text;
            ecs2_Text = ecs2_14.Text;
            ecs3_Text = ecs3_14.Text;
            ecs4_Text = ecs4_14.Text;
            pcs1_Text = pcs1_14.Text;
            pcs2_Text = pcs2_14.Text;
            pcs3_Text = pcs3_14.Text;
            pcs4_Text = pcs4_14.Text;
            bcs1_Text = bcs1_14.Text;
            bcs2_Text = bcs2_14.Text;
            DoMeasurement = Operators.CompareString(Textbox_Text, "", false) != 0;
            Textbox_Text = DirectoryPath.Text + @"\" + Textbox_Text;
            if ( DoMeasurement )
            {
                MeasureStandard( Textbox_Text, ComboBox_SelectedIndex, ecs1_Text, ecs2_Text, ecs3_Text, ecs4_Text, bcs1_Text, bcs2_Text, pcs1_Text, pcs2_Text, pcs3_Text, pcs4_Text );
            }
            // Only slot 14's file name is examined. Example: "C:\data\dut.S2P" gives ".s2p" after
            // ToLower. When TextBox14 is empty the text ends in a backslash, GetExtension returns
            // an empty string, and InStr finds nothing.
            string FileExtension = System.IO.Path.GetExtension( Textbox_Text ).ToLower();

            // Hack for bin:
            Strings.InStr( FileExtension, "_binary" );

            // If what we're doing is deembedding a 2 port, record the ECal module and analyzer identity
            if ( Strings.InStr( FileExtension, ".s2p" ) > 0 )
            {
                // Textbox_Text is reused here to hold the menu file path in DirectoryPath. When
                // the second-slot menu item is checked, the name with the _2 suffix is used
                // instead.
                Textbox_Text = DirectoryPath.Text + @"\PELSALIO_Auto_Menu.txt";
                if ( SaveOldFileInSecondMenuSlotToolStripMenuItem.Checked )
                    Textbox_Text = DirectoryPath.Text + @"\PELSALIO_Auto_Menu_2.txt";
                // All the remaining steps, including the PNAUtility connection and the E-CALSN.txt
                // write, are inside this check, so without the menu file no identity is recorded.
                if ( My.MyProject.Computer.FileSystem.FileExists( Textbox_Text ) ) // No menu file, so lets not worry about it!
                {
                    // InpLine layout: index 0 holds the directory; 3 to 22 hold the name and
                    // option pairs for slots 1 to 10; 23 to 32 and 33 to 42 hold their quoted ecs1
                    // and ecs2; 47 to 62 hold four entries each for slots 11 to 14. Indexes 1, 2,
                    // 43 to 46, 63 and 64 keep the fill value.
                    var InpLine = new string[65]; // What's currently in
                    string ResidualFileName;
                    string D2patOption = "";
                    var Resource1 = new System.IO.StreamReader( Textbox_Text );
                    int Nc;
                    int i;
                    // Sets all 65 entries, 0 to 64, to a single space so that no position is left
                    // null.
                    for ( Nc = 0; Nc <= 64; Nc++ )
                        InpLine[Nc] = " ";
                    InpLine[0] = DirectoryPath.Text;
                    // Covers slots 1 to 10. The switch loads each slot's raw file name, without
                    // the directory, along with its combo box SelectedText and its ecs1 and ecs2
                    // text, into the reused locals.
                    for ( i = 1; i <= 10; i++ )
                    {
                        switch ( i )
                        {
                            case 1:
                                {
                                    Textbox_Text = TextBox1.Text;
                                    D2patOption = ComboBox1.SelectedText;
                                    ecs1_Text = ecs1_1.Text;
                                    ecs2_Text = ecs2_1.Text;
                                    break;
                                }

                            case 2:
                                {
                                    Textbox_Text = TextBox2.Text;
                                    D2patOption = ComboBox2.SelectedText;
                                    ecs1_Text = ecs1_2.Text;
                                    ecs2_Text = ecs2_2.Text;
                                    break;
                                }

                            case 3:
                                {
                                    Textbox_Text = TextBox3.Text;
                                    D2patOption = ComboBox3.SelectedText;
                                    ecs1_Text = ecs1_3.Text;
                                    ecs2_Text = ecs2_3.Text;
                                    break;
                                }

                            case 4:
                                {
                                    Textbox_Text = TextBox4.Text;
                                    D2patOption = ComboBox4.SelectedText;
                                    ecs1_Text = ecs1_4.Text;
                                    ecs2_Text = ecs2_4.Text;
                                    break;
                                }

                            case 5:
                                {
                                    Textbox_Text = TextBox5.Text;
                                    D2patOption = ComboBox5.SelectedText;
                                    ecs1_Text = ecs1_5.Text;
                                    ecs2_Text = ecs2_5.Text;
                                    break;
                                }

                            case 6:
                                {
                                    Textbox_Text = TextBox6.Text;
                                    D2patOption = ComboBox6.SelectedText;
                                    ecs1_Text = ecs1_6.Text;
                                    ecs2_Text = ecs2_6.Text;
                                    break;
                                }

                            case 7:
                                {
                                    Textbox_Text = TextBox7.Text;
                                    D2patOption = ComboBox7.SelectedText;
                                    ecs1_Text = ecs1_7.Text;
                                    ecs2_Text = ecs2_7.Text;
                                    break;
                                }

                            case 8:
                                {
                                    Textbox_Text = TextBox8.Text;
                                    D2patOption = ComboBox8.SelectedText;
                                    ecs1_Text = ecs1_8.Text;
                                    ecs2_Text = ecs2_8.Text;
                                    break;
                                }

                            case 9:
                                {
                                    Textbox_Text = TextBox9.Text;
                                    D2patOption = ComboBox9.SelectedText;
                                    ecs1_Text = ecs1_9.Text;
                                    ecs2_Text = ecs2_9.Text;
                                    break;
                                }

                            case 10:
                                {
                                    Textbox_Text = TextBox10.Text;
                                    D2patOption = ComboBox10.SelectedText;
                                    ecs1_Text = ecs1_10.Text;
                                    ecs2_Text = ecs2_10.Text;
                                    break;
                                }
                        }

                        // Worked indexes: slot 1 goes to 3 and 4, slot 2 to 5 and 6, and slot 10
                        // to 21 and 22. ecs1 for slot i lands at 22+i and ecs2 at 32+i, so slot 10
                        // uses 32 and 42.
                        InpLine[3 + 2 * (i - 1)] = Textbox_Text;
                        // The option text is trimmed here. The slot 11 to 14 block below stores it
                        // as read.
                        InpLine[4 + 2 * (i - 1)] = D2patOption.Trim();
                        // A char plus a string concatenates as text, so a value X is stored as one
                        // double-quote character, then X, then two double-quote characters. An
                        // empty ecs box gives three quote characters.
                        InpLine[23 + (i - 1)] = '\u0022' + ecs1_Text + "\"\"";
                        InpLine[33 + (i - 1)] = '\u0022' + ecs2_Text + "\"\"";
                    }

                    // Now, if there are extra values, those are cal set choice
                    if ( Information.IsNothing( InpLine[47] ) == false )
                    {
                        // Slots 11 to 14 each take four consecutive entries starting at 47 +
                        // 4*(i-1): slot 11 uses 47 to 50, slot 12 uses 51 to 54, slot 13 uses 55
                        // to 58 and slot 14 uses 59 to 62.
                        for ( i = 1; i <= 4; i++ )
                        {
                            // The loop counter 1 to 4 maps to slots 11 to 14. The file name again
                            // comes straight from the text box, without the directory.
                            switch ( i )
                            {
                                case 1:
                                    {
                                        Textbox_Text = TextBox11.Text;
                                        D2patOption = ComboBox11.SelectedText;
                                        ecs1_Text = ecs1_11.Text;
                                        ecs2_Text = ecs2_11.Text;
                                        break;
                                    }

                                case 2:
                                    {
                                        Textbox_Text = TextBox12.Text;
                                        D2patOption = ComboBox12.SelectedText;
                                        ecs1_Text = ecs1_12.Text;
                                        ecs2_Text = ecs2_12.Text;
                                        break;
                                    }

                                case 3:
                                    {
                                        Textbox_Text = TextBox13.Text;
                                        D2patOption = ComboBox13.SelectedText;
                                        ecs1_Text = ecs1_13.Text;
                                        ecs2_Text = ecs2_13.Text;
                                        break;
                                    }

                                case 4:
                                    {
                                        Textbox_Text = TextBox14.Text;
                                        D2patOption = ComboBox14.SelectedText;
                                        ecs1_Text = ecs1_14.Text;
                                        ecs2_Text = ecs2_14.Text;
                                        break;
                                    }
                            }

                            InpLine[47 + 4 * (i - 1)] = Textbox_Text;
                            InpLine[48 + 4 * (i - 1)] = D2patOption;
                            // Same quoting as the first block: one quote character before the
                            // value and two after.
                            InpLine[49 + 4 * (i - 1)] = '\u0022' + ecs1_Text + "\"\"";
                            InpLine[50 + 4 * (i - 1)] = '\u0022' + ecs2_Text + "\"\"";
                        }
                    }

                    // The PELSALIO1Save text is passed as the residual file name only when
                    // CToolStripMenuItem is checked. Otherwise an empty string is passed.
                    ResidualFileName = PELSALIO1Save.Text;
                    if ( !CToolStripMenuItem.Checked )
                        ResidualFileName = "";
                    // The connection settings come straight from the form: the communications
                    // medium index, the GPIB address and averages text, the correction flag, the
                    // correction combo index plus one (index 0 is passed as 1), the debug flags
                    // captured at the start, and the ECal module type index.
                    PNAUtility.PNAUtility Util = new PNAUtility.PNAUtility( CommunicationsMedia.SelectedIndex, GPIBAddress.Text, GPIBAverages.Text, CorrectionONToolStripMenuItem2.Checked, CorrectionONToolStripComboBox.SelectedIndex + 1, myDebugOn, ResidualFileName, ECalModuleTypeComboBox.SelectedIndex, "-1", myDebugECalOn );
                    string TempS;
                    string IDN1;
                    TempS = ""; // Do an ECal dump to a blank string
                    // TempS starts empty and is filled through ref by ECalSet. Whatever it holds
                    // after the call becomes the second line of the file.
                    Util.ECalSet( "A,1", ref TempS );
                    // The analyzer identity string returned here becomes the third line of the
                    // file.
                    IDN1 = Util.GetPNA_IDN();
                    // The StreamWriter path constructor creates E-CALSN.txt in DirectoryPath, or
                    // overwrites it, so the file holds only the latest run. It gets four lines: a
                    // fixed header, the ECal text, the identity string and a fixed trailer.
                    var Resource2 = new System.IO.StreamWriter( DirectoryPath.Text + @"\E-CALSN.txt" );
                    Resource2.WriteLine( "E-cal data" );
                    Resource2.WriteLine( TempS );
                    Resource2.WriteLine( IDN1 );
                    Resource2.WriteLine( "E-cal unit" );
                    // Close flushes the buffered lines to disk and releases the file.
                    Resource2.Close();
                }
            }

            // The form is enabled and redrawn here, before the bias reset below, whether or not
            // any slot was measured.
            Enabled = true;
            RefreshScreen();

            // Reset Biases INDEPENDENT of MEASUREIT:
            if ( !Information.IsNothing( RTdispForm ) & !Information.IsNothing( myU2722A ) )
            {
                // Runs only when both RTdispForm and myU2722A are set, whatever happened to the
                // slots above.
                GotoSafeBiasState();
            }

            // The final status is set after every run, even one where all fourteen names were
            // empty and nothing was measured.
            SetStatusText("Done.");
        }

        /// <summary>
        /// Sets the tooltip to the directory text so the full path can be read on hover even when
        /// it is longer than the box, and redraws on every change of that text.
        /// </summary>
        private void DirectoryPath_TextChanged(object sender, EventArgs e)
        {
            ToolTip1.SetToolTip(DirectoryPath, DirectoryPath.Text);
            RefreshScreen();
        }

        /// <summary>
        /// Sets the connection and naming fields in one call. Every parameter has a default, so
        /// SetOptions() with no arguments gives GPIB address "16", averages "1", correction off
        /// with combo index 0, and names Device0 to Device3. The screen is refreshed afterwards.
        /// Setting the correction combo index throws if that index is outside its items.
        /// </summary>
        private void SetOptions(string GPIBAddress_Text = "16", string GPIBAverages_Text = "1", bool CorrectionON_Checked = false, int CorrectionON_SelectedIndex = 0, string PMName1_Text = "Device0", string PMName2_Text = "Device1", string PMName3_Text = "Device2", string PMName4_Text = "Device3")
        {

            GPIBAddress.Text = GPIBAddress_Text;
            GPIBAverages.Text = GPIBAverages_Text;
            CorrectionONToolStripMenuItem2.Checked = CorrectionON_Checked;
            CorrectionONToolStripComboBox.SelectedIndex = CorrectionON_SelectedIndex;
            PMName1.Text = PMName1_Text;
            PMName2.Text = PMName2_Text;
            PMName3.Text = PMName3_Text;
            PMName4.Text = PMName4_Text;
            RefreshScreen();
        }
    }
}
