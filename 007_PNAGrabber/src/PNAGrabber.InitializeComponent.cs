/*
 * Declares the main form's controls as properties and builds them in code: InitializeComponent
 * creates each control, fills the combo lists, tags, defaults and menus, then lays out the menu,
 * status bar and six tabs with the SetupGrid and Row helpers. Event wiring lives in the property
 * setters rather than in InitializeComponent, so merely assigning a new control to such a property
 * hooks its handler. Fourteen measurement slots recur throughout: each has a row on the
 * measurement tab and a row on the E-Cal, power and bias grids, built by walking parallel arrays
 * indexed by slot.
 */
using System;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace PNAGrabber
{
    public partial class PNAGrabber : System.Windows.Forms.Form
    {
        /// <summary>
        /// Plain property: the getter returns the backing field and the setter only stores it; the
        /// Synchronized attribute makes the setter take the form instance's own lock, so setters on
        /// two threads run one after the other, while the getter takes no lock.
        /// </summary>
        internal virtual StatusStrip StatusStrip1 { get => _StatusStrip1; [MethodImpl(MethodImplOptions.Synchronized)] set => _StatusStrip1 = value; }

        /// <summary>
        /// Becomes the form's MainMenuStrip at the end of InitializeComponent and holds the File,
        /// Options and Help menus in that order.
        /// </summary>
        internal virtual MenuStrip MenuStrip1 { get => _MenuStrip1; [MethodImpl(MethodImplOptions.Synchronized)] set => _MenuStrip1 = value; }

        internal virtual ToolStripMenuItem FileToolStripMenuItem { get => _FileToolStripMenuItem; [MethodImpl(MethodImplOptions.Synchronized)] set => _FileToolStripMenuItem = value; }

        /// <summary>
        /// Setter pattern used for every control that has a handler: unhook the handler from the
        /// old control, store the new one, hook it on the new one, so replacing the control moves
        /// the subscription and assigning null leaves no control subscribed.
        /// </summary>
        internal virtual ToolStripMenuItem NewToolStripMenuItem { get => _NewToolStripMenuItem; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                // A fresh delegate to the same method on the same form compares equal to the one
                // added earlier, which is why the -= on the next line can remove it.
                EventHandler handler = this.StartNewMenu1;
                // The null check lets the first assignment, and any later assignment of null, pass
                // without touching a control.
                if (_NewToolStripMenuItem != null) _NewToolStripMenuItem.Click -= handler;
                _NewToolStripMenuItem = value;
                // Without this re-hook a replaced menu item would still show but do nothing when
                // clicked.
                if (_NewToolStripMenuItem != null) _NewToolStripMenuItem.Click += handler;
            }
        }

        /// <summary>
        /// Open, Save, Save As, Exit, Contents and About follow the same pattern, each bound to its
        /// own Click handler.
        /// </summary>
        internal virtual ToolStripMenuItem OpenToolStripMenuItem { get => _OpenToolStripMenuItem; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.OpenToolStripMenuItem_Click;
                if (_OpenToolStripMenuItem != null) _OpenToolStripMenuItem.Click -= handler;
                _OpenToolStripMenuItem = value;
                if (_OpenToolStripMenuItem != null) _OpenToolStripMenuItem.Click += handler;
            }
        }

        /// <summary>
        /// Separators carry no handler, so they use the plain property form; in the File menu this
        /// one splits Open from Save and toolStripSeparator1 splits Save As from Exit.
        /// </summary>
        internal virtual ToolStripSeparator toolStripSeparator { get => _toolStripSeparator; [MethodImpl(MethodImplOptions.Synchronized)] set => _toolStripSeparator = value; }

        internal virtual ToolStripMenuItem SaveToolStripMenuItem { get => _SaveToolStripMenuItem; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.SaveToolStripMenuItem_Click;
                if (_SaveToolStripMenuItem != null) _SaveToolStripMenuItem.Click -= handler;
                _SaveToolStripMenuItem = value;
                if (_SaveToolStripMenuItem != null) _SaveToolStripMenuItem.Click += handler;
            }
        }

        internal virtual ToolStripMenuItem SaveAsToolStripMenuItem { get => _SaveAsToolStripMenuItem; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.SaveAsToolStripMenuItem_Click;
                if (_SaveAsToolStripMenuItem != null) _SaveAsToolStripMenuItem.Click -= handler;
                _SaveAsToolStripMenuItem = value;
                if (_SaveAsToolStripMenuItem != null) _SaveAsToolStripMenuItem.Click += handler;
            }
        }

        internal virtual ToolStripSeparator toolStripSeparator1 { get => _toolStripSeparator1; [MethodImpl(MethodImplOptions.Synchronized)] set => _toolStripSeparator1 = value; }

        internal virtual ToolStripMenuItem ExitToolStripMenuItem { get => _ExitToolStripMenuItem; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.ExitToolStripMenuItem_Click;
                if (_ExitToolStripMenuItem != null) _ExitToolStripMenuItem.Click -= handler;
                _ExitToolStripMenuItem = value;
                if (_ExitToolStripMenuItem != null) _ExitToolStripMenuItem.Click += handler;
            }
        }

        /// <summary>
        /// Help lists Contents, ADS example files, a separator and About, in that order.
        /// </summary>
        internal virtual ToolStripMenuItem HelpToolStripMenuItem { get => _HelpToolStripMenuItem; [MethodImpl(MethodImplOptions.Synchronized)] set => _HelpToolStripMenuItem = value; }

        internal virtual ToolStripMenuItem ContentsToolStripMenuItem { get => _ContentsToolStripMenuItem; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.ContentsToolStripMenuItem_Click;
                if (_ContentsToolStripMenuItem != null) _ContentsToolStripMenuItem.Click -= handler;
                _ContentsToolStripMenuItem = value;
                if (_ContentsToolStripMenuItem != null) _ContentsToolStripMenuItem.Click += handler;
            }
        }

        internal virtual ToolStripSeparator toolStripSeparator5 { get => _toolStripSeparator5; [MethodImpl(MethodImplOptions.Synchronized)] set => _toolStripSeparator5 = value; }

        internal virtual ToolStripMenuItem AboutToolStripMenuItem { get => _AboutToolStripMenuItem; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.AboutToolStripMenuItem_Click;
                if (_AboutToolStripMenuItem != null) _AboutToolStripMenuItem.Click -= handler;
                _AboutToolStripMenuItem = value;
                if (_AboutToolStripMenuItem != null) _AboutToolStripMenuItem.Click += handler;
            }
        }

        /// <summary>
        /// Created once in InitializeComponent and reused for every folder pick, so each use starts
        /// from whatever SelectedPath the previous one left.
        /// </summary>
        internal virtual FolderBrowserDialog FolderBrowserDialog1 { get => _FolderBrowserDialog1; [MethodImpl(MethodImplOptions.Synchronized)] set => _FolderBrowserDialog1 = value; }

        /// <summary>
        /// A single shared dialog: CorrectionTermsFile_Click overwrites its Title, Filter and
        /// FileName before each ShowDialog, so any other use must set all three itself rather than
        /// rely on what an earlier use left behind.
        /// </summary>
        internal virtual OpenFileDialog OpenFileDialog1 { get => _OpenFileDialog1; [MethodImpl(MethodImplOptions.Synchronized)] set => _OpenFileDialog1 = value; }

        internal virtual SaveFileDialog SaveFileDialog1 { get => _SaveFileDialog1; [MethodImpl(MethodImplOptions.Synchronized)] set => _SaveFileDialog1 = value; }

        /// <summary>
        /// Options gathers the GPIB, power meter, E-Cal, port mapping, source control, bias supply,
        /// normalization, correction and NVNA entries; their top-level order comes from a single
        /// AddRange in InitializeComponent.
        /// </summary>
        internal virtual ToolStripMenuItem OptionsToolStripMenuItem { get => _OptionsToolStripMenuItem; [MethodImpl(MethodImplOptions.Synchronized)] set => _OptionsToolStripMenuItem = value; }

        /// <summary>
        /// Its submenu holds the communications media combo (GPIB address or VISA resource string),
        /// the address, averages, timeout and IF bandwidth entries, the PNA/PNA-X combo and the
        /// debug mode item.
        /// </summary>
        internal virtual ToolStripMenuItem GPIBSettingsToolStripMenuItem { get => _GPIBSettingsToolStripMenuItem; [MethodImpl(MethodImplOptions.Synchronized)] set => _GPIBSettingsToolStripMenuItem = value; }

        internal virtual ToolStripMenuItem GPIBAddressToolStripMenuItem { get => _GPIBAddressToolStripMenuItem; [MethodImpl(MethodImplOptions.Synchronized)] set => _GPIBAddressToolStripMenuItem = value; }

        /// <summary>
        /// GPIBAddress starts at "16" and, like the slot file-name boxes, raises Names_Changed on
        /// every TextChanged; because InitializeComponent assigns the control before it sets that
        /// default text, Names_Changed already runs once during construction.
        /// </summary>
        internal virtual ToolStripTextBox GPIBAddress { get => _GPIBAddress; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Names_Changed;
                if (_GPIBAddress != null) _GPIBAddress.TextChanged -= handler;
                _GPIBAddress = value;
                if (_GPIBAddress != null) _GPIBAddress.TextChanged += handler;
            }
        }

        internal virtual ToolStripMenuItem NumberOfAveragesToolStripMenuItem { get => _NumberOfAveragesToolStripMenuItem; [MethodImpl(MethodImplOptions.Synchronized)] set => _NumberOfAveragesToolStripMenuItem = value; }

        /// <summary>
        /// Has no handler and starts at "1". SavePELSALIOData takes an averages string of this
        /// kind: "4" sets the average count to 4 and turns averaging on, while "1", "0" or text
        /// that will not parse turns averaging off.
        /// </summary>
        internal virtual ToolStripTextBox GPIBAverages { get => _GPIBAverages; [MethodImpl(MethodImplOptions.Synchronized)] set => _GPIBAverages = value; }

        /// <summary>
        /// Starts as "Ready"; SetStatusText replaces the text and posts through BeginInvoke when it
        /// is called off the UI thread, so a worker can report progress without touching the label
        /// itself.
        /// </summary>
        internal virtual ToolStripStatusLabel ToolStripStatusLabel1 { get => _ToolStripStatusLabel1; [MethodImpl(MethodImplOptions.Synchronized)] set => _ToolStripStatusLabel1 = value; }

        /// <summary>
        /// A check-on-click option tagged "MenuItem"; no handler is wired here, so its state
        /// matters only where code reads Checked.
        /// </summary>
        internal virtual ToolStripMenuItem SaveOldFileInSecondMenuSlotToolStripMenuItem { get => _SaveOldFileInSecondMenuSlotToolStripMenuItem; [MethodImpl(MethodImplOptions.Synchronized)] set => _SaveOldFileInSecondMenuSlotToolStripMenuItem = value; }

        /// <summary>
        /// Created inside the components container rather than added to Controls, so the container,
        /// not the form's control tree, is what holds it.
        /// </summary>
        internal virtual ToolTip ToolTip1 { get => _ToolTip1; [MethodImpl(MethodImplOptions.Synchronized)] set => _ToolTip1 = value; }

        /// <summary>
        /// Fills the space between the menu and the status bar because the form adds it first:
        /// WinForms docks the last-added controls first, so MenuStrip1 takes the top, StatusStrip1
        /// the bottom, and this Fill control gets the rest. Adding it last would let it spread
        /// under both strips.
        /// </summary>
        internal virtual TabControl TabControl1 { get => _TabControl1; [MethodImpl(MethodImplOptions.Synchronized)] set => _TabControl1 = value; }

        /// <summary>
        /// The tab adds its grid, then the button row docked Bottom, then GroupBox1 docked Top; by
        /// the same reverse docking order, the data-directory box and the button row claim their
        /// edges before the grid fills the middle.
        /// </summary>
        internal virtual TabPage PNA_Measurements_Tab { get => _PNA_Measurements_Tab; [MethodImpl(MethodImplOptions.Synchronized)] set => _PNA_Measurements_Tab = value; }

        /// <summary>
        /// SetupGrid gives it five columns: slot check box, file name, browse button, measurement
        /// type and measure button. Row 0 holds the headers, with Label1 in column 1 and Label2 in
        /// column 3, so slot n sits in row n.
        /// </summary>
        internal virtual TableLayoutPanel TableLayoutPanel1 { get => _TableLayoutPanel1; [MethodImpl(MethodImplOptions.Synchronized)] set => _TableLayoutPanel1 = value; }

        /// <summary>
        /// ButtonM1 to ButtonM14 all share Button15_Click; the one thing setting them apart is
        /// their Tag, the slot number "1" to "14" set in InitializeComponent, beside the Text
        /// "Measure n".
        /// </summary>
        internal virtual Button ButtonM1 { get => _ButtonM1; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Button15_Click;
                if (_ButtonM1 != null) _ButtonM1.Click -= handler;
                _ButtonM1 = value;
                if (_ButtonM1 != null) _ButtonM1.Click += handler;
            }
        }

        internal virtual Label Label2 { get => _Label2; [MethodImpl(MethodImplOptions.Synchronized)] set => _Label2 = value; }

        /// <summary>
        /// CheckBox1 to CheckBox14 show slot numbers 1 to 14 in column 0 and are disabled in
        /// InitializeComponent, so the user cannot tick them; they have no handler, so their
        /// Checked state changes only from code.
        /// </summary>
        internal virtual CheckBox CheckBox1 { get => _CheckBox1; [MethodImpl(MethodImplOptions.Synchronized)] set => _CheckBox1 = value; }

        internal virtual CheckBox CheckBox2 { get => _CheckBox2; [MethodImpl(MethodImplOptions.Synchronized)] set => _CheckBox2 = value; }

        internal virtual CheckBox CheckBox3 { get => _CheckBox3; [MethodImpl(MethodImplOptions.Synchronized)] set => _CheckBox3 = value; }

        internal virtual CheckBox CheckBox4 { get => _CheckBox4; [MethodImpl(MethodImplOptions.Synchronized)] set => _CheckBox4 = value; }

        internal virtual CheckBox CheckBox5 { get => _CheckBox5; [MethodImpl(MethodImplOptions.Synchronized)] set => _CheckBox5 = value; }

        internal virtual CheckBox CheckBox6 { get => _CheckBox6; [MethodImpl(MethodImplOptions.Synchronized)] set => _CheckBox6 = value; }

        internal virtual CheckBox CheckBox7 { get => _CheckBox7; [MethodImpl(MethodImplOptions.Synchronized)] set => _CheckBox7 = value; }

        internal virtual CheckBox CheckBox8 { get => _CheckBox8; [MethodImpl(MethodImplOptions.Synchronized)] set => _CheckBox8 = value; }

        internal virtual CheckBox CheckBox9 { get => _CheckBox9; [MethodImpl(MethodImplOptions.Synchronized)] set => _CheckBox9 = value; }

        internal virtual CheckBox CheckBox10 { get => _CheckBox10; [MethodImpl(MethodImplOptions.Synchronized)] set => _CheckBox10 = value; }

        internal virtual CheckBox CheckBox11 { get => _CheckBox11; [MethodImpl(MethodImplOptions.Synchronized)] set => _CheckBox11 = value; }

        internal virtual CheckBox CheckBox12 { get => _CheckBox12; [MethodImpl(MethodImplOptions.Synchronized)] set => _CheckBox12 = value; }

        internal virtual CheckBox CheckBox13 { get => _CheckBox13; [MethodImpl(MethodImplOptions.Synchronized)] set => _CheckBox13 = value; }

        internal virtual CheckBox CheckBox14 { get => _CheckBox14; [MethodImpl(MethodImplOptions.Synchronized)] set => _CheckBox14 = value; }

        /// <summary>
        /// TextBox1 to TextBox14 hold the slot file names (column 1, width 260) and share
        /// Names_Changed with GPIBAddress. TextChanged also fires when code assigns Text, so code
        /// that fills these boxes runs the handler once for each box whose text actually changes.
        /// </summary>
        internal virtual TextBox TextBox1 { get => _TextBox1; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Names_Changed;
                if (_TextBox1 != null) _TextBox1.TextChanged -= handler;
                _TextBox1 = value;
                if (_TextBox1 != null) _TextBox1.TextChanged += handler;
            }
        }

        internal virtual TextBox TextBox2 { get => _TextBox2; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Names_Changed;
                if (_TextBox2 != null) _TextBox2.TextChanged -= handler;
                _TextBox2 = value;
                if (_TextBox2 != null) _TextBox2.TextChanged += handler;
            }
        }

        internal virtual Label Label1 { get => _Label1; [MethodImpl(MethodImplOptions.Synchronized)] set => _Label1 = value; }

        internal virtual TextBox TextBox3 { get => _TextBox3; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Names_Changed;
                if (_TextBox3 != null) _TextBox3.TextChanged -= handler;
                _TextBox3 = value;
                if (_TextBox3 != null) _TextBox3.TextChanged += handler;
            }
        }

        internal virtual TextBox TextBox4 { get => _TextBox4; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Names_Changed;
                if (_TextBox4 != null) _TextBox4.TextChanged -= handler;
                _TextBox4 = value;
                if (_TextBox4 != null) _TextBox4.TextChanged += handler;
            }
        }

        internal virtual TextBox TextBox5 { get => _TextBox5; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Names_Changed;
                if (_TextBox5 != null) _TextBox5.TextChanged -= handler;
                _TextBox5 = value;
                if (_TextBox5 != null) _TextBox5.TextChanged += handler;
            }
        }

        internal virtual TextBox TextBox6 { get => _TextBox6; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Names_Changed;
                if (_TextBox6 != null) _TextBox6.TextChanged -= handler;
                _TextBox6 = value;
                if (_TextBox6 != null) _TextBox6.TextChanged += handler;
            }
        }

        internal virtual TextBox TextBox7 { get => _TextBox7; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Names_Changed;
                if (_TextBox7 != null) _TextBox7.TextChanged -= handler;
                _TextBox7 = value;
                if (_TextBox7 != null) _TextBox7.TextChanged += handler;
            }
        }

        internal virtual TextBox TextBox8 { get => _TextBox8; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Names_Changed;
                if (_TextBox8 != null) _TextBox8.TextChanged -= handler;
                _TextBox8 = value;
                if (_TextBox8 != null) _TextBox8.TextChanged += handler;
            }
        }

        internal virtual TextBox TextBox9 { get => _TextBox9; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Names_Changed;
                if (_TextBox9 != null) _TextBox9.TextChanged -= handler;
                _TextBox9 = value;
                if (_TextBox9 != null) _TextBox9.TextChanged += handler;
            }
        }

        internal virtual TextBox TextBox10 { get => _TextBox10; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Names_Changed;
                if (_TextBox10 != null) _TextBox10.TextChanged -= handler;
                _TextBox10 = value;
                if (_TextBox10 != null) _TextBox10.TextChanged += handler;
            }
        }

        internal virtual TextBox TextBox11 { get => _TextBox11; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Names_Changed;
                if (_TextBox11 != null) _TextBox11.TextChanged -= handler;
                _TextBox11 = value;
                if (_TextBox11 != null) _TextBox11.TextChanged += handler;
            }
        }

        internal virtual TextBox TextBox12 { get => _TextBox12; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Names_Changed;
                if (_TextBox12 != null) _TextBox12.TextChanged -= handler;
                _TextBox12 = value;
                if (_TextBox12 != null) _TextBox12.TextChanged += handler;
            }
        }

        internal virtual TextBox TextBox13 { get => _TextBox13; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Names_Changed;
                if (_TextBox13 != null) _TextBox13.TextChanged -= handler;
                _TextBox13 = value;
                if (_TextBox13 != null) _TextBox13.TextChanged += handler;
            }
        }

        internal virtual TextBox TextBox14 { get => _TextBox14; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Names_Changed;
                if (_TextBox14 != null) _TextBox14.TextChanged -= handler;
                _TextBox14 = value;
                if (_TextBox14 != null) _TextBox14.TextChanged += handler;
            }
        }

        /// <summary>
        /// ComboBox1 to ComboBox14 each take a slot's measurement type from the same seven items,
        /// from index 0 "All parameters at once" to 6 "Power meter on port 4", so index k + 2 is
        /// the power meter on port k (index 4 means port 2). The DropDownList style rules out free
        /// text, leaving SelectedIndex at -1 or 0 to 6.
        /// </summary>
        internal virtual ComboBox ComboBox1 { get => _ComboBox1; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                // All fourteen share ComboBox1_SelectedIndexChanged, and their Tag is "MenuItem"
                // rather than a slot number, so the sender argument is what marks which slot
                // changed; a SelectedIndex set from code raises the event as well.
                EventHandler handler = this.ComboBox1_SelectedIndexChanged;
                if (_ComboBox1 != null) _ComboBox1.SelectedIndexChanged -= handler;
                _ComboBox1 = value;
                if (_ComboBox1 != null) _ComboBox1.SelectedIndexChanged += handler;
            }
        }

        internal virtual ComboBox ComboBox2 { get => _ComboBox2; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.ComboBox1_SelectedIndexChanged;
                if (_ComboBox2 != null) _ComboBox2.SelectedIndexChanged -= handler;
                _ComboBox2 = value;
                if (_ComboBox2 != null) _ComboBox2.SelectedIndexChanged += handler;
            }
        }

        internal virtual ComboBox ComboBox3 { get => _ComboBox3; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.ComboBox1_SelectedIndexChanged;
                if (_ComboBox3 != null) _ComboBox3.SelectedIndexChanged -= handler;
                _ComboBox3 = value;
                if (_ComboBox3 != null) _ComboBox3.SelectedIndexChanged += handler;
            }
        }

        internal virtual ComboBox ComboBox4 { get => _ComboBox4; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.ComboBox1_SelectedIndexChanged;
                if (_ComboBox4 != null) _ComboBox4.SelectedIndexChanged -= handler;
                _ComboBox4 = value;
                if (_ComboBox4 != null) _ComboBox4.SelectedIndexChanged += handler;
            }
        }

        internal virtual ComboBox ComboBox5 { get => _ComboBox5; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.ComboBox1_SelectedIndexChanged;
                if (_ComboBox5 != null) _ComboBox5.SelectedIndexChanged -= handler;
                _ComboBox5 = value;
                if (_ComboBox5 != null) _ComboBox5.SelectedIndexChanged += handler;
            }
        }

        internal virtual ComboBox ComboBox6 { get => _ComboBox6; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.ComboBox1_SelectedIndexChanged;
                if (_ComboBox6 != null) _ComboBox6.SelectedIndexChanged -= handler;
                _ComboBox6 = value;
                if (_ComboBox6 != null) _ComboBox6.SelectedIndexChanged += handler;
            }
        }

        internal virtual ComboBox ComboBox7 { get => _ComboBox7; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.ComboBox1_SelectedIndexChanged;
                if (_ComboBox7 != null) _ComboBox7.SelectedIndexChanged -= handler;
                _ComboBox7 = value;
                if (_ComboBox7 != null) _ComboBox7.SelectedIndexChanged += handler;
            }
        }

        internal virtual ComboBox ComboBox8 { get => _ComboBox8; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.ComboBox1_SelectedIndexChanged;
                if (_ComboBox8 != null) _ComboBox8.SelectedIndexChanged -= handler;
                _ComboBox8 = value;
                if (_ComboBox8 != null) _ComboBox8.SelectedIndexChanged += handler;
            }
        }

        internal virtual ComboBox ComboBox9 { get => _ComboBox9; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.ComboBox1_SelectedIndexChanged;
                if (_ComboBox9 != null) _ComboBox9.SelectedIndexChanged -= handler;
                _ComboBox9 = value;
                if (_ComboBox9 != null) _ComboBox9.SelectedIndexChanged += handler;
            }
        }

        internal virtual ComboBox ComboBox10 { get => _ComboBox10; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.ComboBox1_SelectedIndexChanged;
                if (_ComboBox10 != null) _ComboBox10.SelectedIndexChanged -= handler;
                _ComboBox10 = value;
                if (_ComboBox10 != null) _ComboBox10.SelectedIndexChanged += handler;
            }
        }

        internal virtual ComboBox ComboBox11 { get => _ComboBox11; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.ComboBox1_SelectedIndexChanged;
                if (_ComboBox11 != null) _ComboBox11.SelectedIndexChanged -= handler;
                _ComboBox11 = value;
                if (_ComboBox11 != null) _ComboBox11.SelectedIndexChanged += handler;
            }
        }

        internal virtual ComboBox ComboBox12 { get => _ComboBox12; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.ComboBox1_SelectedIndexChanged;
                if (_ComboBox12 != null) _ComboBox12.SelectedIndexChanged -= handler;
                _ComboBox12 = value;
                if (_ComboBox12 != null) _ComboBox12.SelectedIndexChanged += handler;
            }
        }

        internal virtual ComboBox ComboBox13 { get => _ComboBox13; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.ComboBox1_SelectedIndexChanged;
                if (_ComboBox13 != null) _ComboBox13.SelectedIndexChanged -= handler;
                _ComboBox13 = value;
                if (_ComboBox13 != null) _ComboBox13.SelectedIndexChanged += handler;
            }
        }

        /// <summary>
        /// Last of the fourteen; InitializeComponent gives each combo its own identical AddRange,
        /// so changing the type list means editing all fourteen alike, or the slots will disagree
        /// on what an index means.
        /// </summary>
        internal virtual ComboBox ComboBox14 { get => _ComboBox14; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.ComboBox1_SelectedIndexChanged;
                if (_ComboBox14 != null) _ComboBox14.SelectedIndexChanged -= handler;
                _ComboBox14 = value;
                if (_ComboBox14 != null) _ComboBox14.SelectedIndexChanged += handler;
            }
        }

        /// <summary>
        /// Button1 to Button14 are the "..." browse buttons in column 2 (width 30); all share
        /// Button1_Click, and each carries its slot number "1" to "14" as Tag, the same Tag as the
        /// measure button in its row.
        /// </summary>
        internal virtual Button Button1 { get => _Button1; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Button1_Click;
                if (_Button1 != null) _Button1.Click -= handler;
                _Button1 = value;
                if (_Button1 != null) _Button1.Click += handler;
            }
        }

        internal virtual Button Button2 { get => _Button2; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Button1_Click;
                if (_Button2 != null) _Button2.Click -= handler;
                _Button2 = value;
                if (_Button2 != null) _Button2.Click += handler;
            }
        }

        internal virtual Button Button3 { get => _Button3; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Button1_Click;
                if (_Button3 != null) _Button3.Click -= handler;
                _Button3 = value;
                if (_Button3 != null) _Button3.Click += handler;
            }
        }

        internal virtual Button Button4 { get => _Button4; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Button1_Click;
                if (_Button4 != null) _Button4.Click -= handler;
                _Button4 = value;
                if (_Button4 != null) _Button4.Click += handler;
            }
        }

        internal virtual Button Button5 { get => _Button5; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Button1_Click;
                if (_Button5 != null) _Button5.Click -= handler;
                _Button5 = value;
                if (_Button5 != null) _Button5.Click += handler;
            }
        }

        internal virtual Button Button6 { get => _Button6; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Button1_Click;
                if (_Button6 != null) _Button6.Click -= handler;
                _Button6 = value;
                if (_Button6 != null) _Button6.Click += handler;
            }
        }

        internal virtual Button Button7 { get => _Button7; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Button1_Click;
                if (_Button7 != null) _Button7.Click -= handler;
                _Button7 = value;
                if (_Button7 != null) _Button7.Click += handler;
            }
        }

        internal virtual Button Button8 { get => _Button8; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Button1_Click;
                if (_Button8 != null) _Button8.Click -= handler;
                _Button8 = value;
                if (_Button8 != null) _Button8.Click += handler;
            }
        }

        internal virtual Button Button9 { get => _Button9; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Button1_Click;
                if (_Button9 != null) _Button9.Click -= handler;
                _Button9 = value;
                if (_Button9 != null) _Button9.Click += handler;
            }
        }

        internal virtual Button Button10 { get => _Button10; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Button1_Click;
                if (_Button10 != null) _Button10.Click -= handler;
                _Button10 = value;
                if (_Button10 != null) _Button10.Click += handler;
            }
        }

        internal virtual Button Button11 { get => _Button11; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Button1_Click;
                if (_Button11 != null) _Button11.Click -= handler;
                _Button11 = value;
                if (_Button11 != null) _Button11.Click += handler;
            }
        }

        internal virtual Button Button12 { get => _Button12; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Button1_Click;
                if (_Button12 != null) _Button12.Click -= handler;
                _Button12 = value;
                if (_Button12 != null) _Button12.Click += handler;
            }
        }

        internal virtual Button Button13 { get => _Button13; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Button1_Click;
                if (_Button13 != null) _Button13.Click -= handler;
                _Button13 = value;
                if (_Button13 != null) _Button13.Click += handler;
            }
        }

        internal virtual Button Button14 { get => _Button14; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Button1_Click;
                if (_Button14 != null) _Button14.Click -= handler;
                _Button14 = value;
                if (_Button14 != null) _Button14.Click += handler;
            }
        }

        /// <summary>
        /// ButtonM2 onward repeat ButtonM1's wiring. In this file, a fifteenth slot would need
        /// another entry in every parallel array in InitializeComponent, both loop bounds of 14
        /// raised, and SetupGrid's RowCount raised to 16.
        /// </summary>
        internal virtual Button ButtonM2 { get => _ButtonM2; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Button15_Click;
                if (_ButtonM2 != null) _ButtonM2.Click -= handler;
                _ButtonM2 = value;
                if (_ButtonM2 != null) _ButtonM2.Click += handler;
            }
        }

        internal virtual Button ButtonM3 { get => _ButtonM3; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Button15_Click;
                if (_ButtonM3 != null) _ButtonM3.Click -= handler;
                _ButtonM3 = value;
                if (_ButtonM3 != null) _ButtonM3.Click += handler;
            }
        }

        internal virtual Button ButtonM4 { get => _ButtonM4; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Button15_Click;
                if (_ButtonM4 != null) _ButtonM4.Click -= handler;
                _ButtonM4 = value;
                if (_ButtonM4 != null) _ButtonM4.Click += handler;
            }
        }

        internal virtual Button ButtonM5 { get => _ButtonM5; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Button15_Click;
                if (_ButtonM5 != null) _ButtonM5.Click -= handler;
                _ButtonM5 = value;
                if (_ButtonM5 != null) _ButtonM5.Click += handler;
            }
        }

        internal virtual Button ButtonM6 { get => _ButtonM6; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Button15_Click;
                if (_ButtonM6 != null) _ButtonM6.Click -= handler;
                _ButtonM6 = value;
                if (_ButtonM6 != null) _ButtonM6.Click += handler;
            }
        }

        internal virtual Button ButtonM7 { get => _ButtonM7; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Button15_Click;
                if (_ButtonM7 != null) _ButtonM7.Click -= handler;
                _ButtonM7 = value;
                if (_ButtonM7 != null) _ButtonM7.Click += handler;
            }
        }

        internal virtual Button ButtonM8 { get => _ButtonM8; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Button15_Click;
                if (_ButtonM8 != null) _ButtonM8.Click -= handler;
                _ButtonM8 = value;
                if (_ButtonM8 != null) _ButtonM8.Click += handler;
            }
        }

        internal virtual Button ButtonM9 { get => _ButtonM9; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Button15_Click;
                if (_ButtonM9 != null) _ButtonM9.Click -= handler;
                _ButtonM9 = value;
                if (_ButtonM9 != null) _ButtonM9.Click += handler;
            }
        }

        internal virtual Button ButtonM10 { get => _ButtonM10; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Button15_Click;
                if (_ButtonM10 != null) _ButtonM10.Click -= handler;
                _ButtonM10 = value;
                if (_ButtonM10 != null) _ButtonM10.Click += handler;
            }
        }

        internal virtual Button ButtonM11 { get => _ButtonM11; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Button15_Click;
                if (_ButtonM11 != null) _ButtonM11.Click -= handler;
                _ButtonM11 = value;
                if (_ButtonM11 != null) _ButtonM11.Click += handler;
            }
        }

        internal virtual Button ButtonM12 { get => _ButtonM12; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Button15_Click;
                if (_ButtonM12 != null) _ButtonM12.Click -= handler;
                _ButtonM12 = value;
                if (_ButtonM12 != null) _ButtonM12.Click += handler;
            }
        }

        internal virtual Button ButtonM13 { get => _ButtonM13; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Button15_Click;
                if (_ButtonM13 != null) _ButtonM13.Click -= handler;
                _ButtonM13 = value;
                if (_ButtonM13 != null) _ButtonM13.Click += handler;
            }
        }

        /// <summary>
        /// With Tag "14" it goes to row 14, column 4, the last slot row that SetupGrid's 15 rows
        /// provide.
        /// </summary>
        internal virtual Button ButtonM14 { get => _ButtonM14; [MethodImpl(MethodImplOptions.Synchronized)]
        set {
                EventHandler handler = this.Button15_Click;
                if (_ButtonM14 != null) _ButtonM14.Click -= handler;
                _ButtonM14 = value;
                if (_ButtonM14 != null) _ButtonM14.Click += handler;
            }
        }

        /// <summary>
        /// The E-Cal tab holds only SplitContainer2; its top panel carries the grid of ecs1 to ecs4
        /// boxes, one column per E-Cal state and one row per slot, so ecs3_7 is state 3 of slot 7.
        /// </summary>
        internal virtual TabPage E_Cal_States_Tab { get => _E_Cal_States_Tab; [MethodImpl(MethodImplOptions.Synchronized)] set => _E_Cal_States_Tab = value; }

        /// <summary>
        /// Horizontal orientation stacks the two panels, with 420 px for the top grid. In the
        /// bottom panel ECalConnectedTo is added after PELSALIO1Save, and since both dock Top, the
        /// later one docks first and sits above.
        /// </summary>
        internal virtual SplitContainer SplitContainer2 { get => _SplitContainer2; [MethodImpl(MethodImplOptions.Synchronized)] set => _SplitContainer2 = value; }

        /// <summary>
        /// Builds the form: every control the code looks up or binds, with the combo item lists and tags the code
        /// relies on, laid out plainly on the menu, status bar and six tabs.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.StatusStrip1 = new StatusStrip { Name = "StatusStrip1" };
            this.MenuStrip1 = new MenuStrip { Name = "MenuStrip1" };
            this.FileToolStripMenuItem = new ToolStripMenuItem { Name = "FileToolStripMenuItem" };
            this.NewToolStripMenuItem = new ToolStripMenuItem { Name = "NewToolStripMenuItem" };
            this.OpenToolStripMenuItem = new ToolStripMenuItem { Name = "OpenToolStripMenuItem" };
            this.toolStripSeparator = new ToolStripSeparator();
            this.SaveToolStripMenuItem = new ToolStripMenuItem { Name = "SaveToolStripMenuItem" };
            this.SaveAsToolStripMenuItem = new ToolStripMenuItem { Name = "SaveAsToolStripMenuItem" };
            this.toolStripSeparator1 = new ToolStripSeparator();
            this.ExitToolStripMenuItem = new ToolStripMenuItem { Name = "ExitToolStripMenuItem" };
            this.HelpToolStripMenuItem = new ToolStripMenuItem { Name = "HelpToolStripMenuItem" };
            this.ContentsToolStripMenuItem = new ToolStripMenuItem { Name = "ContentsToolStripMenuItem" };
            this.toolStripSeparator5 = new ToolStripSeparator();
            this.AboutToolStripMenuItem = new ToolStripMenuItem { Name = "AboutToolStripMenuItem" };
            this.FolderBrowserDialog1 = new FolderBrowserDialog();
            this.OpenFileDialog1 = new OpenFileDialog();
            this.SaveFileDialog1 = new SaveFileDialog();
            this.OptionsToolStripMenuItem = new ToolStripMenuItem { Name = "OptionsToolStripMenuItem" };
            this.GPIBSettingsToolStripMenuItem = new ToolStripMenuItem { Name = "GPIBSettingsToolStripMenuItem" };
            this.GPIBAddressToolStripMenuItem = new ToolStripMenuItem { Name = "GPIBAddressToolStripMenuItem" };
            this.GPIBAddress = new ToolStripTextBox { Name = "GPIBAddress" };
            this.NumberOfAveragesToolStripMenuItem = new ToolStripMenuItem { Name = "NumberOfAveragesToolStripMenuItem" };
            this.GPIBAverages = new ToolStripTextBox { Name = "GPIBAverages" };
            this.ToolStripStatusLabel1 = new ToolStripStatusLabel { Name = "ToolStripStatusLabel1" };
            this.SaveOldFileInSecondMenuSlotToolStripMenuItem = new ToolStripMenuItem { Name = "SaveOldFileInSecondMenuSlotToolStripMenuItem" };
            this.ToolTip1 = new ToolTip(this.components);
            this.TabControl1 = new TabControl { Name = "TabControl1" };
            this.PNA_Measurements_Tab = new TabPage { Name = "PNA_Measurements_Tab" };
            this.TableLayoutPanel1 = new TableLayoutPanel { Name = "TableLayoutPanel1" };
            this.ButtonM1 = new Button { Name = "ButtonM1" };
            this.Label2 = new Label { Name = "Label2" };
            this.CheckBox1 = new CheckBox { Name = "CheckBox1" };
            this.CheckBox2 = new CheckBox { Name = "CheckBox2" };
            this.CheckBox3 = new CheckBox { Name = "CheckBox3" };
            this.CheckBox4 = new CheckBox { Name = "CheckBox4" };
            this.CheckBox5 = new CheckBox { Name = "CheckBox5" };
            this.CheckBox6 = new CheckBox { Name = "CheckBox6" };
            this.CheckBox7 = new CheckBox { Name = "CheckBox7" };
            this.CheckBox8 = new CheckBox { Name = "CheckBox8" };
            this.CheckBox9 = new CheckBox { Name = "CheckBox9" };
            this.CheckBox10 = new CheckBox { Name = "CheckBox10" };
            this.CheckBox11 = new CheckBox { Name = "CheckBox11" };
            this.CheckBox12 = new CheckBox { Name = "CheckBox12" };
            this.CheckBox13 = new CheckBox { Name = "CheckBox13" };
            this.CheckBox14 = new CheckBox { Name = "CheckBox14" };
            this.TextBox1 = new TextBox { Name = "TextBox1" };
            this.TextBox2 = new TextBox { Name = "TextBox2" };
            this.Label1 = new Label { Name = "Label1" };
            this.TextBox3 = new TextBox { Name = "TextBox3" };
            this.TextBox4 = new TextBox { Name = "TextBox4" };
            this.TextBox5 = new TextBox { Name = "TextBox5" };
            this.TextBox6 = new TextBox { Name = "TextBox6" };
            this.TextBox7 = new TextBox { Name = "TextBox7" };
            this.TextBox8 = new TextBox { Name = "TextBox8" };
            this.TextBox9 = new TextBox { Name = "TextBox9" };
            this.TextBox10 = new TextBox { Name = "TextBox10" };
            this.TextBox11 = new TextBox { Name = "TextBox11" };
            this.TextBox12 = new TextBox { Name = "TextBox12" };
            this.TextBox13 = new TextBox { Name = "TextBox13" };
            this.TextBox14 = new TextBox { Name = "TextBox14" };
            this.ComboBox1 = new ComboBox { Name = "ComboBox1" };
            this.ComboBox2 = new ComboBox { Name = "ComboBox2" };
            this.ComboBox3 = new ComboBox { Name = "ComboBox3" };
            this.ComboBox4 = new ComboBox { Name = "ComboBox4" };
            this.ComboBox5 = new ComboBox { Name = "ComboBox5" };
            this.ComboBox6 = new ComboBox { Name = "ComboBox6" };
            this.ComboBox7 = new ComboBox { Name = "ComboBox7" };
            this.ComboBox8 = new ComboBox { Name = "ComboBox8" };
            this.ComboBox9 = new ComboBox { Name = "ComboBox9" };
            this.ComboBox10 = new ComboBox { Name = "ComboBox10" };
            this.ComboBox11 = new ComboBox { Name = "ComboBox11" };
            this.ComboBox12 = new ComboBox { Name = "ComboBox12" };
            this.ComboBox13 = new ComboBox { Name = "ComboBox13" };
            this.ComboBox14 = new ComboBox { Name = "ComboBox14" };
            this.Button1 = new Button { Name = "Button1" };
            this.Button2 = new Button { Name = "Button2" };
            this.Button3 = new Button { Name = "Button3" };
            this.Button4 = new Button { Name = "Button4" };
            this.Button5 = new Button { Name = "Button5" };
            this.Button6 = new Button { Name = "Button6" };
            this.Button7 = new Button { Name = "Button7" };
            this.Button8 = new Button { Name = "Button8" };
            this.Button9 = new Button { Name = "Button9" };
            this.Button10 = new Button { Name = "Button10" };
            this.Button11 = new Button { Name = "Button11" };
            this.Button12 = new Button { Name = "Button12" };
            this.Button13 = new Button { Name = "Button13" };
            this.Button14 = new Button { Name = "Button14" };
            this.ButtonM2 = new Button { Name = "ButtonM2" };
            this.ButtonM3 = new Button { Name = "ButtonM3" };
            this.ButtonM4 = new Button { Name = "ButtonM4" };
            this.ButtonM5 = new Button { Name = "ButtonM5" };
            this.ButtonM6 = new Button { Name = "ButtonM6" };
            this.ButtonM7 = new Button { Name = "ButtonM7" };
            this.ButtonM8 = new Button { Name = "ButtonM8" };
            this.ButtonM9 = new Button { Name = "ButtonM9" };
            this.ButtonM10 = new Button { Name = "ButtonM10" };
            this.ButtonM11 = new Button { Name = "ButtonM11" };
            this.ButtonM12 = new Button { Name = "ButtonM12" };
            this.ButtonM13 = new Button { Name = "ButtonM13" };
            this.ButtonM14 = new Button { Name = "ButtonM14" };
            this.E_Cal_States_Tab = new TabPage { Name = "E_Cal_States_Tab" };
            this.SplitContainer2 = new SplitContainer { Name = "SplitContainer2" };
            this.TableLayoutPanel2 = new TableLayoutPanel { Name = "TableLayoutPanel2" };
            this.Label8 = new Label { Name = "Label8" };
            this.Label7 = new Label { Name = "Label7" };
            this.Label4 = new Label { Name = "Label4" };
            this.Label3 = new Label { Name = "Label3" };
            this.LabelE0 = new Label { Name = "LabelE0" };
            this.LabelE1 = new Label { Name = "LabelE1" };
            this.LabelE2 = new Label { Name = "LabelE2" };
            this.LabelE3 = new Label { Name = "LabelE3" };
            this.LabelE4 = new Label { Name = "LabelE4" };
            this.LabelE5 = new Label { Name = "LabelE5" };
            this.LabelE6 = new Label { Name = "LabelE6" };
            this.LabelE7 = new Label { Name = "LabelE7" };
            this.LabelE8 = new Label { Name = "LabelE8" };
            this.LabelE9 = new Label { Name = "LabelE9" };
            this.LabelE10 = new Label { Name = "LabelE10" };
            this.LabelE11 = new Label { Name = "LabelE11" };
            this.LabelE12 = new Label { Name = "LabelE12" };
            this.LabelE13 = new Label { Name = "LabelE13" };
            this.LabelE14 = new Label { Name = "LabelE14" };
            this.ecs4_6 = new TextBox { Name = "ecs4_6" };
            this.ecs3_6 = new TextBox { Name = "ecs3_6" };
            this.ecs2_6 = new TextBox { Name = "ecs2_6" };
            this.ecs1_6 = new TextBox { Name = "ecs1_6" };
            this.ecs4_5 = new TextBox { Name = "ecs4_5" };
            this.ecs3_5 = new TextBox { Name = "ecs3_5" };
            this.ecs2_5 = new TextBox { Name = "ecs2_5" };
            this.ecs1_5 = new TextBox { Name = "ecs1_5" };
            this.ecs4_4 = new TextBox { Name = "ecs4_4" };
            this.ecs3_4 = new TextBox { Name = "ecs3_4" };
            this.ecs2_4 = new TextBox { Name = "ecs2_4" };
            this.ecs1_4 = new TextBox { Name = "ecs1_4" };
            this.ecs4_3 = new TextBox { Name = "ecs4_3" };
            this.ecs3_3 = new TextBox { Name = "ecs3_3" };
            this.ecs2_3 = new TextBox { Name = "ecs2_3" };
            this.ecs1_3 = new TextBox { Name = "ecs1_3" };
            this.ecs4_2 = new TextBox { Name = "ecs4_2" };
            this.ecs3_2 = new TextBox { Name = "ecs3_2" };
            this.ecs2_1 = new TextBox { Name = "ecs2_1" };
            this.ecs2_2 = new TextBox { Name = "ecs2_2" };
            this.ecs1_2 = new TextBox { Name = "ecs1_2" };
            this.ecs4_1 = new TextBox { Name = "ecs4_1" };
            this.ecs3_1 = new TextBox { Name = "ecs3_1" };
            this.ecs1_1 = new TextBox { Name = "ecs1_1" };
            this.ecs4_14 = new TextBox { Name = "ecs4_14" };
            this.ecs3_14 = new TextBox { Name = "ecs3_14" };
            this.ecs2_14 = new TextBox { Name = "ecs2_14" };
            this.ecs1_14 = new TextBox { Name = "ecs1_14" };
            this.ecs4_13 = new TextBox { Name = "ecs4_13" };
            this.ecs3_13 = new TextBox { Name = "ecs3_13" };
            this.ecs2_13 = new TextBox { Name = "ecs2_13" };
            this.ecs1_13 = new TextBox { Name = "ecs1_13" };
            this.ecs4_12 = new TextBox { Name = "ecs4_12" };
            this.ecs3_12 = new TextBox { Name = "ecs3_12" };
            this.ecs2_12 = new TextBox { Name = "ecs2_12" };
            this.ecs1_12 = new TextBox { Name = "ecs1_12" };
            this.ecs4_11 = new TextBox { Name = "ecs4_11" };
            this.ecs3_11 = new TextBox { Name = "ecs3_11" };
            this.ecs2_11 = new TextBox { Name = "ecs2_11" };
            this.ecs1_11 = new TextBox { Name = "ecs1_11" };
            this.ecs4_10 = new TextBox { Name = "ecs4_10" };
            this.ecs3_10 = new TextBox { Name = "ecs3_10" };
            this.ecs2_10 = new TextBox { Name = "ecs2_10" };
            this.ecs1_10 = new TextBox { Name = "ecs1_10" };
            this.ecs4_9 = new TextBox { Name = "ecs4_9" };
            this.ecs3_9 = new TextBox { Name = "ecs3_9" };
            this.ecs2_9 = new TextBox { Name = "ecs2_9" };
            this.ecs1_9 = new TextBox { Name = "ecs1_9" };
            this.ecs4_8 = new TextBox { Name = "ecs4_8" };
            this.ecs3_8 = new TextBox { Name = "ecs3_8" };
            this.ecs2_8 = new TextBox { Name = "ecs2_8" };
            this.ecs1_8 = new TextBox { Name = "ecs1_8" };
            this.ecs4_7 = new TextBox { Name = "ecs4_7" };
            this.ecs3_7 = new TextBox { Name = "ecs3_7" };
            this.ecs2_7 = new TextBox { Name = "ecs2_7" };
            this.ecs1_7 = new TextBox { Name = "ecs1_7" };
            this.MeasureAll = new Button { Name = "MeasureAll" };
            this.ToolStripSeparator2 = new ToolStripSeparator();
            this.PowerMeterSettingsToolStripMenuItem = new ToolStripMenuItem { Name = "PowerMeterSettingsToolStripMenuItem" };
            this.DeviceNameP1ToolStripMenuItem = new ToolStripMenuItem { Name = "DeviceNameP1ToolStripMenuItem" };
            this.PMName1 = new ToolStripTextBox { Name = "PMName1" };
            this.DeviceNameP2ToolStripMenuItem = new ToolStripMenuItem { Name = "DeviceNameP2ToolStripMenuItem" };
            this.PMName2 = new ToolStripTextBox { Name = "PMName2" };
            this.DeviceNameP3ToolStripMenuItem = new ToolStripMenuItem { Name = "DeviceNameP3ToolStripMenuItem" };
            this.PMName3 = new ToolStripTextBox { Name = "PMName3" };
            this.DeviceNameP4ToolStripMenuItem = new ToolStripMenuItem { Name = "DeviceNameP4ToolStripMenuItem" };
            this.PMName4 = new ToolStripTextBox { Name = "PMName4" };
            this.ToolStripSeparator3 = new ToolStripSeparator();
            this.CToolStripMenuItem = new ToolStripMenuItem { Name = "CToolStripMenuItem" };
            this.ECalPassword = new ToolStripTextBox { Name = "ECalPassword" };
            this.ToolStripSeparator4 = new ToolStripSeparator();
            this.PELSALIO1Save = new TextBox { Name = "PELSALIO1Save" };
            this.PNAPortMappingToolStripMenuItem = new ToolStripMenuItem { Name = "PNAPortMappingToolStripMenuItem" };
            this.DataFilePort1ToolStripMenuItem = new ToolStripMenuItem { Name = "DataFilePort1ToolStripMenuItem" };
            this.PortMapP1 = new ToolStripComboBox { Name = "PortMapP1" };
            this.DataFilePort2ToolStripMenuItem = new ToolStripMenuItem { Name = "DataFilePort2ToolStripMenuItem" };
            this.PortMapP2 = new ToolStripComboBox { Name = "PortMapP2" };
            this.DataFilePort3ToolStripMenuItem = new ToolStripMenuItem { Name = "DataFilePort3ToolStripMenuItem" };
            this.PortMapP3 = new ToolStripComboBox { Name = "PortMapP3" };
            this.DataFilePort4ToolStripMenuItem = new ToolStripMenuItem { Name = "DataFilePort4ToolStripMenuItem" };
            this.PortMapP4 = new ToolStripComboBox { Name = "PortMapP4" };
            this.SourceControlCommand = new ToolStripMenuItem { Name = "SourceControlCommand" };
            this.SourceOnPort1OnToolStripMenuItem = new ToolStripMenuItem { Name = "SourceOnPort1OnToolStripMenuItem" };
            this.SourceAtPort2OnToolStripMenuItem = new ToolStripMenuItem { Name = "SourceAtPort2OnToolStripMenuItem" };
            this.ExecuteCommandToolStripMenuItem = new ToolStripMenuItem { Name = "ExecuteCommandToolStripMenuItem" };
            this.CommandToolStripTextBox2 = new ToolStripTextBox { Name = "CommandToolStripTextBox2" };
            this.ExecuteCommand2ToolStripMenuItem = new ToolStripMenuItem { Name = "ExecuteCommand2ToolStripMenuItem" };
            this.Command2ToolStripTextBox1 = new ToolStripTextBox { Name = "Command2ToolStripTextBox1" };
            this.SendQueryToolStripMenuItem = new ToolStripMenuItem { Name = "SendQueryToolStripMenuItem" };
            this.QueryToolStripTextBox1 = new ToolStripTextBox { Name = "QueryToolStripTextBox1" };
            this.CorrectionONToolStripMenuItem2 = new ToolStripMenuItem { Name = "CorrectionONToolStripMenuItem2" };
            this.CorrectionONToolStripComboBox = new ToolStripComboBox { Name = "CorrectionONToolStripComboBox" };
            this.ECalTypeToolStripMenuItem = new ToolStripMenuItem { Name = "ECalTypeToolStripMenuItem" };
            this.ECalModuleTypeComboBox = new ToolStripComboBox { Name = "ECalModuleTypeComboBox" };
            this.GPIBTimeoutmsToolStripMenuItem = new ToolStripMenuItem { Name = "GPIBTimeoutmsToolStripMenuItem" };
            this.GPIB_TO_String = new ToolStripTextBox { Name = "GPIB_TO_String" };
            this.Bias_States_Tab = new TabPage { Name = "Bias_States_Tab" };
            this.SplitContainer3 = new SplitContainer { Name = "SplitContainer3" };
            this.TableLayoutPanel3 = new TableLayoutPanel { Name = "TableLayoutPanel3" };
            this.bcs2_14 = new TextBox { Name = "bcs2_14" };
            this.bcs1_14 = new TextBox { Name = "bcs1_14" };
            this.bcs2_13 = new TextBox { Name = "bcs2_13" };
            this.bcs1_13 = new TextBox { Name = "bcs1_13" };
            this.bcs2_12 = new TextBox { Name = "bcs2_12" };
            this.CH1_VoltageRange = new ComboBox { Name = "CH1_VoltageRange" };
            this.CH2_Force = new ComboBox { Name = "CH2_Force" };
            this.CH1_Force = new ComboBox { Name = "CH1_Force" };
            this.Label20 = new Label { Name = "Label20" };
            this.CH2_Avg = new NumericUpDown { Name = "CH2_Avg" };
            this.CH1_Avg = new NumericUpDown { Name = "CH1_Avg" };
            this.Label19 = new Label { Name = "Label19" };
            this.CH2_CurrentLimit = new NumericUpDown { Name = "CH2_CurrentLimit" };
            this.CH1_CurrentLimit = new NumericUpDown { Name = "CH1_CurrentLimit" };
            this.Label18 = new Label { Name = "Label18" };
            this.CH2_VoltageLimit = new NumericUpDown { Name = "CH2_VoltageLimit" };
            this.Label17 = new Label { Name = "Label17" };
            this.Label16 = new Label { Name = "Label16" };
            this.CH1_CurrentRange = new ComboBox { Name = "CH1_CurrentRange" };
            this.CH2_VoltageRange = new ComboBox { Name = "CH2_VoltageRange" };
            this.CH2_CurrentRange = new ComboBox { Name = "CH2_CurrentRange" };
            this.CH1_VoltageLimit = new NumericUpDown { Name = "CH1_VoltageLimit" };
            this.Button17 = new Button { Name = "Button17" };
            this.Button18 = new Button { Name = "Button18" };
            this.CH2_Bias_State_Set_Point = new NumericUpDown { Name = "CH2_Bias_State_Set_Point" };
            this.SetBiasState = new Button { Name = "SetBiasState" };
            this.CH1_Bias_State_Set_Point = new NumericUpDown { Name = "CH1_Bias_State_Set_Point" };
            this.Timer1 = new Timer(this.components);
            this.U2722ASettingsToolStripMenuItem = new ToolStripMenuItem { Name = "U2722ASettingsToolStripMenuItem" };
            this.OverrideInstrumentIDToolStripMenuItem = new ToolStripMenuItem { Name = "OverrideInstrumentIDToolStripMenuItem" };
            this.OverrideInstrumentID = new ToolStripTextBox { Name = "OverrideInstrumentID" };
            this.PutPNAInterfaceInDebugModeToolStripMenuItem = new ToolStripMenuItem { Name = "PutPNAInterfaceInDebugModeToolStripMenuItem" };
            this.ShowVoltageCurrentWindowToolStripMenuItem = new ToolStripMenuItem { Name = "ShowVoltageCurrentWindowToolStripMenuItem" };
            this.WaveNormalizationToolStripMenuItem = new ToolStripMenuItem { Name = "WaveNormalizationToolStripMenuItem" };
            this.WaveNormalization = new ToolStripComboBox { Name = "WaveNormalization" };
            this.BiasNormalizationToolStripMenuItem = new ToolStripMenuItem { Name = "BiasNormalizationToolStripMenuItem" };
            this.BiasNormalization = new ToolStripComboBox { Name = "BiasNormalization" };
            this.ConfigureBiasSupply = new Button { Name = "ConfigureBiasSupply" };
            this.Label5 = new Label { Name = "Label5" };
            this.GroupBox3 = new GroupBox { Name = "GroupBox3" };
            this.CH1SoakVolts = new NumericUpDown { Name = "CH1SoakVolts" };
            this.CH2SoakVolts = new NumericUpDown { Name = "CH2SoakVolts" };
            this.Label21 = new Label { Name = "Label21" };
            this.Label6 = new Label { Name = "Label6" };
            this.BiasTime = new NumericUpDown { Name = "BiasTime" };
            this.SoakTime = new NumericUpDown { Name = "SoakTime" };
            this.SoakType = new ComboBox { Name = "SoakType" };
            this.MeasureAllFrontPanel = new Button { Name = "MeasureAllFrontPanel" };
            this.Label22 = new Label { Name = "Label22" };
            this.BetaEstimateControl = new NumericUpDown { Name = "BetaEstimateControl" };
            this.CommunicationsMedia = new ToolStripComboBox { Name = "CommunicationsMedia" };
            this.Documentation_Tab = new TabPage { Name = "Documentation_Tab" };
            this.DescriptionTextBox = new TextBox { Name = "DescriptionTextBox" };
            this.ECalConnectedTo = new Label { Name = "ECalConnectedTo" };
            this.PNAXToolStripComboBox = new ToolStripComboBox { Name = "PNAXToolStripComboBox" };
            this.FundPhaseNormSource1 = new ToolStripComboBox { Name = "FundPhaseNormSource1" };
            this.FundPhaseNormSource2 = new ToolStripComboBox { Name = "FundPhaseNormSource2" };
            this.FundPhaseNormSource3 = new ToolStripComboBox { Name = "FundPhaseNormSource3" };
            this.FundPhaseNormSource4 = new ToolStripComboBox { Name = "FundPhaseNormSource4" };
            this.PutPNAonHold = new CheckBox { Name = "PutPNAonHold" };
            this.Power_Tab = new TabPage { Name = "Power_Tab" };
            this.TableLayoutPanel5 = new TableLayoutPanel { Name = "TableLayoutPanel5" };
            this.pcs4_14 = new TextBox { Name = "pcs4_14" };
            this.pcs3_14 = new TextBox { Name = "pcs3_14" };
            this.pcs2_14 = new TextBox { Name = "pcs2_14" };
            this.pcs1_14 = new TextBox { Name = "pcs1_14" };
            this.pcs4_13 = new TextBox { Name = "pcs4_13" };
            this.pcs3_13 = new TextBox { Name = "pcs3_13" };
            this.pcs2_13 = new TextBox { Name = "pcs2_13" };
            this.pcs1_13 = new TextBox { Name = "pcs1_13" };
            this.pcs4_12 = new TextBox { Name = "pcs4_12" };
            this.pcs3_12 = new TextBox { Name = "pcs3_12" };
            this.pcs2_12 = new TextBox { Name = "pcs2_12" };
            this.pcs1_12 = new TextBox { Name = "pcs1_12" };
            this.pcs4_11 = new TextBox { Name = "pcs4_11" };
            this.pcs3_11 = new TextBox { Name = "pcs3_11" };
            this.pcs2_11 = new TextBox { Name = "pcs2_11" };
            this.pcs1_11 = new TextBox { Name = "pcs1_11" };
            this.pcs4_10 = new TextBox { Name = "pcs4_10" };
            this.pcs3_10 = new TextBox { Name = "pcs3_10" };
            this.pcs2_10 = new TextBox { Name = "pcs2_10" };
            this.pcs1_10 = new TextBox { Name = "pcs1_10" };
            this.pcs4_9 = new TextBox { Name = "pcs4_9" };
            this.pcs3_9 = new TextBox { Name = "pcs3_9" };
            this.pcs2_9 = new TextBox { Name = "pcs2_9" };
            this.pcs1_9 = new TextBox { Name = "pcs1_9" };
            this.pcs4_8 = new TextBox { Name = "pcs4_8" };
            this.pcs3_8 = new TextBox { Name = "pcs3_8" };
            this.pcs2_8 = new TextBox { Name = "pcs2_8" };
            this.pcs1_8 = new TextBox { Name = "pcs1_8" };
            this.pcs4_7 = new TextBox { Name = "pcs4_7" };
            this.pcs3_7 = new TextBox { Name = "pcs3_7" };
            this.pcs2_7 = new TextBox { Name = "pcs2_7" };
            this.pcs1_7 = new TextBox { Name = "pcs1_7" };
            this.pcs4_6 = new TextBox { Name = "pcs4_6" };
            this.pcs3_6 = new TextBox { Name = "pcs3_6" };
            this.pcs2_6 = new TextBox { Name = "pcs2_6" };
            this.pcs1_6 = new TextBox { Name = "pcs1_6" };
            this.pcs4_5 = new TextBox { Name = "pcs4_5" };
            this.pcs3_5 = new TextBox { Name = "pcs3_5" };
            this.pcs2_5 = new TextBox { Name = "pcs2_5" };
            this.pcs1_5 = new TextBox { Name = "pcs1_5" };
            this.pcs4_4 = new TextBox { Name = "pcs4_4" };
            this.pcs3_4 = new TextBox { Name = "pcs3_4" };
            this.pcs2_4 = new TextBox { Name = "pcs2_4" };
            this.pcs1_4 = new TextBox { Name = "pcs1_4" };
            this.pcs4_3 = new TextBox { Name = "pcs4_3" };
            this.pcs3_3 = new TextBox { Name = "pcs3_3" };
            this.pcs2_3 = new TextBox { Name = "pcs2_3" };
            this.pcs1_3 = new TextBox { Name = "pcs1_3" };
            this.pcs4_2 = new TextBox { Name = "pcs4_2" };
            this.pcs3_2 = new TextBox { Name = "pcs3_2" };
            this.pcs2_1 = new TextBox { Name = "pcs2_1" };
            this.pcs2_2 = new TextBox { Name = "pcs2_2" };
            this.pcs1_2 = new TextBox { Name = "pcs1_2" };
            this.pcs4_1 = new TextBox { Name = "pcs4_1" };
            this.pcs3_1 = new TextBox { Name = "pcs3_1" };
            this.pcs1_1 = new TextBox { Name = "pcs1_1" };
            this.Label23 = new Label { Name = "Label23" };
            this.Label24 = new Label { Name = "Label24" };
            this.Label25 = new Label { Name = "Label25" };
            this.Label26 = new Label { Name = "Label26" };
            this.Label27 = new Label { Name = "Label27" };
            this.LabelP1 = new Label { Name = "LabelP1" };
            this.LabelP2 = new Label { Name = "LabelP2" };
            this.LabelP3 = new Label { Name = "LabelP3" };
            this.LabelP4 = new Label { Name = "LabelP4" };
            this.LabelP5 = new Label { Name = "LabelP5" };
            this.LabelP6 = new Label { Name = "LabelP6" };
            this.LabelP7 = new Label { Name = "LabelP7" };
            this.LabelP8 = new Label { Name = "LabelP8" };
            this.LabelP9 = new Label { Name = "LabelP9" };
            this.LabelP10 = new Label { Name = "LabelP10" };
            this.LabelP11 = new Label { Name = "LabelP11" };
            this.LabelP12 = new Label { Name = "LabelP12" };
            this.LabelP13 = new Label { Name = "LabelP13" };
            this.LabelP14 = new Label { Name = "LabelP14" };
            this.Button16 = new Button { Name = "Button16" };
            this.CreateCorrectedMeasurementToolStripMenuItem = new ToolStripMenuItem { Name = "CreateCorrectedMeasurementToolStripMenuItem" };
            this.PutECalInterfaceInDebugModeToolStripMenuItem = new ToolStripMenuItem { Name = "PutECalInterfaceInDebugModeToolStripMenuItem" };
            this.CommunicationWithNVNASoftwareToolStripMenuItem = new ToolStripMenuItem { Name = "CommunicationWithNVNASoftwareToolStripMenuItem" };
            this.ReadNVNAErrorTermsToolStripMenuItem = new ToolStripMenuItem { Name = "ReadNVNAErrorTermsToolStripMenuItem" };
            this.TurnOnCombGeneratorToolStripMenuItem = new ToolStripMenuItem { Name = "TurnOnCombGeneratorToolStripMenuItem" };
            this.CombGenerator1ToolStripMenuItem = new ToolStripMenuItem { Name = "CombGenerator1ToolStripMenuItem" };
            this.CombGenerator2ToolStripMenuItem = new ToolStripMenuItem { Name = "CombGenerator2ToolStripMenuItem" };
            this.CombGenearator3ToolStripMenuItem = new ToolStripMenuItem { Name = "CombGenearator3ToolStripMenuItem" };
            this.DividerSettingToolStripMenuItem = new ToolStripMenuItem { Name = "DividerSettingToolStripMenuItem" };
            this.DividerSetting = new ToolStripComboBox { Name = "DividerSetting" };
            this.SaveCorrectedDataWithRawDataToolStripMenuItem = new ToolStripMenuItem { Name = "SaveCorrectedDataWithRawDataToolStripMenuItem" };
            this.CorrectionTermsToolStripMenuItem = new ToolStripMenuItem { Name = "CorrectionTermsToolStripMenuItem" };
            this.CorrectionTermsFile = new ToolStripTextBox { Name = "CorrectionTermsFile" };
            this.OptionalSwitchTermsToolStripMenuItem = new ToolStripMenuItem { Name = "OptionalSwitchTermsToolStripMenuItem" };
            this.SwitchTermsFile = new ToolStripTextBox { Name = "SwitchTermsFile" };
            this.GroupBox1 = new GroupBox { Name = "GroupBox1" };
            this.PathSearch = new Button { Name = "PathSearch" };
            this.DirectoryPath = new TextBox { Name = "DirectoryPath" };
            this.RemeasureBiasAfterRFPowerAppliedToolStripMenuItem = new ToolStripMenuItem { Name = "RemeasureBiasAfterRFPowerAppliedToolStripMenuItem" };
            this.IFBandwidthSettingToolStripMenuItem = new ToolStripMenuItem { Name = "IFBandwidthSettingToolStripMenuItem" };
            this.IFBW = new ToolStripTextBox { Name = "IFBW" };
            this.bcs1_12 = new TextBox { Name = "bcs1_12" };
            this.bcs2_11 = new TextBox { Name = "bcs2_11" };
            this.bcs1_11 = new TextBox { Name = "bcs1_11" };
            this.bcs2_10 = new TextBox { Name = "bcs2_10" };
            this.bcs1_10 = new TextBox { Name = "bcs1_10" };
            this.bcs2_9 = new TextBox { Name = "bcs2_9" };
            this.bcs1_9 = new TextBox { Name = "bcs1_9" };
            this.bcs2_8 = new TextBox { Name = "bcs2_8" };
            this.bcs1_8 = new TextBox { Name = "bcs1_8" };
            this.bcs2_7 = new TextBox { Name = "bcs2_7" };
            this.bcs1_7 = new TextBox { Name = "bcs1_7" };
            this.bcs2_6 = new TextBox { Name = "bcs2_6" };
            this.bcs1_6 = new TextBox { Name = "bcs1_6" };
            this.bcs2_5 = new TextBox { Name = "bcs2_5" };
            this.bcs1_5 = new TextBox { Name = "bcs1_5" };
            this.bcs2_4 = new TextBox { Name = "bcs2_4" };
            this.bcs1_4 = new TextBox { Name = "bcs1_4" };
            this.bcs2_3 = new TextBox { Name = "bcs2_3" };
            this.bcs1_3 = new TextBox { Name = "bcs1_3" };
            this.bcs2_1 = new TextBox { Name = "bcs2_1" };
            this.bcs2_2 = new TextBox { Name = "bcs2_2" };
            this.bcs1_2 = new TextBox { Name = "bcs1_2" };
            this.bcs1_1 = new TextBox { Name = "bcs1_1" };
            this.Label9 = new Label { Name = "Label9" };
            this.Label10 = new Label { Name = "Label10" };
            this.Label11 = new Label { Name = "Label11" };
            this.LabelB1 = new Label { Name = "LabelB1" };
            this.LabelB2 = new Label { Name = "LabelB2" };
            this.LabelB3 = new Label { Name = "LabelB3" };
            this.LabelB4 = new Label { Name = "LabelB4" };
            this.LabelB5 = new Label { Name = "LabelB5" };
            this.LabelB6 = new Label { Name = "LabelB6" };
            this.LabelB7 = new Label { Name = "LabelB7" };
            this.LabelB8 = new Label { Name = "LabelB8" };
            this.LabelB9 = new Label { Name = "LabelB9" };
            this.LabelB10 = new Label { Name = "LabelB10" };
            this.LabelB11 = new Label { Name = "LabelB11" };
            this.LabelB12 = new Label { Name = "LabelB12" };
            this.LabelB13 = new Label { Name = "LabelB13" };
            this.LabelB14 = new Label { Name = "LabelB14" };
            this.Button15 = new Button { Name = "Button15" };
            this.LSNAModeON = new ToolStripMenuItem { Name = "LSNAModeON" };
            this.LSNA_CG_Port = new ToolStripComboBox { Name = "LSNA_CG_Port" };
            this.NormalizeTheFundamentalToolStripMenuItem = new ToolStripMenuItem { Name = "NormalizeTheFundamentalToolStripMenuItem" };
            this.NormFreq = new ToolStripTextBox { Name = "NormFreq" };
            this.MeasureAllReceiversAtOnce = new ToolStripMenuItem { Name = "MeasureAllReceiversAtOnce" };
            this.ADSExampleFilesToolStripMenuItem = new ToolStripMenuItem { Name = "ADSExampleFilesToolStripMenuItem" };
            this.Bias_Config_Tab = new TabPage { Name = "Bias_Config_Tab" };
            this.SplitContainer4 = new SplitContainer { Name = "SplitContainer4" };
            this.GroupBox2 = new GroupBox { Name = "GroupBox2" };
            this.TableLayoutPanel4 = new TableLayoutPanel { Name = "TableLayoutPanel4" };
            this.Label15 = new Label { Name = "Label15" };
            this.Label13 = new Label { Name = "Label13" };
            this.Label14 = new Label { Name = "Label14" };
            this.Label12 = new Label { Name = "Label12" };
            this.SuspendLayout();
            this.ComboBox1.Items.AddRange(new object[] { "0: All parameters at once", "1: Waves / forward direction", "2: One source port at a time", "3: Power meter on port 1", "4: Power meter on port 2", "5: Power meter on port 3", "6: Power meter on port 4" });
            this.ComboBox1.DropDownStyle = ComboBoxStyle.DropDownList;
            this.ComboBox2.Items.AddRange(new object[] { "0: All parameters at once", "1: Waves / forward direction", "2: One source port at a time", "3: Power meter on port 1", "4: Power meter on port 2", "5: Power meter on port 3", "6: Power meter on port 4" });
            this.ComboBox2.DropDownStyle = ComboBoxStyle.DropDownList;
            this.ComboBox3.Items.AddRange(new object[] { "0: All parameters at once", "1: Waves / forward direction", "2: One source port at a time", "3: Power meter on port 1", "4: Power meter on port 2", "5: Power meter on port 3", "6: Power meter on port 4" });
            this.ComboBox3.DropDownStyle = ComboBoxStyle.DropDownList;
            this.ComboBox4.Items.AddRange(new object[] { "0: All parameters at once", "1: Waves / forward direction", "2: One source port at a time", "3: Power meter on port 1", "4: Power meter on port 2", "5: Power meter on port 3", "6: Power meter on port 4" });
            this.ComboBox4.DropDownStyle = ComboBoxStyle.DropDownList;
            this.ComboBox5.Items.AddRange(new object[] { "0: All parameters at once", "1: Waves / forward direction", "2: One source port at a time", "3: Power meter on port 1", "4: Power meter on port 2", "5: Power meter on port 3", "6: Power meter on port 4" });
            this.ComboBox5.DropDownStyle = ComboBoxStyle.DropDownList;
            this.ComboBox6.Items.AddRange(new object[] { "0: All parameters at once", "1: Waves / forward direction", "2: One source port at a time", "3: Power meter on port 1", "4: Power meter on port 2", "5: Power meter on port 3", "6: Power meter on port 4" });
            this.ComboBox6.DropDownStyle = ComboBoxStyle.DropDownList;
            this.ComboBox7.Items.AddRange(new object[] { "0: All parameters at once", "1: Waves / forward direction", "2: One source port at a time", "3: Power meter on port 1", "4: Power meter on port 2", "5: Power meter on port 3", "6: Power meter on port 4" });
            this.ComboBox7.DropDownStyle = ComboBoxStyle.DropDownList;
            this.ComboBox8.Items.AddRange(new object[] { "0: All parameters at once", "1: Waves / forward direction", "2: One source port at a time", "3: Power meter on port 1", "4: Power meter on port 2", "5: Power meter on port 3", "6: Power meter on port 4" });
            this.ComboBox8.DropDownStyle = ComboBoxStyle.DropDownList;
            this.ComboBox9.Items.AddRange(new object[] { "0: All parameters at once", "1: Waves / forward direction", "2: One source port at a time", "3: Power meter on port 1", "4: Power meter on port 2", "5: Power meter on port 3", "6: Power meter on port 4" });
            this.ComboBox9.DropDownStyle = ComboBoxStyle.DropDownList;
            this.ComboBox10.Items.AddRange(new object[] { "0: All parameters at once", "1: Waves / forward direction", "2: One source port at a time", "3: Power meter on port 1", "4: Power meter on port 2", "5: Power meter on port 3", "6: Power meter on port 4" });
            this.ComboBox10.DropDownStyle = ComboBoxStyle.DropDownList;
            this.ComboBox11.Items.AddRange(new object[] { "0: All parameters at once", "1: Waves / forward direction", "2: One source port at a time", "3: Power meter on port 1", "4: Power meter on port 2", "5: Power meter on port 3", "6: Power meter on port 4" });
            this.ComboBox11.DropDownStyle = ComboBoxStyle.DropDownList;
            this.ComboBox12.Items.AddRange(new object[] { "0: All parameters at once", "1: Waves / forward direction", "2: One source port at a time", "3: Power meter on port 1", "4: Power meter on port 2", "5: Power meter on port 3", "6: Power meter on port 4" });
            this.ComboBox12.DropDownStyle = ComboBoxStyle.DropDownList;
            this.ComboBox13.Items.AddRange(new object[] { "0: All parameters at once", "1: Waves / forward direction", "2: One source port at a time", "3: Power meter on port 1", "4: Power meter on port 2", "5: Power meter on port 3", "6: Power meter on port 4" });
            this.ComboBox13.DropDownStyle = ComboBoxStyle.DropDownList;
            this.ComboBox14.Items.AddRange(new object[] { "0: All parameters at once", "1: Waves / forward direction", "2: One source port at a time", "3: Power meter on port 1", "4: Power meter on port 2", "5: Power meter on port 3", "6: Power meter on port 4" });
            this.ComboBox14.DropDownStyle = ComboBoxStyle.DropDownList;
            this.CH1_Force.Items.AddRange(new object[] { "Voltage (V)", "Current (mA)", "Ramp CH2 collector current, forward (mA)", "Ramp CH2 collector current, backward (mA)", "Ramp CH2 current by voltage, FET (mA)" });
            this.CH2_Force.Items.AddRange(new object[] { "Voltage (V)", "Current (mA)" });
            this.CH1_CurrentRange.Items.AddRange(new object[] { "120 mA", "10 mA", "1 mA", "100 uA", "10 uA", "1 uA" });
            this.CH1_VoltageRange.Items.AddRange(new object[] { "20 V", "2 V" });
            this.CH2_CurrentRange.Items.AddRange(new object[] { "120 mA", "10 mA", "1 mA", "100 uA", "10 uA", "1 uA" });
            this.CH2_VoltageRange.Items.AddRange(new object[] { "20 V", "2 V" });
            this.SoakType.Items.AddRange(new object[] { "No soak", "Soak once before Measure all", "Soak before each measurement" });
            this.WaveNormalization.Items.AddRange(new object[] { "sqrt(P/10) (standard .w1p)", "sqrt(P)", "sqrt(P/1000)" });
            this.BiasNormalization.Items.AddRange(new object[] { "Standard" });
            this.LSNA_CG_Port.Items.AddRange(new object[] { "Port 1", "Port 2", "Port 3", "Port 4" });
            this.PortMapP1.Items.AddRange(new object[] { "PNA port 1", "PNA port 2", "PNA port 3", "PNA port 4" });
            this.PortMapP2.Items.AddRange(new object[] { "PNA port 1", "PNA port 2", "PNA port 3", "PNA port 4" });
            this.PortMapP3.Items.AddRange(new object[] { "PNA port 1", "PNA port 2", "PNA port 3", "PNA port 4" });
            this.PortMapP4.Items.AddRange(new object[] { "PNA port 1", "PNA port 2", "PNA port 3", "PNA port 4" });
            this.CommunicationsMedia.Items.AddRange(new object[] { "GPIB address", "VISA resource string" });
            this.ECalModuleTypeComboBox.Items.AddRange(new object[] { "Module type 0", "Module type 1", "Module type 2", "Module type 3" });
            this.FundPhaseNormSource1.Items.AddRange(new object[] { "a1", "b1", "a2", "b2", "a3", "b3", "a4", "b4" });
            this.FundPhaseNormSource2.Items.AddRange(new object[] { "a1", "b1", "a2", "b2", "a3", "b3", "a4", "b4" });
            this.FundPhaseNormSource3.Items.AddRange(new object[] { "a1", "b1", "a2", "b2", "a3", "b3", "a4", "b4" });
            this.FundPhaseNormSource4.Items.AddRange(new object[] { "a1", "b1", "a2", "b2", "a3", "b3", "a4", "b4" });
            this.CorrectionONToolStripComboBox.Items.AddRange(new object[] { "1", "2", "3", "4", "5", "6", "7", "8" });
            this.PNAXToolStripComboBox.Items.AddRange(new object[] { "PNA", "PNA-X" });
            this.DividerSetting.Items.AddRange(new object[] { "1", "2", "4", "8" });
            this.Button1.Tag = "1"; this.Button1.Text = "..."; this.ButtonM1.Tag = "1"; this.ButtonM1.Text = "Measure 1";
            this.Button2.Tag = "2"; this.Button2.Text = "..."; this.ButtonM2.Tag = "2"; this.ButtonM2.Text = "Measure 2";
            this.Button3.Tag = "3"; this.Button3.Text = "..."; this.ButtonM3.Tag = "3"; this.ButtonM3.Text = "Measure 3";
            this.Button4.Tag = "4"; this.Button4.Text = "..."; this.ButtonM4.Tag = "4"; this.ButtonM4.Text = "Measure 4";
            this.Button5.Tag = "5"; this.Button5.Text = "..."; this.ButtonM5.Tag = "5"; this.ButtonM5.Text = "Measure 5";
            this.Button6.Tag = "6"; this.Button6.Text = "..."; this.ButtonM6.Tag = "6"; this.ButtonM6.Text = "Measure 6";
            this.Button7.Tag = "7"; this.Button7.Text = "..."; this.ButtonM7.Tag = "7"; this.ButtonM7.Text = "Measure 7";
            this.Button8.Tag = "8"; this.Button8.Text = "..."; this.ButtonM8.Tag = "8"; this.ButtonM8.Text = "Measure 8";
            this.Button9.Tag = "9"; this.Button9.Text = "..."; this.ButtonM9.Tag = "9"; this.ButtonM9.Text = "Measure 9";
            this.Button10.Tag = "10"; this.Button10.Text = "..."; this.ButtonM10.Tag = "10"; this.ButtonM10.Text = "Measure 10";
            this.Button11.Tag = "11"; this.Button11.Text = "..."; this.ButtonM11.Tag = "11"; this.ButtonM11.Text = "Measure 11";
            this.Button12.Tag = "12"; this.Button12.Text = "..."; this.ButtonM12.Tag = "12"; this.ButtonM12.Text = "Measure 12";
            this.Button13.Tag = "13"; this.Button13.Text = "..."; this.ButtonM13.Tag = "13"; this.ButtonM13.Text = "Measure 13";
            this.Button14.Tag = "14"; this.Button14.Text = "..."; this.ButtonM14.Tag = "14"; this.ButtonM14.Text = "Measure 14";
            this.SourceOnPort1OnToolStripMenuItem.Tag = "Port1";
            this.SourceAtPort2OnToolStripMenuItem.Tag = "Port2";
            this.ExecuteCommandToolStripMenuItem.Tag = "Command";
            this.ExecuteCommand2ToolStripMenuItem.Tag = "Command2";
            this.SendQueryToolStripMenuItem.Tag = "Query";
            this.FileToolStripMenuItem.Text = "File";
            this.NewToolStripMenuItem.Text = "New";
            this.OpenToolStripMenuItem.Text = "Open";
            this.SaveToolStripMenuItem.Text = "Save";
            this.SaveAsToolStripMenuItem.Text = "Save As";
            this.ExitToolStripMenuItem.Text = "Exit";
            this.HelpToolStripMenuItem.Text = "Help";
            this.ContentsToolStripMenuItem.Text = "Contents";
            this.AboutToolStripMenuItem.Text = "About";
            this.OptionsToolStripMenuItem.Text = "Options";
            this.GPIBSettingsToolStripMenuItem.Text = "GPIBSettings";
            this.GPIBAddressToolStripMenuItem.Text = "GPIBAddress";
            this.NumberOfAveragesToolStripMenuItem.Text = "Number Of Averages";
            this.SaveOldFileInSecondMenuSlotToolStripMenuItem.Text = "Save Old File In Second Menu Slot";
            this.PowerMeterSettingsToolStripMenuItem.Text = "Power Meter Settings";
            this.DeviceNameP1ToolStripMenuItem.Text = "Device Name P1";
            this.DeviceNameP2ToolStripMenuItem.Text = "Device Name P2";
            this.DeviceNameP3ToolStripMenuItem.Text = "Device Name P3";
            this.DeviceNameP4ToolStripMenuItem.Text = "Device Name P4";
            this.CToolStripMenuItem.Text = "C";
            this.PNAPortMappingToolStripMenuItem.Text = "PNAPort Mapping";
            this.DataFilePort1ToolStripMenuItem.Text = "Data File Port1";
            this.DataFilePort2ToolStripMenuItem.Text = "Data File Port2";
            this.DataFilePort3ToolStripMenuItem.Text = "Data File Port3";
            this.DataFilePort4ToolStripMenuItem.Text = "Data File Port4";
            this.SourceControlCommand.Text = "Source Control Command";
            this.SourceOnPort1OnToolStripMenuItem.Text = "Source On Port1 On";
            this.SourceAtPort2OnToolStripMenuItem.Text = "Source At Port2 On";
            this.ExecuteCommandToolStripMenuItem.Text = "Execute Command";
            this.ExecuteCommand2ToolStripMenuItem.Text = "Execute Command2";
            this.SendQueryToolStripMenuItem.Text = "Send Query";
            this.CorrectionONToolStripMenuItem2.Text = "Correction ON";
            this.ECalTypeToolStripMenuItem.Text = "ECal Type";
            this.GPIBTimeoutmsToolStripMenuItem.Text = "GPIBTimeoutms";
            this.U2722ASettingsToolStripMenuItem.Text = "U2722 ASettings";
            this.OverrideInstrumentIDToolStripMenuItem.Text = "Override Instrument ID";
            this.PutPNAInterfaceInDebugModeToolStripMenuItem.Text = "Put PNAInterface In Debug Mode";
            this.ShowVoltageCurrentWindowToolStripMenuItem.Text = "Show Voltage Current Window";
            this.WaveNormalizationToolStripMenuItem.Text = "Wave Normalization";
            this.BiasNormalizationToolStripMenuItem.Text = "Bias Normalization";
            this.CreateCorrectedMeasurementToolStripMenuItem.Text = "Create Corrected Measurement";
            this.PutECalInterfaceInDebugModeToolStripMenuItem.Text = "Put ECal Interface In Debug Mode";
            this.CommunicationWithNVNASoftwareToolStripMenuItem.Text = "Communication With NVNASoftware";
            this.ReadNVNAErrorTermsToolStripMenuItem.Text = "Read NVNAError Terms";
            this.TurnOnCombGeneratorToolStripMenuItem.Text = "Turn On Comb Generator";
            this.CombGenerator1ToolStripMenuItem.Text = "Comb Generator1";
            this.CombGenerator2ToolStripMenuItem.Text = "Comb Generator2";
            this.CombGenearator3ToolStripMenuItem.Text = "Comb Genearator3";
            this.DividerSettingToolStripMenuItem.Text = "Divider Setting";
            this.SaveCorrectedDataWithRawDataToolStripMenuItem.Text = "Save Corrected Data With Raw Data";
            this.CorrectionTermsToolStripMenuItem.Text = "Correction Terms";
            this.OptionalSwitchTermsToolStripMenuItem.Text = "Optional Switch Terms";
            this.RemeasureBiasAfterRFPowerAppliedToolStripMenuItem.Text = "Remeasure Bias After RFPower Applied";
            this.IFBandwidthSettingToolStripMenuItem.Text = "IFBandwidth Setting";
            this.LSNAModeON.Text = "LSNAMode ON";
            this.NormalizeTheFundamentalToolStripMenuItem.Text = "Normalize The Fundamental";
            this.MeasureAllReceiversAtOnce.Text = "Measure All Receivers At Once";
            this.ADSExampleFilesToolStripMenuItem.Text = "ADSExample Files";
            this.SaveOldFileInSecondMenuSlotToolStripMenuItem.CheckOnClick = true;
            this.CToolStripMenuItem.CheckOnClick = true;
            this.PNAPortMappingToolStripMenuItem.CheckOnClick = true;
            this.CorrectionONToolStripMenuItem2.CheckOnClick = true;
            this.PutPNAInterfaceInDebugModeToolStripMenuItem.CheckOnClick = true;
            this.ShowVoltageCurrentWindowToolStripMenuItem.CheckOnClick = true;
            this.CreateCorrectedMeasurementToolStripMenuItem.CheckOnClick = true;
            this.PutECalInterfaceInDebugModeToolStripMenuItem.CheckOnClick = true;
            this.SaveCorrectedDataWithRawDataToolStripMenuItem.CheckOnClick = true;
            this.RemeasureBiasAfterRFPowerAppliedToolStripMenuItem.CheckOnClick = true;
            this.LSNAModeON.CheckOnClick = true;
            this.NormalizeTheFundamentalToolStripMenuItem.CheckOnClick = true;
            this.MeasureAllReceiversAtOnce.CheckOnClick = true;
            this.FileToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { this.NewToolStripMenuItem, this.OpenToolStripMenuItem, this.toolStripSeparator, this.SaveToolStripMenuItem, this.SaveAsToolStripMenuItem, this.toolStripSeparator1, this.ExitToolStripMenuItem });
            this.OptionsToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { this.GPIBSettingsToolStripMenuItem, this.SaveOldFileInSecondMenuSlotToolStripMenuItem, this.PowerMeterSettingsToolStripMenuItem, this.CToolStripMenuItem, this.PNAPortMappingToolStripMenuItem, this.SourceControlCommand, this.CorrectionONToolStripMenuItem2, this.U2722ASettingsToolStripMenuItem, this.WaveNormalizationToolStripMenuItem, this.BiasNormalizationToolStripMenuItem, this.ToolStripSeparator2, this.CreateCorrectedMeasurementToolStripMenuItem, this.SaveCorrectedDataWithRawDataToolStripMenuItem, this.CorrectionTermsToolStripMenuItem, this.OptionalSwitchTermsToolStripMenuItem, this.RemeasureBiasAfterRFPowerAppliedToolStripMenuItem, this.ToolStripSeparator3, this.CommunicationWithNVNASoftwareToolStripMenuItem });
            this.GPIBSettingsToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { this.CommunicationsMedia, this.GPIBAddressToolStripMenuItem, this.NumberOfAveragesToolStripMenuItem, this.GPIBTimeoutmsToolStripMenuItem, this.IFBandwidthSettingToolStripMenuItem, this.PNAXToolStripComboBox, this.PutPNAInterfaceInDebugModeToolStripMenuItem });
            this.GPIBAddressToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { this.GPIBAddress });
            this.NumberOfAveragesToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { this.GPIBAverages });
            this.GPIBTimeoutmsToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { this.GPIB_TO_String });
            this.IFBandwidthSettingToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { this.IFBW });
            this.PowerMeterSettingsToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { this.DeviceNameP1ToolStripMenuItem, this.DeviceNameP2ToolStripMenuItem, this.DeviceNameP3ToolStripMenuItem, this.DeviceNameP4ToolStripMenuItem });
            this.DeviceNameP1ToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { this.PMName1 });
            this.DeviceNameP2ToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { this.PMName2 });
            this.DeviceNameP3ToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { this.PMName3 });
            this.DeviceNameP4ToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { this.PMName4 });
            this.CToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { this.ECalPassword, this.ECalTypeToolStripMenuItem, this.PutECalInterfaceInDebugModeToolStripMenuItem, this.ToolStripSeparator4 });
            this.ECalTypeToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { this.ECalModuleTypeComboBox });
            this.PNAPortMappingToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { this.DataFilePort1ToolStripMenuItem, this.DataFilePort2ToolStripMenuItem, this.DataFilePort3ToolStripMenuItem, this.DataFilePort4ToolStripMenuItem });
            this.DataFilePort1ToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { this.PortMapP1 });
            this.DataFilePort2ToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { this.PortMapP2 });
            this.DataFilePort3ToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { this.PortMapP3 });
            this.DataFilePort4ToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { this.PortMapP4 });
            this.SourceControlCommand.DropDownItems.AddRange(new ToolStripItem[] { this.SourceOnPort1OnToolStripMenuItem, this.SourceAtPort2OnToolStripMenuItem, this.ExecuteCommandToolStripMenuItem, this.ExecuteCommand2ToolStripMenuItem, this.SendQueryToolStripMenuItem });
            this.ExecuteCommandToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { this.CommandToolStripTextBox2 });
            this.ExecuteCommand2ToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { this.Command2ToolStripTextBox1 });
            this.SendQueryToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { this.QueryToolStripTextBox1 });
            this.CorrectionONToolStripMenuItem2.DropDownItems.AddRange(new ToolStripItem[] { this.CorrectionONToolStripComboBox });
            this.U2722ASettingsToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { this.OverrideInstrumentIDToolStripMenuItem, this.ShowVoltageCurrentWindowToolStripMenuItem });
            this.OverrideInstrumentIDToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { this.OverrideInstrumentID });
            this.WaveNormalizationToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { this.WaveNormalization });
            this.BiasNormalizationToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { this.BiasNormalization });
            this.CorrectionTermsToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { this.CorrectionTermsFile });
            this.OptionalSwitchTermsToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { this.SwitchTermsFile });
            this.CommunicationWithNVNASoftwareToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { this.ReadNVNAErrorTermsToolStripMenuItem, this.TurnOnCombGeneratorToolStripMenuItem, this.DividerSettingToolStripMenuItem, this.LSNAModeON, this.NormalizeTheFundamentalToolStripMenuItem, this.MeasureAllReceiversAtOnce, this.LSNA_CG_Port });
            this.TurnOnCombGeneratorToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { this.CombGenerator1ToolStripMenuItem, this.CombGenerator2ToolStripMenuItem, this.CombGenearator3ToolStripMenuItem });
            this.DividerSettingToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { this.DividerSetting });
            this.NormalizeTheFundamentalToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { this.NormFreq, this.FundPhaseNormSource1, this.FundPhaseNormSource2, this.FundPhaseNormSource3, this.FundPhaseNormSource4 });
            this.HelpToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { this.ContentsToolStripMenuItem, this.ADSExampleFilesToolStripMenuItem, this.toolStripSeparator5, this.AboutToolStripMenuItem });
            this.MenuStrip1.Items.AddRange(new ToolStripItem[] { this.FileToolStripMenuItem, this.OptionsToolStripMenuItem, this.HelpToolStripMenuItem });
            this.GPIBAddress.Text = "16";
            this.GPIBAverages.Text = "1";
            this.PMName1.Text = "Device0";
            this.PMName2.Text = "Device1";
            this.PMName3.Text = "Device2";
            this.PMName4.Text = "Device3";
            this.StatusStrip1.Items.Add(this.ToolStripStatusLabel1);
            this.ToolStripStatusLabel1.Text = "Ready";
            // Controls and menu entries kept in the .pnagrabber menu file.
            foreach (object Item in new object[] { this.GPIBAddress, this.GPIBAverages, this.SaveOldFileInSecondMenuSlotToolStripMenuItem, this.TextBox1, this.TextBox2, this.TextBox3, this.TextBox4, this.TextBox5, this.TextBox6, this.TextBox7, this.TextBox8, this.TextBox9, this.TextBox10, this.TextBox11, this.TextBox12, this.TextBox13, this.TextBox14, this.ComboBox1, this.ComboBox2, this.ComboBox3, this.ComboBox4, this.ComboBox5, this.ComboBox6, this.ComboBox7, this.ComboBox8, this.ComboBox9, this.ComboBox10, this.ComboBox11, this.ComboBox12, this.ComboBox13, this.ComboBox14, this.ecs4_6, this.ecs3_6, this.ecs2_6, this.ecs1_6, this.ecs4_5, this.ecs3_5, this.ecs2_5, this.ecs1_5, this.ecs4_4, this.ecs3_4, this.ecs2_4, this.ecs1_4, this.ecs4_3, this.ecs3_3, this.ecs2_3, this.ecs1_3, this.ecs4_2, this.ecs3_2, this.ecs2_1, this.ecs2_2, this.ecs1_2, this.ecs4_1, this.ecs3_1, this.ecs1_1, this.ecs4_14, this.ecs3_14, this.ecs2_14, this.ecs1_14, this.ecs4_13, this.ecs3_13, this.ecs2_13, this.ecs1_13, this.ecs4_12, this.ecs3_12, this.ecs2_12, this.ecs1_12, this.ecs4_11, this.ecs3_11, this.ecs2_11, this.ecs1_11, this.ecs4_10, this.ecs3_10, this.ecs2_10, this.ecs1_10, this.ecs4_9, this.ecs3_9, this.ecs2_9, this.ecs1_9, this.ecs4_8, this.ecs3_8, this.ecs2_8, this.ecs1_8, this.ecs4_7, this.ecs3_7, this.ecs2_7, this.ecs1_7, this.PMName1, this.PMName2, this.PMName3, this.PMName4, this.CToolStripMenuItem, this.PELSALIO1Save, this.PNAPortMappingToolStripMenuItem, this.PortMapP1, this.PortMapP2, this.PortMapP3, this.PortMapP4, this.CommandToolStripTextBox2, this.Command2ToolStripTextBox1, this.QueryToolStripTextBox1, this.CorrectionONToolStripMenuItem2, this.CorrectionONToolStripComboBox, this.ECalModuleTypeComboBox, this.GPIB_TO_String, this.bcs2_14, this.bcs1_14, this.bcs2_13, this.bcs1_13, this.bcs2_12, this.CH1_VoltageRange, this.CH2_Force, this.CH1_Force, this.CH2_Avg, this.CH1_Avg, this.CH2_CurrentLimit, this.CH1_CurrentLimit, this.CH2_VoltageLimit, this.CH1_CurrentRange, this.CH2_VoltageRange, this.CH2_CurrentRange, this.CH1_VoltageLimit, this.CH2_Bias_State_Set_Point, this.CH1_Bias_State_Set_Point, this.OverrideInstrumentID, this.PutPNAInterfaceInDebugModeToolStripMenuItem, this.ShowVoltageCurrentWindowToolStripMenuItem, this.WaveNormalization, this.BiasNormalization, this.CH1SoakVolts, this.CH2SoakVolts, this.BiasTime, this.SoakTime, this.SoakType, this.BetaEstimateControl, this.CommunicationsMedia, this.DescriptionTextBox, this.PNAXToolStripComboBox, this.FundPhaseNormSource1, this.FundPhaseNormSource2, this.FundPhaseNormSource3, this.FundPhaseNormSource4, this.PutPNAonHold, this.pcs4_14, this.pcs3_14, this.pcs2_14, this.pcs1_14, this.pcs4_13, this.pcs3_13, this.pcs2_13, this.pcs1_13, this.pcs4_12, this.pcs3_12, this.pcs2_12, this.pcs1_12, this.pcs4_11, this.pcs3_11, this.pcs2_11, this.pcs1_11, this.pcs4_10, this.pcs3_10, this.pcs2_10, this.pcs1_10, this.pcs4_9, this.pcs3_9, this.pcs2_9, this.pcs1_9, this.pcs4_8, this.pcs3_8, this.pcs2_8, this.pcs1_8, this.pcs4_7, this.pcs3_7, this.pcs2_7, this.pcs1_7, this.pcs4_6, this.pcs3_6, this.pcs2_6, this.pcs1_6, this.pcs4_5, this.pcs3_5, this.pcs2_5, this.pcs1_5, this.pcs4_4, this.pcs3_4, this.pcs2_4, this.pcs1_4, this.pcs4_3, this.pcs3_3, this.pcs2_3, this.pcs1_3, this.pcs4_2, this.pcs3_2, this.pcs2_1, this.pcs2_2, this.pcs1_2, this.pcs4_1, this.pcs3_1, this.pcs1_1, this.CreateCorrectedMeasurementToolStripMenuItem, this.PutECalInterfaceInDebugModeToolStripMenuItem, this.DividerSetting, this.SaveCorrectedDataWithRawDataToolStripMenuItem, this.CorrectionTermsFile, this.SwitchTermsFile, this.DirectoryPath, this.RemeasureBiasAfterRFPowerAppliedToolStripMenuItem, this.IFBW, this.bcs1_12, this.bcs2_11, this.bcs1_11, this.bcs2_10, this.bcs1_10, this.bcs2_9, this.bcs1_9, this.bcs2_8, this.bcs1_8, this.bcs2_7, this.bcs1_7, this.bcs2_6, this.bcs1_6, this.bcs2_5, this.bcs1_5, this.bcs2_4, this.bcs1_4, this.bcs2_3, this.bcs1_3, this.bcs2_1, this.bcs2_2, this.bcs1_2, this.bcs1_1, this.LSNAModeON, this.LSNA_CG_Port, this.NormalizeTheFundamentalToolStripMenuItem, this.NormFreq, this.MeasureAllReceiversAtOnce })
            {
                if (Item is Control) ((Control)Item).Tag = "MenuItem"; else ((ToolStripItem)Item).Tag = "MenuItem";
            }
            // Form: menu on top, status bar at the bottom, the tabs in between.
            this.TabControl1.Dock = DockStyle.Fill;
            this.PNA_Measurements_Tab.Text = "PNA Measurements";
            this.E_Cal_States_Tab.Text = "E-Cal States";
            this.Power_Tab.Text = "Power";
            this.Bias_States_Tab.Text = "Bias States";
            this.Bias_Config_Tab.Text = "Bias Configuration";
            this.Documentation_Tab.Text = "Documentation";
            this.TabControl1.TabPages.AddRange(new TabPage[] { this.PNA_Measurements_Tab, this.E_Cal_States_Tab, this.Power_Tab, this.Bias_States_Tab, this.Bias_Config_Tab, this.Documentation_Tab });

            CheckBox[] Exists = new CheckBox[] { this.CheckBox1, this.CheckBox2, this.CheckBox3, this.CheckBox4, this.CheckBox5, this.CheckBox6, this.CheckBox7, this.CheckBox8, this.CheckBox9, this.CheckBox10, this.CheckBox11, this.CheckBox12, this.CheckBox13, this.CheckBox14 };
            TextBox[] Names = new TextBox[] { this.TextBox1, this.TextBox2, this.TextBox3, this.TextBox4, this.TextBox5, this.TextBox6, this.TextBox7, this.TextBox8, this.TextBox9, this.TextBox10, this.TextBox11, this.TextBox12, this.TextBox13, this.TextBox14 };
            Button[] Browse = new Button[] { this.Button1, this.Button2, this.Button3, this.Button4, this.Button5, this.Button6, this.Button7, this.Button8, this.Button9, this.Button10, this.Button11, this.Button12, this.Button13, this.Button14 };
            ComboBox[] Types = new ComboBox[] { this.ComboBox1, this.ComboBox2, this.ComboBox3, this.ComboBox4, this.ComboBox5, this.ComboBox6, this.ComboBox7, this.ComboBox8, this.ComboBox9, this.ComboBox10, this.ComboBox11, this.ComboBox12, this.ComboBox13, this.ComboBox14 };
            Button[] Measure = new Button[] { this.ButtonM1, this.ButtonM2, this.ButtonM3, this.ButtonM4, this.ButtonM5, this.ButtonM6, this.ButtonM7, this.ButtonM8, this.ButtonM9, this.ButtonM10, this.ButtonM11, this.ButtonM12, this.ButtonM13, this.ButtonM14 };
            Label[] ELabels = new Label[] { this.LabelE1, this.LabelE2, this.LabelE3, this.LabelE4, this.LabelE5, this.LabelE6, this.LabelE7, this.LabelE8, this.LabelE9, this.LabelE10, this.LabelE11, this.LabelE12, this.LabelE13, this.LabelE14 };
            Label[] PLabels = new Label[] { this.LabelP1, this.LabelP2, this.LabelP3, this.LabelP4, this.LabelP5, this.LabelP6, this.LabelP7, this.LabelP8, this.LabelP9, this.LabelP10, this.LabelP11, this.LabelP12, this.LabelP13, this.LabelP14 };
            Label[] BLabels = new Label[] { this.LabelB1, this.LabelB2, this.LabelB3, this.LabelB4, this.LabelB5, this.LabelB6, this.LabelB7, this.LabelB8, this.LabelB9, this.LabelB10, this.LabelB11, this.LabelB12, this.LabelB13, this.LabelB14 };
            TextBox[] ecs1 = new TextBox[] { this.ecs1_1, this.ecs1_2, this.ecs1_3, this.ecs1_4, this.ecs1_5, this.ecs1_6, this.ecs1_7, this.ecs1_8, this.ecs1_9, this.ecs1_10, this.ecs1_11, this.ecs1_12, this.ecs1_13, this.ecs1_14 };
            TextBox[] pcs1 = new TextBox[] { this.pcs1_1, this.pcs1_2, this.pcs1_3, this.pcs1_4, this.pcs1_5, this.pcs1_6, this.pcs1_7, this.pcs1_8, this.pcs1_9, this.pcs1_10, this.pcs1_11, this.pcs1_12, this.pcs1_13, this.pcs1_14 };
            TextBox[] ecs2 = new TextBox[] { this.ecs2_1, this.ecs2_2, this.ecs2_3, this.ecs2_4, this.ecs2_5, this.ecs2_6, this.ecs2_7, this.ecs2_8, this.ecs2_9, this.ecs2_10, this.ecs2_11, this.ecs2_12, this.ecs2_13, this.ecs2_14 };
            TextBox[] pcs2 = new TextBox[] { this.pcs2_1, this.pcs2_2, this.pcs2_3, this.pcs2_4, this.pcs2_5, this.pcs2_6, this.pcs2_7, this.pcs2_8, this.pcs2_9, this.pcs2_10, this.pcs2_11, this.pcs2_12, this.pcs2_13, this.pcs2_14 };
            TextBox[] ecs3 = new TextBox[] { this.ecs3_1, this.ecs3_2, this.ecs3_3, this.ecs3_4, this.ecs3_5, this.ecs3_6, this.ecs3_7, this.ecs3_8, this.ecs3_9, this.ecs3_10, this.ecs3_11, this.ecs3_12, this.ecs3_13, this.ecs3_14 };
            TextBox[] pcs3 = new TextBox[] { this.pcs3_1, this.pcs3_2, this.pcs3_3, this.pcs3_4, this.pcs3_5, this.pcs3_6, this.pcs3_7, this.pcs3_8, this.pcs3_9, this.pcs3_10, this.pcs3_11, this.pcs3_12, this.pcs3_13, this.pcs3_14 };
            TextBox[] ecs4 = new TextBox[] { this.ecs4_1, this.ecs4_2, this.ecs4_3, this.ecs4_4, this.ecs4_5, this.ecs4_6, this.ecs4_7, this.ecs4_8, this.ecs4_9, this.ecs4_10, this.ecs4_11, this.ecs4_12, this.ecs4_13, this.ecs4_14 };
            TextBox[] pcs4 = new TextBox[] { this.pcs4_1, this.pcs4_2, this.pcs4_3, this.pcs4_4, this.pcs4_5, this.pcs4_6, this.pcs4_7, this.pcs4_8, this.pcs4_9, this.pcs4_10, this.pcs4_11, this.pcs4_12, this.pcs4_13, this.pcs4_14 };
            TextBox[] bcs1 = new TextBox[] { this.bcs1_1, this.bcs1_2, this.bcs1_3, this.bcs1_4, this.bcs1_5, this.bcs1_6, this.bcs1_7, this.bcs1_8, this.bcs1_9, this.bcs1_10, this.bcs1_11, this.bcs1_12, this.bcs1_13, this.bcs1_14 };
            TextBox[] bcs2 = new TextBox[] { this.bcs2_1, this.bcs2_2, this.bcs2_3, this.bcs2_4, this.bcs2_5, this.bcs2_6, this.bcs2_7, this.bcs2_8, this.bcs2_9, this.bcs2_10, this.bcs2_11, this.bcs2_12, this.bcs2_13, this.bcs2_14 };

            // PNA measurements: one row per slot (file exists, file name, browse, measurement type, measure).
            this.GroupBox1.Text = "Data directory";
            this.GroupBox1.Dock = DockStyle.Top;
            this.GroupBox1.Height = 48;
            this.DirectoryPath.Dock = DockStyle.Fill;
            this.PathSearch.Text = "Browse...";
            this.PathSearch.Dock = DockStyle.Right;
            this.GroupBox1.Controls.Add(this.DirectoryPath);
            this.GroupBox1.Controls.Add(this.PathSearch);
            this.Label1.Text = "File name";
            this.Label2.Text = "Measurement type";
            SetupGrid(this.TableLayoutPanel1, 5);
            this.TableLayoutPanel1.Controls.Add(new Label { Text = "Slot", AutoSize = true }, 0, 0);
            this.TableLayoutPanel1.Controls.Add(this.Label1, 1, 0);
            this.TableLayoutPanel1.Controls.Add(this.Label2, 3, 0);
            for (int i = 0; i < 14; i++)
            {
                Exists[i].Text = (i + 1).ToString();
                Exists[i].Enabled = false;
                Names[i].Width = 260;
                Browse[i].Width = 30;
                Types[i].Width = 240;
                Measure[i].Width = 90;
                this.TableLayoutPanel1.Controls.Add(Exists[i], 0, i + 1);
                this.TableLayoutPanel1.Controls.Add(Names[i], 1, i + 1);
                this.TableLayoutPanel1.Controls.Add(Browse[i], 2, i + 1);
                this.TableLayoutPanel1.Controls.Add(Types[i], 3, i + 1);
                this.TableLayoutPanel1.Controls.Add(Measure[i], 4, i + 1);
            }
            this.MeasureAll.Text = "Measure all";
            this.Button15.Text = "Measure all";
            this.MeasureAllFrontPanel.Text = "Measure all";
            this.PutPNAonHold.Text = "Put PNA on hold";
            FlowLayoutPanel MeasureButtons = new FlowLayoutPanel { Dock = DockStyle.Bottom, Height = 36 };
            MeasureButtons.Controls.AddRange(new Control[] { this.MeasureAll, this.PutPNAonHold });
            this.PNA_Measurements_Tab.Controls.Add(this.TableLayoutPanel1);
            this.PNA_Measurements_Tab.Controls.Add(MeasureButtons);
            this.PNA_Measurements_Tab.Controls.Add(this.GroupBox1);

            // E-Cal states: four states per slot.
            this.SplitContainer2.Dock = DockStyle.Fill;
            this.SplitContainer2.Orientation = Orientation.Horizontal;
            this.SplitContainer2.SplitterDistance = 420;
            SetupGrid(this.TableLayoutPanel2, 5);
            this.LabelE0.Text = "Slot";
            this.Label3.Text = "E-Cal state 1";
            this.Label4.Text = "E-Cal state 2";
            this.Label7.Text = "E-Cal state 3";
            this.Label8.Text = "E-Cal state 4";
            this.TableLayoutPanel2.Controls.Add(this.LabelE0, 0, 0);
            this.TableLayoutPanel2.Controls.Add(this.Label3, 1, 0);
            this.TableLayoutPanel2.Controls.Add(this.Label4, 2, 0);
            this.TableLayoutPanel2.Controls.Add(this.Label7, 3, 0);
            this.TableLayoutPanel2.Controls.Add(this.Label8, 4, 0);
            this.ECalConnectedTo.AutoSize = true;
            this.ECalConnectedTo.Dock = DockStyle.Top;
            this.PELSALIO1Save.Dock = DockStyle.Top;
            this.SplitContainer2.Panel1.Controls.Add(this.TableLayoutPanel2);
            this.SplitContainer2.Panel2.Controls.Add(this.PELSALIO1Save);
            this.SplitContainer2.Panel2.Controls.Add(this.ECalConnectedTo);
            this.E_Cal_States_Tab.Controls.Add(this.SplitContainer2);

            // Power: source power (dBm) per port for each slot.
            this.SplitContainer3.Dock = DockStyle.Fill;
            SetupGrid(this.TableLayoutPanel3, 5);
            this.Power_Tab.Controls.Add(this.SplitContainer3);
            this.SplitContainer3.Panel1.Controls.Add(this.TableLayoutPanel3);

            // Bias states: CH1 and CH2 bias per slot.
            this.SplitContainer4.Dock = DockStyle.Fill;
            SetupGrid(this.TableLayoutPanel4, 3);
            this.Bias_States_Tab.Controls.Add(this.SplitContainer4);
            this.SplitContainer4.Panel1.Controls.Add(this.TableLayoutPanel4);
            for (int i = 0; i < 14; i++)
            {
                ELabels[i].Text = "Slot " + (i + 1).ToString();
                PLabels[i].Text = "Slot " + (i + 1).ToString();
                BLabels[i].Text = "Slot " + (i + 1).ToString();
                this.TableLayoutPanel2.Controls.Add(ELabels[i], 0, i + 1);
                this.TableLayoutPanel2.Controls.Add(ecs1[i], 1, i + 1);
                this.TableLayoutPanel2.Controls.Add(ecs2[i], 2, i + 1);
                this.TableLayoutPanel2.Controls.Add(ecs3[i], 3, i + 1);
                this.TableLayoutPanel2.Controls.Add(ecs4[i], 4, i + 1);
                this.TableLayoutPanel3.Controls.Add(PLabels[i], 0, i + 1);
                this.TableLayoutPanel3.Controls.Add(pcs1[i], 1, i + 1);
                this.TableLayoutPanel3.Controls.Add(pcs2[i], 2, i + 1);
                this.TableLayoutPanel3.Controls.Add(pcs3[i], 3, i + 1);
                this.TableLayoutPanel3.Controls.Add(pcs4[i], 4, i + 1);
                this.TableLayoutPanel4.Controls.Add(BLabels[i], 0, i + 1);
                this.TableLayoutPanel4.Controls.Add(bcs1[i], 1, i + 1);
                this.TableLayoutPanel4.Controls.Add(bcs2[i], 2, i + 1);
            }
            this.TableLayoutPanel3.Controls.Add(new Label { Text = "Port 1 (dBm)", AutoSize = true }, 1, 0);
            this.TableLayoutPanel3.Controls.Add(new Label { Text = "Port 2 (dBm)", AutoSize = true }, 2, 0);
            this.TableLayoutPanel3.Controls.Add(new Label { Text = "Port 3 (dBm)", AutoSize = true }, 3, 0);
            this.TableLayoutPanel3.Controls.Add(new Label { Text = "Port 4 (dBm)", AutoSize = true }, 4, 0);
            this.TableLayoutPanel4.Controls.Add(new Label { Text = "CH1 bias", AutoSize = true }, 1, 0);
            this.TableLayoutPanel4.Controls.Add(new Label { Text = "CH2 bias", AutoSize = true }, 2, 0);

            // Bias supply configuration: one group per channel, then the soak/wait settings and the bias buttons.
            this.TableLayoutPanel5.Dock = DockStyle.Fill;
            this.TableLayoutPanel5.ColumnCount = 1;
            this.TableLayoutPanel5.AutoScroll = true;
            this.GroupBox2.Text = "CH1";
            this.GroupBox3.Text = "CH2";
            this.GroupBox2.AutoSize = true;
            this.GroupBox3.AutoSize = true;
            this.GroupBox2.Controls.Add(Row("Force", this.CH1_Force, "Voltage range", this.CH1_VoltageRange, "Current range", this.CH1_CurrentRange, "Voltage limit (V)", this.CH1_VoltageLimit, "Current limit (mA)", this.CH1_CurrentLimit, "Averages", this.CH1_Avg, "Set point", this.CH1_Bias_State_Set_Point, "Soak (V)", this.CH1SoakVolts));
            this.GroupBox3.Controls.Add(Row("Force", this.CH2_Force, "Voltage range", this.CH2_VoltageRange, "Current range", this.CH2_CurrentRange, "Voltage limit (V)", this.CH2_VoltageLimit, "Current limit (mA)", this.CH2_CurrentLimit, "Averages", this.CH2_Avg, "Set point", this.CH2_Bias_State_Set_Point, "Soak (V)", this.CH2SoakVolts));
            foreach (NumericUpDown n in new NumericUpDown[] { this.CH1_Avg, this.CH2_Avg, this.SoakTime, this.BiasTime })
            {
                n.Maximum = 1000000m;
            }
            this.CH1_Avg.Value = 1m;
            this.CH1_VoltageLimit.Value = 10m; this.CH2_VoltageLimit.Value = 10m;
            this.CH1_CurrentLimit.Value = 10m; this.CH2_CurrentLimit.Value = 10m;
            this.CH2_Avg.Value = 1m;
            this.CH1SoakVolts.Minimum = -20m; this.CH1SoakVolts.Maximum = 20m; this.CH1SoakVolts.DecimalPlaces = 2;
            this.CH2SoakVolts.Minimum = -20m; this.CH2SoakVolts.Maximum = 20m; this.CH2SoakVolts.DecimalPlaces = 2;
            this.BetaEstimateControl.Minimum = 1m; this.BetaEstimateControl.Maximum = 10000m; this.BetaEstimateControl.Value = 100m;
            this.ConfigureBiasSupply.Text = "Configure bias supply";
            this.SetBiasState.Text = "Set bias state";
            this.Button16.Text = "Read bias";
            this.Button17.Text = "Bias off";
            this.Button18.Text = "Safe bias state";
            foreach (Button b in new Button[] { this.ConfigureBiasSupply, this.SetBiasState, this.Button16, this.Button17, this.Button18 })
            {
                b.AutoSize = true;
            }
            this.TableLayoutPanel5.Controls.Add(this.GroupBox2);
            this.TableLayoutPanel5.Controls.Add(this.GroupBox3);
            this.TableLayoutPanel5.Controls.Add(Row("Soak type", this.SoakType, "Soak time (ms)", this.SoakTime, "Bias wait (ms)", this.BiasTime, "Beta estimate", this.BetaEstimateControl));
            FlowLayoutPanel BiasButtons = new FlowLayoutPanel { AutoSize = true };
            BiasButtons.Controls.AddRange(new Control[] { this.ConfigureBiasSupply, this.SetBiasState, this.Button16, this.Button17, this.Button18, this.Button15, this.MeasureAllFrontPanel });
            this.TableLayoutPanel5.Controls.Add(BiasButtons);
            FlowLayoutPanel BiasLabels = new FlowLayoutPanel { AutoSize = true };
            foreach (Label l in new Label[] { this.Label5, this.Label6, this.Label9, this.Label10, this.Label11, this.Label12, this.Label13, this.Label14, this.Label15, this.Label16, this.Label17, this.Label18, this.Label19, this.Label20, this.Label21, this.Label22, this.Label23, this.Label24, this.Label25, this.Label26, this.Label27 })
            {
                l.AutoSize = true;
                BiasLabels.Controls.Add(l);
            }
            this.TableLayoutPanel5.Controls.Add(BiasLabels);
            this.Bias_Config_Tab.Controls.Add(this.TableLayoutPanel5);

            // Documentation: free text saved with the menu and written into the .meas file.
            this.DescriptionTextBox.Multiline = true;
            this.DescriptionTextBox.ScrollBars = ScrollBars.Both;
            this.DescriptionTextBox.Dock = DockStyle.Fill;
            this.Documentation_Tab.Controls.Add(this.DescriptionTextBox);

            this.Controls.Add(this.TabControl1);
            this.Controls.Add(this.StatusStrip1);
            this.Controls.Add(this.MenuStrip1);
            this.MainMenuStrip = this.MenuStrip1;
            this.ClientSize = new Size(860, 640);
            this.Text = "PNA Grabber";
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        /// <summary>
        /// Shared shape of the four slot grids. Columns counts the slot label plus the data
        /// columns: 5 for the measurement, E-Cal and power grids and 3 for the bias grid.
        /// </summary>
        private static void SetupGrid(TableLayoutPanel Grid, int Columns)
        {
            // Fill plus AutoScroll lets the grid scroll instead of clipping rows when the tab is
            // shorter than its 15 rows.
            Grid.Dock = DockStyle.Fill;
            Grid.AutoScroll = true;
            Grid.ColumnCount = Columns;
            // Row 0 is for headers and rows 1 to 14 are for the slots, which matches the i + 1 row
            // index InitializeComponent uses when it places each slot's controls.
            Grid.RowCount = 15;
        }

        /// <summary>
        /// A row of captioned controls: caption, control, caption, control...
        /// </summary>
        private static FlowLayoutPanel Row(params object[] CaptionsAndControls)
        {
            // AutoSize with Dock Fill lets the row take its content's height inside the GroupBox
            // or TableLayoutPanel5 cell that holds it; the flow panel wraps pairs onto a new line
            // when the width runs out.
            FlowLayoutPanel Panel = new FlowLayoutPanel { AutoSize = true, Dock = DockStyle.Fill };
            // Steps through the arguments in pairs; the i + 1 < Length test drops a trailing
            // caption that has no control, so Row("A", x, "B") yields one pair. Each channel group
            // passes 16 arguments, giving 8 caption and control pairs.
            for (int i = 0; i + 1 < CaptionsAndControls.Length; i += 2)
            {
                // A caption that is not a string, or a control that does not derive from Control,
                // makes these casts throw InvalidCastException; the 6 px top padding pushes the
                // caption's text down to sit level with the taller control beside it.
                Panel.Controls.Add(new Label { Text = (string)CaptionsAndControls[i], AutoSize = true, Padding = new Padding(0, 6, 0, 0) });
                // A control has only one parent, so adding it here takes it out of any container
                // it was in before.
                Panel.Controls.Add((Control)CaptionsAndControls[i + 1]);
            }
            // Returned without a parent; the caller adds it to a GroupBox or to TableLayoutPanel5.
            return Panel;
        }
    }
}
