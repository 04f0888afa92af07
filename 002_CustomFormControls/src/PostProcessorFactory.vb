Imports Complex_Number_Class

Partial Public Module PostProcessorModule

    'Create the post processor selected in the post-processor document
    Public Function myPostProcessorModel(ByVal Doc As Xml.XmlDocument, ByVal DLLPath As String) As Object
        ' The three SelectedIndex attributes pick a post processor by group, origin and type. The
        ' Select Case numbers are the positions of the items in the Post Processor's lists
        ' (ModelGroupSetup), so each case has to stay at the position of its item. A missing
        ' attribute reads as an empty string, which Val turns into 0.
        Dim nRoot As Xml.XmlElement
        nRoot = Doc.DocumentElement
        Dim xmlPerm As Xml.XmlElement
        Dim ModelGroup As Integer
        Dim ModelOrigin As Integer
        Dim ModelType As Integer

        xmlPerm = nRoot.SelectSingleNode("Controls/ModelGroup")
        ModelGroup = Val(xmlPerm.GetAttribute("SelectedIndex"))

        xmlPerm = nRoot.SelectSingleNode("Controls/ModelOrigin")
        ModelOrigin = Val(xmlPerm.GetAttribute("SelectedIndex"))

        xmlPerm = nRoot.SelectSingleNode("Controls/ModelType")
        ModelType = Val(xmlPerm.GetAttribute("SelectedIndex"))

        ' Default result, as ModelModule.myModel does: the first item of the first group, so a path
        ' that matches no case still returns a post processor rather than Nothing.
        myPostProcessorModel = New Post_FitMeasuredData()

        ' Only origin 0 exists in every group; an unset origin (-1) is treated like origin 0.
        If (ModelOrigin <> -1) AndAlso (ModelOrigin <> 0) Then Exit Function

        Select Case ModelGroup
            Case -1, 0 ' VNA measurements
                Select Case ModelType
                    Case -1, 0 ' Fit Measured Data With a Physical Model
                        myPostProcessorModel = New Post_FitMeasuredData()
                    Case 1 ' Correct or Add Uncertainties to Calibrated Data
                        myPostProcessorModel = New Post_AddUncertainties()
                    Case 2 ' Calibration Comparison
                        myPostProcessorModel = New Post_CalibrationComparison()
                    Case 3 ' Scattering-Parameter Errors
                        myPostProcessorModel = New Post_SParamErrors()
                    Case 4 ' Convert .s4p calibration to error boxes
                        myPostProcessorModel = New Post_ConvertToErrorBox()
                    Case 5 ' Correct UnCalibrated S-Parameter Data
                        myPostProcessorModel = New Post_AddUncertainties_Switch()
                    Case 6 ' Interpolate data to a common grid
                        myPostProcessorModel = New Post_Interpolate()
                    Case 7 ' Adjust phase of calibration cross-talk terms
                        myPostProcessorModel = New Post_AdjustCouplingCoef()
                    Case 8 ' Translate conventional One-Port Sparams
                        myPostProcessorModel = New Post_TranslateOnePortNISTsparams()
                    Case 9 ' Translate conventional Two-Port Sparams
                        myPostProcessorModel = New Post_TranslateTwoPortNISTsparams()
                    Case 10 ' Apply impedance transformation to corrected RWG measurements
                        myPostProcessorModel = New Post_RWBImpedanceNormalization()
                    Case 11 ' Apply impedance transformation with loss correction to corrected RWG measurements
                        myPostProcessorModel = New Post_RWBImpedanceNormalization_withEpsEff()
                    Case 12 ' Remove extrinsic transistor parasitics
                        myPostProcessorModel = New Post_IBM_Open_Short()
                    Case 13 ' Extract pad and T-line from SOLT transistor or inductor measurement
                        myPostProcessorModel = New Post_Cyteto_TLineDeembed()
                    Case 14 ' Call ICCAP to develop a model and ADS to evalutate the results
                        myPostProcessorModel = New Post_Run_ICCAP()
                    Case 15 ' Improved: Fit measured data With a physical model
                        myPostProcessorModel = New Post_FitMeasuredDataBetter()
                    Case 16 ' Obsolete: Use ADS to perform nonlinear device de-embeding
                        myPostProcessorModel = New Post_Run_ADS_Deembed()
                    Case 17 ' Improved: ADS post processor
                        myPostProcessorModel = New Post_Run_ADS_Improved()
                    Case 18 ' Obsolete: Use Extact .s1p or .w1p file from .snp or .wnp file instead
                        myPostProcessorModel = New Post_Extract_w1p_from_wnp()
                    Case 19 ' Convert .wnp measurements to .snp measurement
                        myPostProcessorModel = New Post_WnP_To_SnP_Improved()
                    Case 20 ' Estimate transmission-line capacitance from load
                        myPostProcessorModel = New Post_CapacitanceFit()
                    Case 21 ' Merge two .s2p error boxes into a .s4p calibration
                        myPostProcessorModel = New Post_Merge_s2p_ErrorBoxes_into_s4p()
                    Case 22 ' Cascade a .s4p adapter with a .s4p calibration
                        myPostProcessorModel = New Post_Cascade_S4Ps()
                    Case 23 ' Apply impedance transformation from frequency-dependent impedance to fixed impedance, or vice versa
                        myPostProcessorModel = New Post_ImpedanceNormalization()
                    Case 24 ' Extact .s1p or .w1p file from .snp or .wnp file
                        myPostProcessorModel = New Post_Extract_s1p_from_snp()
                    Case 25 ' Calibrate source or HPR from .wnp file
                        myPostProcessorModel = New Post_Calibrate_source_from_wnp()
                    Case 26 ' Roll reference planes using known Z0 and Gamma
                        myPostProcessorModel = New Post_RollReferencePlanes()
                    Case 27 ' Merge two .s4p calibrations into a single .s4p calibration
                        myPostProcessorModel = New Post_Merge_s4p_Calibrations()
                    Case 28 ' Merge two .s1p files into a .s2p with zero transmission
                        myPostProcessorModel = New Post_s2p_from_two_s1ps()
                    Case 29 ' Internal coupling model
                        myPostProcessorModel = New Post_InternalCouplingModel()
                    Case 30 ' Internal multiport coupling model
                        myPostProcessorModel = New Post_InternalCouplingModel_MultiPort()
                End Select
            Case 1 ' Adapter removal
                Select Case ModelType
                    Case -1, 0 ' Adapter Removal
                        myPostProcessorModel = New Post_AdapterRemoval()
                    Case 1 ' Bauer-and-Penfield-Style Adapter Removal
                        myPostProcessorModel = New Post_AdapterRemoval_BP()
                    Case 2 ' Probe Characterization (on-wafer adapter removal)
                        myPostProcessorModel = New Post_AdapterRemoval_STD()
                End Select
            Case 2 ' Material characterization
                Select Case ModelType
                    Case -1, 0 ' Estimate substrate dielectric constant from CPW propagation constant
                        myPostProcessorModel = New Post_EpsilonRfomCPW_Telvidor()
                    Case 1 ' Determine eps and tan delta from complex dielectric const
                        myPostProcessorModel = New Post_TanD_From_Epsilon()
                    Case 2 ' Estimate the dielectric constant of fluid in a channel
                        myPostProcessorModel = New Post_MUT_Song()
                    Case 3 ' Estimate RLGC of fluid in a channel
                        myPostProcessorModel = New Post_MUT_Taltaren()
                    Case 4 ' Calculate R, L, C, G, Z0, Gamma, and effective dielectric constant from closed-form CPW transmission line
                        myPostProcessorModel = New Post_TxLineParams_from_CPW()
                End Select
            Case 3 ' Power measurements
                Select Case ModelType
                    Case -1, 0 ' Find S21 from power measurements
                        myPostProcessorModel = New Post_FindS21FromPowers()
                    Case 1 ' Obsolete function: Translate power measurement to uncertainty framework
                        myPostProcessorModel = New Post_TranslateNISTpower()
                    Case 2 ' Determine efficiency of power meter from calibrated PNA measurement
                        myPostProcessorModel = New Post_PowerDirectComparison()
                    Case 3 ' Determine efficiency of power meter from Direct Comparison System
                        myPostProcessorModel = New Post_PowerDirectComparisonSystem()
                    Case 4 ' Calculate efficiency from calorimeter measurements and g
                        myPostProcessorModel = New Post_PowerEff()
                    Case 5 ' Calculate the correction factor g of the type N power meter
                        myPostProcessorModel = New Post_PowerNType()
                    Case 6 ' Calculate the correction factor for RWG
                        myPostProcessorModel = New Post_PowerEffRWG()
                    Case 7 ' Mismatch and other power-meter errors
                        myPostProcessorModel = New Post_PowerMeterErrors()
                    Case 8 ' Add uncertainties to voltmeter measurements
                        myPostProcessorModel = New Post_VoltmeterUncertainties()
                    Case 9 ' Fit a quadratic thermopile response
                        myPostProcessorModel = New Post_FitThermopileResponse()
                    Case 10 ' Calculate power from thermopile measurement and response profile
                        myPostProcessorModel = New Post_PowerFromThermopileFit()
                    Case 11 ' Calculate DC substituted RF (bolometric) power
                        myPostProcessorModel = New Post_DCPower()
                    Case 12 ' Calculate equivalent generator reflection coefficient, GammaG, using 3-port S-parameters
                        myPostProcessorModel = New Post_GammaGE()
                    Case 13 ' Calculate waveguide correction g for the microcalorimeter-bolometer calibration
                        myPostProcessorModel = New Post_WaveguideCorrection()
                    Case 14 ' Calculate effective efficiency of a microcalorimeter-bolometer
                        myPostProcessorModel = New Post_CalorimeterEfficiency()
                    Case 15 ' Calculate uncorrected effective efficiency of a microcalorimeter-bolometer
                        myPostProcessorModel = New Post_UncorrectedCalorimeterEfficiency()
                    Case 16 ' Calculate intrinsic correction factor of a waveguide microcalorimeter
                        myPostProcessorModel = New Post_WaveguideIntrinsicCorrection()
                    Case 17 ' Calculate incident power from wave parameters
                        myPostProcessorModel = New Post_IncidentPowerWaveParameter()
                    Case 18 ' Calculate self-calibrated thermistor efficiency
                        myPostProcessorModel = New Post_CalorimeterSelfCalibratedEfficiency()
                    Case 19 ' Calculate equivalent generator reflection coefficient, GammaG, using direct calibration method
                        myPostProcessorModel = New Post_PowerDirectComparisonGammaG()
                End Select
            Case 4 ' Noise measurements
                Select Case ModelType
                    Case -1, 0 ' Add noise to existing measurements and models.
                        myPostProcessorModel = New Post_AddNoise()
                End Select
            Case 5 ' Scope measurements
                Select Case ModelType
                    Case -1, 0 ' Calibrate receiver with known source
                        myPostProcessorModel = New Post_SourceCalibratesReceiver()
                    Case 1 ' Calibrate signal from source with calibrated receiver
                        myPostProcessorModel = New Post_ReceiverCalibratesSource()
                    Case 2 ' Frequency to time conversion
                        myPostProcessorModel = New Post_FrequencyToTime()
                    Case 3 ' Time to frequency conversion
                        myPostProcessorModel = New Post_TimeToFrequency()
                    Case 4 ' Normalize EOS frequency measurement to total power in pulse
                        myPostProcessorModel = New Post_EOSPowerNormalization()
                    Case 5 ' Frequency to time conversion with FFT
                        myPostProcessorModel = New Post_FrequencyToTime_FFT()
                    Case 6 ' Time to frequency conversion with FFT
                        myPostProcessorModel = New Post_TimeToFrequency_FFT()
                    Case 7 ' Add or de-embed adapter to source or receiver
                        myPostProcessorModel = New Post_SourceReceiverAdapterAddition()
                    Case 8 ' Calibrate scope with EOS photodiode
                        myPostProcessorModel = New Post_SourceCalibratesReceiver_withAutoCor()
                    Case 9 ' EVM determination
                        myPostProcessorModel = New Post_AgilentVSA_EVM()
                    Case 10 ' Normalize magnitude and phase using Tektronix algorithm
                        myPostProcessorModel = New Post_TektronixFit()
                    Case 11 ' Perform an EOS calibration
                        myPostProcessorModel = New Post_EOS()
                    Case 12 ' EVM algorithm
                        myPostProcessorModel = New Post_PELSALIO_EVM()
                    Case 13 ' Generate modulated signal
                        myPostProcessorModel = New Post_Modulated_Signal_Generator()
                    Case 14 ' Correct heterodyne calibration of power-normalized photodiode response
                        myPostProcessorModel = New Post_HeterodyneMismatchCorrection()
                    Case 15 ' Calculate temporal pulse parameters
                        myPostProcessorModel = New Post_PulseParameters()
                End Select
            Case 6 ' Antenna measurements
                Select Case ModelType
                    Case -1, 0 ' Path-loss calculation
                        myPostProcessorModel = New Post_NormalizedPowers()
                    Case 1 ' IFFT (for power-delay profile)
                        myPostProcessorModel = New Post_IFFT_TimeDelayProfile()
                    Case 2 ' FFT
                        myPostProcessorModel = New Post_FFT_TimeDelayProfile()
                    Case 3 ' Antenna Pair Gain
                        myPostProcessorModel = New Post_PairGain()
                    Case 4 ' Calculate Power Delay Profile
                        myPostProcessorModel = New Post_PDP()
                    Case 5 ' Reverberation-Chamber Characterization
                        myPostProcessorModel = New Post_AddUncertaintiesToReverb()
                    Case 6 ' Calculate Metrics for Maximumum-Scaled Power Delay Profile
                        myPostProcessorModel = New Post_PDP_TemporalInput()
                    Case 7 ' Three-Antenna Method Gain
                        myPostProcessorModel = New Post_ThreeAntennaMethod_Gain()
                    Case 8 ' Radiating Source with Coupler/Reciever
                        myPostProcessorModel = New Post_ReceiverCalibratesRadiatingSource()
                End Select
            Case 7 ' Generic
                Select Case ModelType
                    Case -1, 0 ' Fit Measured Data With a Physical Model
                        myPostProcessorModel = New Post_FitMeasuredData()
                    Case 1 ' Interpolate data to a common grid
                        myPostProcessorModel = New Post_Interpolate()
                    Case 2 ' Merge high and low frequency data into a single file
                        myPostProcessorModel = New Post_CombineFilesWithFrequencyBreakpoint()
                    Case 3 ' Improved version of Fit Measured Data With a Physical Model
                        myPostProcessorModel = New Post_FitMeasuredDataBetter()
                    Case 4 ' Obsolete: MatLab Postprocessor
                        myPostProcessorModel = New Post_MatLab()
                    Case 5 ' Form differences and compare results
                        myPostProcessorModel = New Post_FormDifferences()
                    Case 6 ' Calculate Z0 from effective dielectric constant
                        myPostProcessorModel = New Post_Z0Gamma()
                    Case 7 ' Calculate R, L, C, G from Z0 and effective dielectric constant
                        myPostProcessorModel = New Post_RLGC()
                    Case 8 ' Add new errors to an existing result
                        myPostProcessorModel = New Post_AddNewErrors()
                    Case 9 ' Build matrix from columns of other matrices
                        myPostProcessorModel = New Post_BuildMatrix()
                    Case 10 ' Fit linear functions to measurements
                        myPostProcessorModel = New Post_LinearFit()
                    Case 11 ' Voltage, current and power from .wnp file
                        myPostProcessorModel = New Post_wnp_to_vi()
                    Case 12 ' Wave (.w1p) and power from voltage and current
                        myPostProcessorModel = New Post_vi_to_w1p()
                    Case 13, 14 ' MatLab Postprocessor (one multiple-input measurement at a time / all at once)
                        myPostProcessorModel = New Post_MatLab_Improved(ModelType = 14)
                    Case 15 ' Estimate impedance of RWG from eps eff
                        myPostProcessorModel = New Post_RWBImpedance_withEpsEff()
                    Case 16 ' Test MDIF file
                        myPostProcessorModel = New Post_ReadMDIF()
                    Case 17 ' Calculate Z0 from effective dielectric constant, R, and L
                        myPostProcessorModel = New Post_Z0_from_GammaRL()
                    Case 18 ' Data for testing the combine program
                        myPostProcessorModel = New Post_CombineExperiments()
                End Select
            Case 8 ' User post processor
                ' The plug-in class name uses a one-based number, as for the user models: type 0
                ' loads "UserDLL.UserPostProcessor1". The names shown come from UserDLLList.PostList.
                If ModelType >= 0 Then
                    myPostProcessorModel = GetObjectInDLL("UserDLL.UserPostProcessor" & (ModelType + 1).ToString, DLLPath)
                End If
        End Select

    End Function

End Module
