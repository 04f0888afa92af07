' myPostProcessorModel creates, for every item of the Post Processor's lists, the post processor of
' that item.
Public Class FactoryTests
    ' Per group (ModelGroup index), the class of each ModelType item in list order.
    Private Shared Function ExpectedClasses() As String()()
        ' Row g lists group g's classes without the Post_ prefix, in the order of that group's
        ' ModelType items; the last group names MatLab_Improved twice, so two of its items map to
        ' one class.
        Return {
        New String() {"FitMeasuredData", "AddUncertainties", "CalibrationComparison", "SParamErrors", "ConvertToErrorBox", "AddUncertainties_Switch", "Interpolate", "AdjustCouplingCoef", "TranslateOnePortNISTsparams", "TranslateTwoPortNISTsparams", "RWBImpedanceNormalization", "RWBImpedanceNormalization_withEpsEff", "IBM_Open_Short", "Cyteto_TLineDeembed", "Run_ICCAP", "FitMeasuredDataBetter", "Run_ADS_Deembed", "Run_ADS_Improved", "Extract_w1p_from_wnp", "WnP_To_SnP_Improved", "CapacitanceFit", "Merge_s2p_ErrorBoxes_into_s4p", "Cascade_S4Ps", "ImpedanceNormalization", "Extract_s1p_from_snp", "Calibrate_source_from_wnp", "RollReferencePlanes", "Merge_s4p_Calibrations", "s2p_from_two_s1ps", "InternalCouplingModel", "InternalCouplingModel_MultiPort"},
        New String() {"AdapterRemoval", "AdapterRemoval_BP", "AdapterRemoval_STD"},
        New String() {"EpsilonRfomCPW_Telvidor", "TanD_From_Epsilon", "MUT_Song", "MUT_Taltaren", "TxLineParams_from_CPW"},
        New String() {"FindS21FromPowers", "TranslateNISTpower", "PowerDirectComparison", "PowerDirectComparisonSystem", "PowerEff", "PowerNType", "PowerEffRWG", "PowerMeterErrors", "VoltmeterUncertainties", "FitThermopileResponse", "PowerFromThermopileFit", "DCPower", "GammaGE", "WaveguideCorrection", "CalorimeterEfficiency", "UncorrectedCalorimeterEfficiency", "WaveguideIntrinsicCorrection", "IncidentPowerWaveParameter", "CalorimeterSelfCalibratedEfficiency", "PowerDirectComparisonGammaG"},
        New String() {"AddNoise"},
        New String() {"SourceCalibratesReceiver", "ReceiverCalibratesSource", "FrequencyToTime", "TimeToFrequency", "EOSPowerNormalization", "FrequencyToTime_FFT", "TimeToFrequency_FFT", "SourceReceiverAdapterAddition", "SourceCalibratesReceiver_withAutoCor", "AgilentVSA_EVM", "TektronixFit", "EOS", "PELSALIO_EVM", "Modulated_Signal_Generator", "HeterodyneMismatchCorrection", "PulseParameters"},
        New String() {"NormalizedPowers", "IFFT_TimeDelayProfile", "FFT_TimeDelayProfile", "PairGain", "PDP", "AddUncertaintiesToReverb", "PDP_TemporalInput", "ThreeAntennaMethod_Gain", "ReceiverCalibratesRadiatingSource"},
        New String() {"FitMeasuredData", "Interpolate", "CombineFilesWithFrequencyBreakpoint", "FitMeasuredDataBetter", "MatLab", "FormDifferences", "Z0Gamma", "RLGC", "AddNewErrors", "BuildMatrix", "LinearFit", "wnp_to_vi", "vi_to_w1p", "MatLab_Improved", "MatLab_Improved", "RWBImpedance_withEpsEff", "ReadMDIF", "Z0_from_GammaRL", "CombineExperiments"}}
    End Function

    <Fact>
    Public Sub EveryItemOfThePostProcessorListsReachesItsPostProcessor()
        Dim Expected As String()() = ExpectedClasses()
        ' One form serves the whole sweep; each pass saves the form's current menu and asks the
        ' factory for a post processor.
        Dim f As New PostProcessor.PostProcessor
        f.Show()
        Dim ModelGroup As ComboBox = ControlOf(Of ComboBox)(f, "ModelGroup")
        Dim ModelType As ComboBox = ControlOf(Of ComboBox)(f, "ModelType")
        For g As Integer = 0 To Expected.Length - 1
            ' Picked as a user does: the group, then each type of the group.
            ModelGroup.SelectedIndex = If(g = 0, 1, 0)
            ModelGroup.SelectedIndex = g
            ' The group's type list must have exactly as many items as expected, so an added or
            ' dropped item fails here.
            Assert.Equal(Expected(g).Length, ModelType.Items.Count)
            For t As Integer = 0 To Expected(g).Length - 1
                ModelType.SelectedIndex = t
                Dim Doc As New XmlDocument
                ' The menu is saved to XML as a .post file would hold it, and myPostProcessorModel
                ' builds its object from that document.
                MenuModule.SaveMenu(f, f.Controls.OfType(Of MenuStrip).First, Nothing, "MenuItem", Doc)
                Dim Model As Object = PostProcessorModule.myPostProcessorModel(Doc, "")
                ' The class picked must be Post_ plus the expected name, for example Post_AddNoise
                ' for group 4, type 0.
                Assert.Equal("Post_" & Expected(g)(t), Model.GetType.Name)
                ' The form shows the title of the post processor it made for the item.
                Assert.Equal(CStr(Model.getTitle), ControlOf(Of TextBox)(f, "ModelName").Text)
            Next
        Next
        f.Close()
    End Sub
End Class
