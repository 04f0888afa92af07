' Builds the form's whole input interface when it loads, then optionally runs a calibration from
' the command line. The user-DLL path is resolved first, and the calibration-engine list is filled
' with the built-in entries followed by names reported by that DLL. Each tab then gets file-list
' controls, each limited to its own extension array and all wired to one shared delegate that
' calls CallWhenNewFileAdded when files are dropped. Tab icons are assigned and default selections
' are made before SuspendChangeHandler is cleared. Command-line arguments are parsed for a menu
' file and a run flag, the file is opened, and port, pull-down, frequency and VNA-type state are
' refreshed. In run mode the form calibrates, prints its status text and closes.
Imports CustomFormControls

Partial Public Class VNAUncertainty
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles the form's Load event, so every control created below exists before any menu file is
    ''' opened or any command-line run starts.
    ''' </summary>
    Private Sub ExplorerStyleViewer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs on the designer-built menus before any of the list controls below are created and
        ' added.
        CustomFormControls.MenuModule.CheckOnClickWithSubMenus(Me)

        ' Get the path of the DLL

        If Not String.IsNullOrEmpty(OutsideDLLPath) Then
            ' A folder path D given from outside becomes D\UserDLL.dll; the file name is fixed, so
            ' only the folder can vary.
            DLLPath = OutsideDLLPath + "\UserDLL.dll"
        Else
            ' Without an outside path, the DLL is expected next to the executable.
            DLLPath = Application.StartupPath + "\UserDLL.dll"
        End If

        ' Get the path of the help file
        HelpProvider1.HelpNamespace = Application.StartupPath + "\PELSALIO Microwave Uncertainty Framework.chm"

        ' This delegate is called whenever drag and drop events occur.
        Dim itemsAddedSubroutine As New CustomFormControls.MakeDelegate(AddressOf CallWhenNewFileAdded)

        ' Initialize the various controls.
        VNANumberOfPorts.SelectedIndex = 0
        ' SelectedIndex 0 picks the first designer item; an empty item list here would throw
        ' ArgumentOutOfRangeException.
        VNADataType.SelectedIndex = 0

        ' Add the name of the calibration engine
        CalibrationEngine.Items.Clear()
        ' The seven built-in engines take indices 0 to 6 in this order, and DLL-supplied names
        ' follow from index 7, so inserting or reordering entries here shifts every later index.
        CalibrationEngine.Items.Add("Orthogonal-Distance Regression (StatistiCAL)")
        CalibrationEngine.Items.Add("Short-Open-Load-Thru (SOLT) Calibration Algorithm")
        CalibrationEngine.Items.Add("Levenberg-Marquardt Calibration Algorithm")
        CalibrationEngine.Items.Add("Short-Open-Load (SOL) One-Port Calibration Algorithm")
        CalibrationEngine.Items.Add("Wave-Martix Calibration Algorithm")
        CalibrationEngine.Items.Add("MultiLine TRL")
        CalibrationEngine.Items.Add("Least-Squares Series-Resistor Algorithm")

        ' If the user had add any user DLL, get all of the classes within the DLLs.
        ' It is assumed that each DLL holds just one type of List, and that list
        ' is called UserDLL.dll
        Dim DLL As Object = MenuModule.GetObjectInDLL("UserDLL.UserDLLList", DLLPath)

        ' Get the names of all of the classes within the DLL
        Dim arr() As String = DLL.CalibrationEngineList

        ' Add the DLLs to the list of classes.
        For kk As Integer = 0 To arr.Count - 1
            ' DLL is a late-bound Object, so CalibrationEngineList is resolved at run time, and a
            ' type without that member fails here rather than at compile time. Each returned name
            ' is appended after the built-in engines. An empty array adds nothing.
            CalibrationEngine.Items.Add(arr(kk))
        Next

        ' The selection is set only after all entries are in, so index 0 is always the first
        ' built-in engine, whatever the DLL supplied.
        CalibrationEngine.SelectedIndex = 0
        ' **************************************************************************
        ' This block of code initialize the FLV_FixedDetailsList controls which are
        ' used to hold other file references.

        Dim supported = New String() {".parameter", ".sumofparameters", ".meas"}
        ' Accepts .parameter, .sumofparameters and .meas files. Its width is copied from Panel1
        ' once at load and no Dock is set, so it does not follow later panel resizing.
        flvCapacitance = New CustomFormControls.FLV_FixedDetailsList(supported, False)
        flvCapacitance.Width = Panel1.Width
        flvCapacitance.CallbackDelegate = itemsAddedSubroutine
        flvCapacitance.ToolTipText = "The capacitance per unit length of the transmission-line standards"
        flvCapacitance.Text = "The capacitance per unit length of the transmission-line standards"
        flvCapacitance.UpdateToolTipText = False
        ' This Name string is repeated as the only entry of tabNameList below, so the two strings
        ' must be changed together.
        flvCapacitance.Name = "TLCapacitance"
        flvCapacitance.AllowDuplicates = True
        flvCapacitance.Tag = "MenuItemNew"
        flvCapacitance.AllowDrop = True
        Panel1.Controls.Add(flvCapacitance)

        ' Create the name list
        Dim tabNameList = New String() {"TLCapacitance"}
        ' Assigned after Name so that the list holds a single entry equal to the control's own
        ' Name.
        flvCapacitance.NameList = tabNameList

        ' This block of code initializes the FLV_VariableIconList lists which are
        ' used to create file trees.

        Dim namesArray = New String() {".s2p", ".meas", ".meas_archive", ".model", ".model_archive", ".cascade", ".cascade_archive"}
        ' Ten slots, 0 to 9. The loop fills slots 0 to 7 with .w1p to .w8p (kk = 3 writes ".w3p"
        ' into slot 2), and slots 8 and 9 get the .meas pair.
        Dim namesArray2 = New String(9) {}
        For kk As Integer = 1 To 8
            namesArray2(kk - 1) = ".w" + kk.ToString + "p"
        Next
        namesArray2(8) = ".meas"
        namesArray2(9) = ".meas_archive"
        ' Used for the calibrated power-meter and phase-reference readings, which take a one-port
        ' wave file, a .power file or a .meas file.
        Dim namesArray3 = New String() {".w1p", ".power", ".meas", ".meas_archive"}

        ' Create nested folder views in the power-meter efficiency tabs
        Dim efficiencyNamesList = New String() {".meas", ".meas_archive", ".complex"}
        ' The efficiency lists are docked Fill, while every other list in this method is docked
        ' Left with an explicit width. Both efficiency lists share efficiencyNamesList.
        flvBeforePMEfficiency = New CustomFormControls.FLV_VariableIconList(efficiencyNamesList)
        flvBeforePMEfficiency.AcceptOnlyOne = True
        flvBeforePMEfficiency.Dock = System.Windows.Forms.DockStyle.Fill
        flvBeforePMEfficiency.CallbackDelegate = itemsAddedSubroutine
        flvBeforePMEfficiency.ToolTipText = "Power-meter efficiency (.complex)"
        flvBeforePMEfficiency.Text = "PM efficiency"
        flvBeforePMEfficiency.Name = "BeforePMEfficiencyComplex"
        flvBeforePMEfficiency.Tag = "MenuItemNew"
        flvBeforePMEfficiency.AllowDuplicates = True
        BeforeEfficiencyBox.Controls.Add(flvBeforePMEfficiency)

        flvAfterPMEfficiency = New CustomFormControls.FLV_VariableIconList(efficiencyNamesList)
        flvAfterPMEfficiency.AcceptOnlyOne = True
        flvAfterPMEfficiency.Dock = System.Windows.Forms.DockStyle.Fill
        flvAfterPMEfficiency.CallbackDelegate = itemsAddedSubroutine
        flvAfterPMEfficiency.ToolTipText = "Power-meter efficiency (.complex)"
        flvAfterPMEfficiency.Text = "PM efficiency"
        flvAfterPMEfficiency.Name = "AfterPMEfficiencyComplex"
        flvAfterPMEfficiency.Tag = "MenuItemNew"
        flvAfterPMEfficiency.AllowDuplicates = True
        AfterEfficiencyBox.Controls.Add(flvAfterPMEfficiency)


        ' Create the tree views in the before-calibration items
        flvBeforePMMeasurement = New CustomFormControls.FLV_VariableIconList(namesArray2)
        ' In both the before and the after groups, the measurement and reading lists set
        ' AcceptOnlyOne, while the adapter and mismatch lists leave it unset and set HScrollWidth
        ' instead.
        flvBeforePMMeasurement.AcceptOnlyOne = True
        flvBeforePMMeasurement.Dock = System.Windows.Forms.DockStyle.Left
        flvBeforePMMeasurement.Width = BeforePanelPMMeasurement.Width
        flvBeforePMMeasurement.CallbackDelegate = itemsAddedSubroutine
        flvBeforePMMeasurement.ToolTipText = "Raw .w1p power-meter measurement"
        flvBeforePMMeasurement.Text = "Raw power-meter measurement."
        flvBeforePMMeasurement.Name = "BeforePMMeasurementW1P"
        flvBeforePMMeasurement.Tag = "MenuItemNew"
        flvBeforePMMeasurement.AllowDuplicates = True
        BeforePanelPMMeasurement.Controls.Add(flvBeforePMMeasurement)

        ' Adapter and mismatch lists use namesArray, so they take .s2p files as well as model,
        ' cascade and measurement files with their archives. HScrollWidth and Width are both taken
        ' from the host panel's width at load time.
        flvBeforePMAdapter = New CustomFormControls.FLV_VariableIconList(namesArray)
        flvBeforePMAdapter.Dock = System.Windows.Forms.DockStyle.Left
        flvBeforePMAdapter.HScrollWidth = BeforePanelPMAdapter.Width
        flvBeforePMAdapter.Width = BeforePanelPMAdapter.Width
        flvBeforePMAdapter.CallbackDelegate = itemsAddedSubroutine
        flvBeforePMAdapter.ToolTipText = "Drag and drop adapter models into this box."
        flvBeforePMAdapter.Text = "Power-meter adapter."
        flvBeforePMAdapter.Name = "BeforePMAdapterS2P"
        flvBeforePMAdapter.Tag = "MenuItemNew"
        flvBeforePMAdapter.AllowDuplicates = True
        BeforePanelPMAdapter.Controls.Add(flvBeforePMAdapter)

        flvBeforePMMismatch = New CustomFormControls.FLV_VariableIconList(namesArray)
        flvBeforePMMismatch.Dock = System.Windows.Forms.DockStyle.Left
        flvBeforePMMismatch.HScrollWidth = BeforePanelPMMismatch.Width
        flvBeforePMMismatch.Width = BeforePanelPMMismatch.Width
        flvBeforePMMismatch.CallbackDelegate = itemsAddedSubroutine
        flvBeforePMMismatch.ToolTipText = "Power-meter reflection coefficient in S11 of .s2p file"
        flvBeforePMMismatch.Text = "Power-meter mismatch."
        flvBeforePMMismatch.Name = "BeforePMMismatchS2P"
        flvBeforePMMismatch.Tag = "MenuItemNew"
        flvBeforePMMismatch.AllowDuplicates = True
        BeforePanelPMMismatch.Controls.Add(flvBeforePMMismatch)

        flvBeforePM = New CustomFormControls.FLV_VariableIconList(namesArray3)
        flvBeforePM.AcceptOnlyOne = True
        flvBeforePM.Dock = System.Windows.Forms.DockStyle.Left
        flvBeforePM.Width = BeforePanelPM.Width
        flvBeforePM.CallbackDelegate = itemsAddedSubroutine
        flvBeforePM.ToolTipText = "Calibrated .w1p or .power power-meter reading"
        flvBeforePM.Text = "Power-meter reading."
        flvBeforePM.Name = "BeforePMW1P"
        flvBeforePM.Tag = "MenuItemNew"
        flvBeforePM.AllowDuplicates = True
        BeforePanelPM.Controls.Add(flvBeforePM)

        ' The phase-reference (HPR) lists follow the power-meter pattern: the measurement list
        ' uses namesArray2, the adapter and mismatch lists use namesArray, and the reading list
        ' uses namesArray3.
        flvBeforeHPRMeasurement = New CustomFormControls.FLV_VariableIconList(namesArray2)
        flvBeforeHPRMeasurement.Dock = System.Windows.Forms.DockStyle.Left
        flvBeforeHPRMeasurement.AcceptOnlyOne = True
        flvBeforeHPRMeasurement.Width = BeforePanelHPRMeasurement.Width
        flvBeforeHPRMeasurement.CallbackDelegate = itemsAddedSubroutine
        flvBeforeHPRMeasurement.ToolTipText = "Raw .w1p HPR measurement."
        flvBeforeHPRMeasurement.Text = "Raw phase measurement."
        flvBeforeHPRMeasurement.Name = "BeforeHPRMeasurementW1P"
        flvBeforeHPRMeasurement.Tag = "MenuItemNew"
        flvBeforeHPRMeasurement.AllowDuplicates = True
        BeforePanelHPRMeasurement.Controls.Add(flvBeforeHPRMeasurement)

        flvBeforeHPRAdapter = New CustomFormControls.FLV_VariableIconList(namesArray)
        flvBeforeHPRAdapter.Dock = System.Windows.Forms.DockStyle.Left
        flvBeforeHPRAdapter.HScrollWidth = BeforePanelHPRAdapter.Width
        flvBeforeHPRAdapter.Width = BeforePanelHPRAdapter.Width
        flvBeforeHPRAdapter.CallbackDelegate = itemsAddedSubroutine
        flvBeforeHPRAdapter.ToolTipText = "Drag and drop adapter models into this box."
        flvBeforeHPRAdapter.Text = "HPR adapter."
        flvBeforeHPRAdapter.Name = "BeforeHPRAdapterS2P"
        flvBeforeHPRAdapter.Tag = "MenuItemNew"
        flvBeforeHPRAdapter.AllowDuplicates = True
        BeforePanelHPRAdapter.Controls.Add(flvBeforeHPRAdapter)

        flvBeforeHPRMismatch = New CustomFormControls.FLV_VariableIconList(namesArray)
        flvBeforeHPRMismatch.Dock = System.Windows.Forms.DockStyle.Left
        flvBeforeHPRMismatch.HScrollWidth = BeforePanelHPRMismatch.Width
        flvBeforeHPRMismatch.Width = BeforePanelHPRMismatch.Width
        flvBeforeHPRMismatch.CallbackDelegate = itemsAddedSubroutine
        flvBeforeHPRMismatch.ToolTipText = "HPR reflection coefficient in S11 fo .s2p file"
        flvBeforeHPRMismatch.Text = "Power-meter adapter."
        flvBeforeHPRMismatch.Name = "BeforeHPRMismatchS2P"
        flvBeforeHPRMismatch.Tag = "MenuItemNew"
        flvBeforeHPRMismatch.AllowDuplicates = True
        BeforePanelHPRMismatch.Controls.Add(flvBeforeHPRMismatch)

        flvBeforeHPR = New CustomFormControls.FLV_VariableIconList(namesArray3)
        flvBeforeHPR.Dock = System.Windows.Forms.DockStyle.Left
        flvBeforeHPR.AcceptOnlyOne = True
        flvBeforeHPR.Width = BeforePanelHPR.Width
        flvBeforeHPR.CallbackDelegate = itemsAddedSubroutine
        flvBeforeHPR.ToolTipText = "Calibrated phase-reference values (.w1p b-wave or .complex)"
        flvBeforeHPR.Text = "Phase reference"
        flvBeforeHPR.Name = "BeforeHPRW1P"
        flvBeforeHPR.Tag = "MenuItemNew"
        flvBeforeHPR.AllowDuplicates = True
        BeforePanelHPR.Controls.Add(flvBeforeHPR)

        ' Create the tree structures in after-calibration items.
        flvAfterPMMeasurement = New CustomFormControls.FLV_VariableIconList(namesArray2)
        flvAfterPMMeasurement.Dock = System.Windows.Forms.DockStyle.Left
        flvAfterPMMeasurement.AcceptOnlyOne = True
        flvAfterPMMeasurement.Width = AfterPanelPMMeasurement.Width
        flvAfterPMMeasurement.CallbackDelegate = itemsAddedSubroutine
        flvAfterPMMeasurement.ToolTipText = "Raw .w1p or .power power-meter measurement."
        flvAfterPMMeasurement.Text = "Raw power-meter measurement."
        flvAfterPMMeasurement.Name = "AfterPMMeasurementW1P"
        flvAfterPMMeasurement.Tag = "MenuItemNew"
        flvAfterPMMeasurement.AllowDuplicates = True
        AfterPanelPMMeasurement.Controls.Add(flvAfterPMMeasurement)

        flvAfterPMAdapter = New CustomFormControls.FLV_VariableIconList(namesArray)
        flvAfterPMAdapter.Dock = System.Windows.Forms.DockStyle.Left
        flvAfterPMAdapter.HScrollWidth = AfterPanelPMAdapter.Width
        flvAfterPMAdapter.Width = AfterPanelPMAdapter.Width
        flvAfterPMAdapter.CallbackDelegate = itemsAddedSubroutine
        flvAfterPMAdapter.ToolTipText = "Drag and drop adapter models into this box."
        flvAfterPMAdapter.Text = "Power-meter adapter."
        flvAfterPMAdapter.Name = "AfterPMAdapterS2P"
        flvAfterPMAdapter.Tag = "MenuItemNew"
        flvAfterPMAdapter.AllowDuplicates = True
        AfterPanelPMAdapter.Controls.Add(flvAfterPMAdapter)

        flvAfterPMMismatch = New CustomFormControls.FLV_VariableIconList(namesArray)
        flvAfterPMMismatch.Dock = System.Windows.Forms.DockStyle.Left
        flvAfterPMMismatch.HScrollWidth = AfterPanelPMMismatch.Width
        flvAfterPMMismatch.Width = AfterPanelPMMismatch.Width
        flvAfterPMMismatch.CallbackDelegate = itemsAddedSubroutine
        flvAfterPMMismatch.ToolTipText = "Power-meter reflection coefficient in S11 of .s2p file"
        flvAfterPMMismatch.Text = "Power-meter adapter."
        flvAfterPMMismatch.Name = "AfterPMMismatchS2P"
        flvAfterPMMismatch.Tag = "MenuItemNew"
        flvAfterPMMismatch.AllowDuplicates = True
        AfterPanelPMMismatch.Controls.Add(flvAfterPMMismatch)

        flvAfterPM = New CustomFormControls.FLV_VariableIconList(namesArray3)
        flvAfterPM.Dock = System.Windows.Forms.DockStyle.Left
        flvAfterPM.AcceptOnlyOne = True
        flvAfterPM.Width = AfterPanelPM.Width
        flvAfterPM.CallbackDelegate = itemsAddedSubroutine
        flvAfterPM.ToolTipText = "Calibrated power-meter reading (.w1p a-wave or .complex)"
        flvAfterPM.Text = "Power-meter reading."
        flvAfterPM.Name = "AfterPMW1P"
        flvAfterPM.Tag = "MenuItemNew"
        flvAfterPM.AllowDuplicates = True
        AfterPanelPM.Controls.Add(flvAfterPM)

        flvAfterHPRMeasurement = New CustomFormControls.FLV_VariableIconList(namesArray2)
        flvAfterHPRMeasurement.Dock = System.Windows.Forms.DockStyle.Left
        flvAfterHPRMeasurement.AcceptOnlyOne = True
        flvAfterHPRMeasurement.Width = AfterPanelHPRMeasurement.Width
        flvAfterHPRMeasurement.CallbackDelegate = itemsAddedSubroutine
        flvAfterHPRMeasurement.ToolTipText = "Raw .w1p phase measurement"
        flvAfterHPRMeasurement.Text = "Raw phase measurement."
        flvAfterHPRMeasurement.Name = "AfterHPRMeasurementW1P"
        flvAfterHPRMeasurement.Tag = "MenuItemNew"
        flvAfterHPRMeasurement.AllowDuplicates = True
        AfterPanelHPRMeasurement.Controls.Add(flvAfterHPRMeasurement)

        flvAfterHPRAdapter = New CustomFormControls.FLV_VariableIconList(namesArray)
        flvAfterHPRAdapter.Dock = System.Windows.Forms.DockStyle.Left
        flvAfterHPRAdapter.HScrollWidth = AfterPanelHPRAdapter.Width
        flvAfterHPRAdapter.Width = AfterPanelHPRAdapter.Width
        flvAfterHPRAdapter.CallbackDelegate = itemsAddedSubroutine
        flvAfterHPRAdapter.ToolTipText = "Drag and drop adapter models into this box."
        flvAfterHPRAdapter.Text = "HPR adapter."
        flvAfterHPRAdapter.Name = "AfterHPRAdapterS2P"
        flvAfterHPRAdapter.Tag = "MenuItemNew"
        flvAfterHPRAdapter.AllowDuplicates = True
        AfterPanelHPRAdapter.Controls.Add(flvAfterHPRAdapter)

        flvAfterHPRMismatch = New CustomFormControls.FLV_VariableIconList(namesArray)
        flvAfterHPRMismatch.Dock = System.Windows.Forms.DockStyle.Left
        flvAfterHPRMismatch.HScrollWidth = AfterPanelHPRMismatch.Width
        flvAfterHPRMismatch.Width = AfterPanelHPRMismatch.Width
        flvAfterHPRMismatch.CallbackDelegate = itemsAddedSubroutine
        flvAfterHPRMismatch.ToolTipText = "HPR reflection coefficient in S11 of .s2p file"
        flvAfterHPRMismatch.Text = "Power-meter adapter."
        flvAfterHPRMismatch.Name = "AfterHPRMismatchS2P"
        flvAfterHPRMismatch.Tag = "MenuItemNew"
        flvAfterHPRMismatch.AllowDuplicates = True
        AfterPanelHPRMismatch.Controls.Add(flvAfterHPRMismatch)

        flvAfterHPR = New CustomFormControls.FLV_VariableIconList(namesArray3)
        flvAfterHPR.Dock = System.Windows.Forms.DockStyle.Left
        flvAfterHPR.AcceptOnlyOne = True
        flvAfterHPR.Width = AfterPanelHPR.Width
        flvAfterHPR.CallbackDelegate = itemsAddedSubroutine
        flvAfterHPR.ToolTipText = "Calibrated .w1p b-wave or .complex phase-reference values"
        flvAfterHPR.Text = "Phase reference values"
        flvAfterHPR.Name = "AfterHPRW1P"
        flvAfterHPR.Tag = "MenuItemNew"
        flvAfterHPR.AllowDuplicates = True
        AfterPanelHPR.Controls.Add(flvAfterHPR)


        ' Holds the same seven extensions as namesArray in a different order and is used only by
        ' the port lists.
        Dim namesArray5 = New String() {".model", ".meas", ".cascade", ".model_archive", ".cascade_archive", ".meas_archive", ".s2p"}

        ' This block of code creates the Port and DUTPort FLV_VariableIconList lists.
        For kk As Integer = 0 To 7
            ' Slot kk serves port kk + 1, so Name runs from Port1 to Port8. flvPort and flvDUTPort
            ' must each have at least eight slots or this loop fails at kk = 7.
            flvPort(kk) = New CustomFormControls.FLV_VariableIconList(namesArray5)
            flvPort(kk).Dock = System.Windows.Forms.DockStyle.Left
            flvPort(kk).HScrollWidth = PanelTP1.Width
            flvPort(kk).Width = PanelTP1.Width
            flvPort(kk).CallbackDelegate = itemsAddedSubroutine
            flvPort(kk).ToolTipText = "Drag and drop models, cascades, or corrected measurements into this menu"
            flvPort(kk).Text = "File View of port " + (kk + 1).ToString + " cable and testport"
            flvPort(kk).Name = "Port" + (kk + 1).ToString
            flvPort(kk).Tag = "MenuItemNew"
            flvPort(kk).AllowDuplicates = True
            ' Every port list is parented to PanelTP3 here, but the Controls.Add calls after the
            ' loop move each one, because a WinForms control belongs to only one Controls
            ' collection at a time. The DUT lists are not parented inside the loop.
            PanelTP3.Controls.Add(flvPort(kk))

            flvDUTPort(kk) = New CustomFormControls.FLV_VariableIconList(namesArray5)
            flvDUTPort(kk).Dock = System.Windows.Forms.DockStyle.Left
            flvDUTPort(kk).HScrollWidth = PanelDUT1.Width
            flvDUTPort(kk).Width = PanelDUT1.Width
            flvDUTPort(kk).CallbackDelegate = itemsAddedSubroutine
            flvDUTPort(kk).ToolTipText = "Drag and drop models, cascades, or corrected measurements into this menu"
            flvDUTPort(kk).Text = "File View of port " + (kk + 1).ToString + " cable and DUT port"
            flvDUTPort(kk).Name = "DUTPort" + (kk + 1).ToString
            flvDUTPort(kk).Tag = "MenuItemNew"
            flvDUTPort(kk).AllowDuplicates = True
        Next

        ' Pairs list kk with panel kk + 1. For example, flvPort(2) and flvDUTPort(2) end up in
        ' PanelTP3 and PanelDUT3.
        PanelTP1.Controls.Add(flvPort(0))
        PanelDUT1.Controls.Add(flvDUTPort(0))
        PanelTP2.Controls.Add(flvPort(1))
        PanelDUT2.Controls.Add(flvDUTPort(1))
        PanelTP3.Controls.Add(flvPort(2))
        PanelDUT3.Controls.Add(flvDUTPort(2))
        PanelTP4.Controls.Add(flvPort(3))
        PanelDUT4.Controls.Add(flvDUTPort(3))
        PanelTP5.Controls.Add(flvPort(4))
        PanelDUT5.Controls.Add(flvDUTPort(4))
        PanelTP6.Controls.Add(flvPort(5))
        PanelDUT6.Controls.Add(flvDUTPort(5))
        PanelTP7.Controls.Add(flvPort(6))
        PanelDUT7.Controls.Add(flvDUTPort(6))
        PanelTP8.Controls.Add(flvPort(7))
        PanelDUT8.Controls.Add(flvDUTPort(7))

        ' Thirty-eight slots: six fixed extensions plus two per port count from 1 to 16. Iteration
        ' kk writes slots 6 + 2(kk − 1) and 7 + 2(kk − 1), so kk = 1 fills 6 and 7 with .s1p and
        ' .w1p, and kk = 16 fills 36 and 37 with .s16p and .w16p.
        Dim namesArray6 = New String(37) {}
        namesArray6(0) = ".raw"
        namesArray6(1) = ".nrm"
        namesArray6(2) = ".txt"
        namesArray6(3) = ".meas"
        namesArray6(4) = ".mdf"
        namesArray6(5) = ".mdif"
        For kk As Integer = 1 To 16
            namesArray6(6 + 2 * (kk - 1)) = ".s" + kk.ToString + "p"
            namesArray6(7 + 2 * (kk - 1)) = ".w" + kk.ToString + "p"
        Next
        ' This block of code creates the DUTMeasurements Details list which 
        ' allows a listing of different files extentions.
        flvDUT = New FLV_VariableDetailsList(namesArray6, Nothing, Nothing, True)
        ' Built with only the primary extension array and Nothing for the other two.
        ' AllowDuplicates is False here and for flvPost, unlike the calibration lists.
        flvDUT.Width = GroupBox7.Width
        flvDUT.CallbackDelegate = itemsAddedSubroutine
        flvDUT.ToolTipText = "Drag and drop uncorrected measurements or cascades into this menu"
        flvDUT.Text = "File View of the raw measurements"
        flvDUT.Name = "DUTMeasurements"
        flvDUT.Tag = "MenuItemNew"
        flvDUT.AllowDuplicates = False
        ' SetUpList is called after every property is assigned, the same order used for each
        ' FLV_VariableDetailsList in this method.
        flvDUT.SetUpList()
        GroupBox7.Controls.Add(flvDUT)

        ' Six extensions, each listed next to its _archive form.
        Dim postNamesArray = New String(5) {}
        postNamesArray(0) = ".post"
        postNamesArray(1) = ".post_archive"
        postNamesArray(2) = ".combine"
        postNamesArray(3) = ".combine_archive"
        postNamesArray(4) = ".vnauncert"
        postNamesArray(5) = ".vnauncert_archive"
        ' This block of code creates the PostProcessing Details list which 
        ' allows a listing of different files extentions.
        flvPost = New FLV_VariableDetailsList(postNamesArray, Nothing, Nothing, True)
        flvPost.Width = GroupBox11.Width
        flvPost.CallbackDelegate = itemsAddedSubroutine
        flvPost.ToolTipText = "Drag and drop post processors and combine processors into this menu"
        flvPost.Text = "File View of the post processors"
        flvPost.Name = "PostProcessors"
        flvPost.Tag = "MenuItemNew"
        flvPost.AllowDuplicates = False
        flvPost.SetUpList()
        GroupBox11.Controls.Add(flvPost)

        ' Also used as the third argument of both calibration lists.
        Dim before_tabNameList = New String() {".parameter", ".sumofparameters"}

        ' Uses the same 38-slot layout and per-port loop as namesArray6, but the six fixed slots
        ' differ: .mdf and .mdif are absent, and .cascade_uncal and .meas_archive are present.
        Dim namesArrayGroupBefore = New String(37) {}
        namesArrayGroupBefore(0) = ".raw"
        namesArrayGroupBefore(1) = ".nrm"
        namesArrayGroupBefore(2) = ".cascade_uncal"
        namesArrayGroupBefore(3) = ".txt"
        namesArrayGroupBefore(4) = ".meas"
        namesArrayGroupBefore(5) = ".meas_archive"
        For kk As Integer = 1 To 16
            namesArrayGroupBefore(6 + 2 * (kk - 1)) = ".s" + kk.ToString + "p"
            namesArrayGroupBefore(7 + 2 * (kk - 1)) = ".w" + kk.ToString + "p"
        Next

        ' Same extensions as namesArray5, reordered with .cascade first.
        Dim namesArrayFinal = New String() {".cascade", ".model", ".meas", ".cascade_archive", ".model_archive", ".meas_archive", ".s2p"}

        ' This block of code creates the BeforeCalibration Details list.
        flvBeforeCalibration = New FLV_VariableDetailsList(namesArrayFinal, namesArrayGroupBefore, before_tabNameList, False)
        flvBeforeCalibration.Width = GroupBox1.Width
        flvBeforeCalibration.CallbackDelegate = itemsAddedSubroutine
        flvBeforeCalibration.ToolTipText = "Drag and drop standards and their measuremements into this menu"
        ' UpdateToolTipText is True for both calibration lists, while the capacitance list sets it
        ' False.
        flvBeforeCalibration.UpdateToolTipText = True
        flvBeforeCalibration.Text = "File View of the before calibration"
        flvBeforeCalibration.Name = "BeforeCalibration"
        flvBeforeCalibration.Tag = "MenuItemNew"
        flvBeforeCalibration.AllowDuplicates = True
        flvBeforeCalibration.SetUpList()
        GroupBox1.Controls.Add(flvBeforeCalibration)

        'This block of code creates the AfterCalibration Details list.
        flvAfterCalibration = New FLV_VariableDetailsList(namesArrayFinal, namesArrayGroupBefore, before_tabNameList, False)
        flvAfterCalibration.Width = GroupBox6.Width
        flvAfterCalibration.CallbackDelegate = itemsAddedSubroutine
        flvAfterCalibration.ToolTipText = "Drag and drop standards and their measuremements into this menu"
        flvAfterCalibration.Text = "File View of the after calibration"
        flvAfterCalibration.UpdateToolTipText = True
        flvAfterCalibration.Name = "AfterCalibration"
        flvAfterCalibration.Tag = "MenuItemNew"
        flvAfterCalibration.AllowDuplicates = True
        flvAfterCalibration.SetUpList()
        GroupBox6.Controls.Add(flvAfterCalibration)


        ' Create the image lists
        Dim imgList As New ImageList
        ' Assumes icon is 16 pixels by 16 pixels
        Dim bmp As Bitmap = New Icon(My.Resources.MonteCarlo, 16, 16).ToBitmap
        ' This block of code adds icons over and above the icons used in the 
        ' FLV_VariableIconList controls.  The icons added here appear on the
        ' tab-pages.
        imgList.Images.Add(bmp)
        ' Images are added in a fixed order: Monte Carlo at 0, interface at 1, measurement at 2
        ' and post processor at 3. The ImageIndex values below refer to these positions, so adding
        ' or reordering images shifts the tab icons.
        Dim bmp2 As Bitmap = New Icon(My.Resources._Interface, 16, 16).ToBitmap
        imgList.Images.Add(bmp2)
        Dim bmp3 As Bitmap = New Icon(My.Resources.Measurement, 16, 16).ToBitmap
        imgList.Images.Add(bmp3)
        Dim bmp4 As Bitmap = New Icon(My.Resources.PostProcessor, 16, 16).ToBitmap
        imgList.Images.Add(bmp4)
        ' This block of code assigns order which the tabPages are called.
        TabControl1.ImageList = imgList
        ' Tabs 0 and 1 use image 0, tabs 2 and 3 use image 1, tab 4 uses image 2 and tab 5 uses
        ' image 3. TabControl1 must have at least six pages or these lines throw.
        TabControl1.TabPages(0).ImageIndex = 0
        TabControl1.TabPages(1).ImageIndex = 0
        TabControl1.TabPages(2).ImageIndex = 1
        TabControl1.TabPages(3).ImageIndex = 1
        TabControl1.TabPages(4).ImageIndex = 2
        TabControl1.TabPages(5).ImageIndex = 3


        ' These three pull-downs default to their first designer item, so they need at least one
        ' entry each.
        LSNA_Before_After.SelectedIndex = 0
        PM_Port.SelectedIndex = 0
        HPR_Port.SelectedIndex = 0

        ' Cleared only after every default selection and control above is in place.
        SuspendChangeHandler = False

        ' Each argument that is not a run flag is appended with a single space between parts,
        ' which rebuilds a path split at its spaces. For example, the arguments My, Menu.txt and
        ' -r give textFilePath = "My Menu.txt" and set runAndClose. A flag can appear anywhere in
        ' the list.
        Dim textFilePath As String = ""

        For Each s As String In My.Application.CommandLineArgs

            If s = "-r" Or s = "--run" Or s = "/r" Then
                runAndClose = True
            Else
                If Not textFilePath = "" Then
                    textFilePath = textFilePath + " "
                End If
                textFilePath = textFilePath + s
            End If
        Next

        ' If the joined arguments do not name an existing file, no menu is opened and the defaults
        ' set above remain.
        If My.Computer.FileSystem.FileExists(textFilePath) Then
            myOpenMenu(textFilePath)
            ' Copies the enabled state of the re-initialize menu item after the file is loaded. It
            ' is read again after the port and pull-down refreshes, so the flag ends up matching
            ' that item's state at the end of setup.
            ThisMenuHasBeenInitialized = ReInitializeCalibrationEngineToolStripMenuItem.Enabled
        End If

        ' The error-list menu item starts disabled on every load, whether or not a file was
        ' opened.
        ViewErrorListToolStripMenuItem.Enabled = False
        ' Called after the file load, whether or not one happened, so it runs on either loaded or
        ' default settings.
        UpdateNumberOfPorts()
        InitializePullDown()
        If My.Computer.FileSystem.FileExists(textFilePath) Then
            ThisMenuHasBeenInitialized = ReInitializeCalibrationEngineToolStripMenuItem.Enabled
        End If
        ' Run after the file load and the refreshes, so any state those steps set is in place
        ' before these calls.
        CheckFrequencies()
        setVNAType()

        ' Run mode does not depend on a file having been found; the flag alone triggers the
        ' calibration.
        If (runAndClose) Then
            RunCalibration(0)
            ' The status label's text is echoed to standard output before Close.
            Console.WriteLine(ToolStripStatusLabel1.Text)
            ' Closing from inside Load ends a command-line run without the user touching the form.
            Close()
        End If

    End Sub

End Class
