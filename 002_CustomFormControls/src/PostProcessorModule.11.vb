' Supplies the text and settings that describe a post processor which fits a model to measured
' scattering parameters, and builds the list of output names it writes. The write-only properties
' store the three pull-down choices and the text-box contents in fields shared with the class's
' other parts. The read-only properties return fixed labels, a description, the ".s2p" result
' extension and empty condition lists. GetOutputNames returns two fixed entries followed by one
' shortened, file-safe name per changing mechanism.
Option Strict On

Imports System.Reflection
Imports System.IO.File
Imports System.IO
Imports System.Math
Imports Agilent.SA.Vsa
Imports CustomFormControls.Enumerations
Imports CustomFormControls.Structures
Imports Agilent.SA.Vsa.Arb
Imports Ivi.Visa.Interop
Imports Agilent.PNA.Interop
Imports CustomFormControls.Subroutines
Imports Agilent.UXA.Interop
Imports System.Windows.Forms
Imports Agilent.EESOF
Imports AlgLib

Partial Module PostProcessorModule
    'Be sure to add an entry to the collection list!!!

#Region "Post processors"

    Partial Class Post_FitMeasuredDataBetter
        Implements ICloneable

        ''' <summary>
        ''' The array must hold at least three elements, or indexing throws; any elements past the
        ''' third are ignored.
        ''' </summary>
        WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value As Integer())
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property

        ReadOnly Property getTextBoxDescription() As String

            Get
                Return "Location of model or cascade"
            End Get

        End Property

        ''' <summary>
        ''' The text is only stored here; the description above labels it as the location of a model
        ''' or cascade.
        ''' </summary>
        WriteOnly Property setTextBoxContents() As String
            Set(ByVal value As String)
                myTextBoxContents = value
            End Set
        End Property

        ReadOnly Property getDescription() As String()
            Get
                Return {"This post processor fits a model to the corrected scattering parameters of one-port or two-port devices.", Nothing,
                        "Parameters in the model you want to fit should be set so that they can be varied. The uncertainties in the parameters of the model will be used to set the scales used in the optimization algorithm.", Nothing,
                        "The post processor will save the optimized scattering parameters in a .s2p file and the optimized mechanism values in a .variables file. The names of the optimized mechanisms can be found in the model directory in the file OptimizedMechanismNames.txt.", Nothing,
                        "Default frequency list comes from the scattering-parameter input. This is a more flexible version of the original PELSALIO physical-model fitting routine, and allows fitting of models with transmission. ", Nothing,
                        "Written by Jordan Ellis."}
            End Get

        End Property

        ReadOnly Property getResultExtension() As String
            Get
                Return ".s2p"
            End Get
        End Property

        ReadOnly Property getTitle() As String
            Get

                Return "Improved version of PELSALIO physical-model fitting routine."

            End Get
        End Property

        ''' <summary>
        ''' Returning Nothing means this post processor declares no condition locations.
        ''' </summary>
        ReadOnly Property setConditionLocations() As Integer()
            Get

                Return Nothing

            End Get
        End Property

        ReadOnly Property setConditionNameList() As String()
            Get

                Return Nothing

            End Get
        End Property

    End Class

    Partial Class Post_FitMeasuredDataBetter

#Region " Custom Code "

        ReadOnly Property GetOutputNames() As String()
            Get
                ' A VB upper bound of 1 + n gives n + 2 slots: two fixed entries plus one per
                ' mechanism name.
                Dim tempArray(1 + myMechanismNamesThatChange.Length) As String

                tempArray(0) = "\ModelFit"
                tempArray(1) = "\MechanismValues"

                For index As Integer = 0 To myMechanismNamesThatChange.Length - 1
                    ' Colons, slashes, backslashes and dots become underscores so each name can
                    ' serve as part of a file path.
                    Dim tempName As String = myMechanismNamesThatChange(index).Replace(":", "_").Replace("/", "_").Replace("\", "_").Replace(".", "_")
                    ' InStrRev is 1-based and "_parameter" has 10 characters, so a trailing match
                    ' starts at length - 9. For "Model_Line1_length_parameter" (28 characters) it
                    ' starts at 19.
                    If InStrRev(tempName, "_parameter") = tempName.Length - 9 And tempName.Length > 20 Then
                        tempName = Left(tempName, tempName.Length - 10)
                        ' The example becomes "Model_Line1_length"; its last underscore is at 12,
                        ' so the name kept is "length". The bounds check skips names without an
                        ' underscore or ending in one.
                        If InStrRev(tempName, "_") > 0 And InStrRev(tempName, "_") < tempName.Length Then tempName = Mid(tempName, InStrRev(tempName, "_") + 1)
                    End If

                    tempArray(index + 2) = "\" & tempName
                Next

                Return tempArray
            End Get

        End Property

#End Region 'custom code

    End Class

#End Region 'Post-processors

End Module
