Imports System.IO
Imports Agilent.SA.Vsa

Imports System.Reflection

Imports Agilent.SA.Vsa.VsaEnums


Imports System.Security.Permissions

Imports Complex_Number_Class

Partial Public Module PostProcessorModule
#Region " SECTION 2: EXTRACT FUNCTIONS "
#Region "EXTRACT FUNCTION: Extract .s1p from .snp"
    ''' <summary>
    ''' 
    ''' -Allow for snp to actually be a wnp
    ''' 
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class Post_Extract_s1p_from_snp
        Implements System.ICloneable

        Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, ByVal MultipleModelInput As Object()) As Object()


            ' The source matrix is read from MultipleModelInput, not from MechValues.
            Dim mySnP As RealMatrix = MultipleModelInput(0).getSParams(MechanismList1)

            Dim myNumberOfPorts As Integer = mySnP.NPorts
            Dim myDesiredInputPort As Integer = myPullDownSelection1 + 1
            Dim myDesiredOutputPort As Integer = myPullDownSelection2 + 1

            ' Negative selections are clamped to port 1 instead of being rejected.
            If myDesiredInputPort < 1 Then
                myDesiredInputPort = 1
            End If
            If myDesiredOutputPort < 1 Then
                myDesiredOutputPort = 1
            End If

            ' A zero port count or a port beyond the file's size is fatal, and the input is
            ' returned unchanged.
            If myNumberOfPorts = 0 Or myDesiredInputPort > myNumberOfPorts Or myDesiredOutputPort > myNumberOfPorts Then
                MechanismList1.ErrorReport = "Invalid port selection."
                MechanismList1.FatalError = True
                Return PostProcessorModule.ToArray(mySnP)
            End If

            ' The DataType decides the column layout. One-port files and anything above eight
            ' ports fall through to the error branch.
            Select Case mySnP.DataType
                Case ".w2p", ".w3p", ".w4p", ".w5p", ".w6p", ".w7p", ".w8p" 'input file is .wnp
                    myFileExtention = ".w1p"
                    Dim myWnp As RealMatrix
                    myWnp = New RealMatrix(mySnP.NRows, 5, "")
                    myWnp.DataType = ".w1p"

                    ' Blocks of four columns are ordered with the input port varying slowest. With
                    ' 2 ports, input 2 and output 1, start = 2 + 0 + 8 = 10, so columns 10 to 13
                    ' are copied. With 4 ports the last block ends at column 65.
                    Dim start As Integer = 2 + (myDesiredOutputPort - 1) * 4 + (myDesiredInputPort - 1) * 4 * myNumberOfPorts

                    ' Column 1 is the frequency column and is copied as is.
                    myWnp.Vector(1) = mySnP.Vector(1)
                    For i As Integer = 1 To mySnP.NRows
                        myWnp.Element(i, 2) = mySnP.Element(i, start)
                        myWnp.Element(i, 3) = mySnP.Element(i, start + 1)
                        myWnp.Element(i, 4) = mySnP.Element(i, start + 2)
                        myWnp.Element(i, 5) = mySnP.Element(i, start + 3)
                    Next
                    Return PostProcessorModule.ToArray(myWnp)
                Case ".s2p", ".s3p", ".s4p", ".s5p", ".s6p", ".s7p", ".s8p"
                    myFileExtention = ".s1p"
                    Dim mys1p As RealMatrix
                    mys1p = New RealMatrix(mySnP.NRows, 3, "")
                    mys1p.DataType = ".s1p"
                    ' This uses two columns per parameter, again with the input port varying
                    ' slowest. With 2 ports, input 1 and output 2, start = 2 + 0 + 2 = 4, so
                    ' columns 4 and 5 are copied.
                    Dim start As Integer = 2 + 2 * (myDesiredInputPort - 1) * myNumberOfPorts + 2 * (myDesiredOutputPort - 1)

                    mys1p.Vector(1) = mySnP.Vector(1)
                    ' Whole columns are copied, so the result has the same rows as the source.
                    mys1p.Vector(2) = mySnP.Vector(start)
                    mys1p.Vector(3) = mySnP.Vector(start + 1)

                    Return PostProcessorModule.ToArray(mys1p)
                Case Else
                    MechanismList1.ErrorReport = "The input was not a .wnp or a .snp wave file."
                    MechanismList1.FatalError = True
                    Return PostProcessorModule.ToArray(mySnP)
            End Select

        End Function
    End Class

#End Region

#Region "EXTRACT FUNCTION: S11 and S22 of two s1p -> s2p / meas; CREATE S12 = S21 = 0"
    ''' <summary>
    ''' s2p file with S11 and S22 are corrected nportdata as .s1p of other measurements and S21 and S12 are corrected zero.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> Public Class Post_s2p_from_two_s1ps
        Implements System.ICloneable

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function


        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""
        ''' <summary>
        ''' This value serves both as the result's DataType and as the reported extension.
        ''' </summary>
        Private myFileExtention As String = ".s2p"

        Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, ByVal MultipleModelInput As Object()) As Object()

            ' Input order matters: MechValues(0) supplies S11 and MechValues(1) supplies S22.
            Dim s11 As RealMatrix = MechValues(0).getSParams(MechanismList1)
            Dim s22 As RealMatrix = MechValues(1).getSParams(MechanismList1)

            ' The row count comes only from the first file, so both inputs are expected to share
            ' the same frequency list. The nine columns are frequency plus two columns for each of
            ' four parameters.
            Dim snp As New RealMatrix(s11.NRows, 9, "")
            snp.DataType = myFileExtention

            ' The frequency column is taken from the first file only.
            snp.Vector(1) = s11.Vector(1)
            snp.Vector(2) = s11.Vector(2)
            snp.Vector(3) = s11.Vector(3)
            ' created the s12 and s21 = 0 state
            snp.Vector(8) = s22.Vector(2)
            ' Columns 4 to 7 are never written here. Columns 2 and 3 of the second file become
            ' columns 8 and 9.
            snp.Vector(9) = s22.Vector(3)

            Return PostProcessorModule.ToArray(snp)

        End Function

        ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property

        ReadOnly Property getMultipleMeasurements() As String
            Get
                Return ""
            End Get
        End Property

        ReadOnly Property getTextBoxDescription() As String
            Get
                Return ""
            End Get
        End Property

        'Write only property that sets the contents of the TextBox.
        WriteOnly Property setTextBoxContents() As String
            Set(ByVal value As String)
                Me.myTextBoxContents = value
            End Set
        End Property

        'Returns false if the user changes the value of a pull-down list in a multiple-frequency post processor. Returns True if the pull-down reset does not reset to false (such as when selecting plotting functions for multiple measurements.
        ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return {False, False, False}
            End Get
        End Property

        ReadOnly Property getNameList() As String()
            Get
                Return {"S11 of combined file (.s1p)", "S22 of combined file (.s1p)"}
            End Get
        End Property

        ReadOnly Property SetFileExtensions() As String()
            Get
                ' Only one-port files and ".meas" are offered as inputs, matching the two-column
                ' reads in getRealMatrix.
                Return {".s1p", ".meas"}
            End Get
        End Property

        ReadOnly Property setFrequencyList() As Integer
            Get
                Return 0
            End Get
        End Property

        ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property


        'Returns a list of strings corresponding to the names of the pulldown menus (where each item is separated by a ; .
        ReadOnly Property getPullDownList1() As String()
            Get
                Return Nothing
            End Get
        End Property

        ReadOnly Property getPullDownList2() As String()
            Get
                Return Nothing
            End Get
        End Property

        ReadOnly Property getPullDownList3() As String()
            Get
                Return Nothing
            End Get
        End Property

        'Write only property that sets the value in the pulldown lists.
        WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value As Integer())
                Me.myPullDownSelection1 = value(0)
                Me.myPullDownSelection2 = value(1)
                Me.myPullDownSelection3 = value(2)

            End Set
        End Property

        'Returns a description of the function (with a line break between each string). 
        ReadOnly Property getDescription() As String()
            Get
                Return {"This post processor merges two .s1p files into a single .s2p by setting " _
                        & "the corresponding S11 and S22 values using zero transmission S21 = S12 = 0.", _
                        "", _
                        "The default frequency list is determined from the input files to the post processor.", _
                        "", _
                        "Written by Robin Sample."}
            End Get
        End Property

        'This function returns an extension for the resulting TimeRecord. The function can be written to examine the input Myunit_Name and Mytracename to determine the extension.
        ReadOnly Property getResultExtension() As String
            Get
                Return Me.myFileExtention
            End Get
        End Property

        'This function returns the name of the function, e.g. Return "Extract Time Vectors".
        ReadOnly Property getTitle() As String
            Get
                Return "Merge two .s1p files into a .s2p."
            End Get
        End Property

        ''Returns a list of integers corresponding to the name of the variables. These are used as conditions on the VSA. An empty array { } should be returned if there are no conditions. 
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

#End Region

#End Region

End Module
