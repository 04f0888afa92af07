''' <summary>
''' Builds a value that combines several mechanisms, either by summing them or by evaluating a user
''' expression, from an XML description. The constructor reads the expression text and the parameter
''' list, wrapping each parameter's value element in its own XmlDocument so that a MechanismSuppport
''' can be built from it. MechanismValue computes the result from those mechanisms and also fills
''' myListOfValues and the base-value strings, so ListOfValues, BaseValue and BaseValues reflect the
''' most recent call. myBase1Result calls MechanismValue and packs the result into a 2x2 matrix, and
''' Clone makes a deep copy through binary serialization.
''' </summary>
<Serializable()>
Public Class SumOfParametersSupport
    Implements ICloneable
    Private myBaseValues As String = ""
    Private myBaseValue As String = ""
    Private myDistributionLimit As Double = 0
    Private mydof As Double = 0
    ''' <summary>
    ''' Sixteen display slots, indexed 0 to 15; MechanismValue writes slots 2 to 15 on every call,
    ''' while slots 0 and 1 are never set here.
    ''' </summary>
    Private myListOfValues(15) As String
    Private myEvaluateExpression As Boolean = False
    Private myExpression As String = ""
    Private myNames() As String
    Private myMechanisms() As MechanismSuppport
    Private MechanismCount As Integer = 0
    Public Sub New(ByVal Doc As System.Xml.XmlDocument)
        Dim Root As System.Xml.XmlElement = Doc.DocumentElement()
        With Root
            Dim rootTextExpression As System.Xml.XmlElement = .SelectSingleNode("/SumofParameters/Controls/TextExpression")
            myEvaluateExpression = False
            If Not IsNothing(rootTextExpression) Then
                myExpression = rootTextExpression.GetAttribute("ControlText")
                ' A blank or whitespace-only ControlText leaves myEvaluateExpression False, and
                ' MechanismValue then adds the parameters instead of evaluating an expression.
                myEvaluateExpression = myExpression.Trim.Count > 0
            End If

            Dim MechanismList As System.Xml.XmlElement = .SelectSingleNode("/SumofParameters/Controls/ParameterList")
            Dim MechanismListCount As String = MechanismList.GetAttribute("Count")
            ' Val reads the leading number of the Count attribute, so a missing or non-numeric
            ' count gives 0 and the arrays stay unallocated.
            MechanismCount = CInt(Val(MechanismListCount))
            If MechanismCount > 0 Then
                ReDim myMechanisms(MechanismCount - 1)
                ReDim myNames(MechanismCount - 1)
                For Each MechanismElement As System.Xml.XmlElement In MechanismList.ChildNodes
                    ' Each parameter's Index attribute is used directly as its slot in
                    ' myMechanisms and myNames, so the indices must fall in 0 to Count-1; an index
                    ' outside that range throws.
                    Dim index As Integer = CInt(Val(MechanismElement.Attributes("Index").Value))
                    For Each MechanismObjectElement As System.Xml.XmlElement In MechanismElement.ChildNodes
                        ' Only the child whose Index is 1 holds the parameter's value description,
                        ' and every other child is ignored.
                        If CInt(MechanismObjectElement.Attributes("Index").Value) = 1 Then
                            Dim MechanismObjectValues As System.Xml.XmlElement = MechanismObjectElement.FirstChild
                            Dim newDoc As System.Xml.XmlDocument = New System.Xml.XmlDocument
                            Dim dec As System.Xml.XmlDeclaration = newDoc.CreateXmlDeclaration("1.0", Nothing, Nothing)
                            newDoc.AppendChild(dec)
                            Dim ImportedNode As System.Xml.XmlNode = newDoc.ImportNode(MechanismObjectValues, True)
                            ' The imported first child becomes the root of a standalone document,
                            ' placed after the XML declaration that was appended first.
                            newDoc.AppendChild(ImportedNode)
                            myMechanisms(index) = New MechanismSuppport(newDoc)
                            myNames(index) = MechanismElement.Attributes("Text").Value
                        End If
                    Next
                Next
            End If

        End With '.Root
    End Sub
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Perform a deep copy.
        ' Serialize this instance, and materialize a new one.
        Dim ser_stream As New System.IO.MemoryStream
        Dim binary_formatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
        binary_formatter.Serialize(ser_stream, Me)
        ser_stream.Seek(0, System.IO.SeekOrigin.Begin)
        ' Rewinding to the start of the stream is needed before Deserialize, because Serialize
        ' leaves the position at the end.
        Return binary_formatter.Deserialize(ser_stream)
    End Function
    Public ReadOnly Property getConditionSupport As ConditionSupport
        Get
            Return Nothing
        End Get
    End Property 'getConditionSupport
    Public ReadOnly Property BaseValues As String

        Get
            Return myBaseValues
        End Get
    End Property
    Public ReadOnly Property BaseValue As String

        Get
            Return myBaseValue
        End Get
    End Property
    Public ReadOnly Property ListOfValues() As String()
        Get
            ' Hands out a new 16-element array so callers cannot change the stored slots.
            Dim RetVal(15) As String
            For i As Integer = 0 To 15
                RetVal(i) = myListOfValues(i)
            Next
            Return RetVal
        End Get
    End Property
    Public ReadOnly Property getResultExtension() As String
        Get
            Return ".variables"
        End Get
    End Property
    Public Function myBase1Result(Optional ByVal MechanismList1 As Complex_Number_Class.MechanismList = Nothing) As Complex_Number_Class.RealMatrix
        ' myListOfValues will be needed for VariableViewer.lbVariables.DataSource = RequestedData.ListOfValues()
        Dim RetValue As New Complex_Number_Class.RealMatrix(2, 2, Me.getResultExtension)
        ' The first column holds the row labels 1 and 2, and both rows of the second column carry
        ' the same computed value.
        RetValue.Element(1, 1) = 1
        RetValue.Element(2, 1) = 2
        Dim MechanismValue_ As Double = MechanismValue(MechanismList1)
        RetValue.Element(1, 2) = MechanismValue_
        RetValue.Element(2, 2) = MechanismValue_
        Return RetValue
    End Function
    Public ReadOnly Property DistributionLimit As Double

        Get
            Return 0
        End Get
    End Property
    Public ReadOnly Property dof As Double

        Get
            Return 0
        End Get
    End Property
    Public Function getSParams(Optional ByVal MechanismList1 As Complex_Number_Class.MechanismList = Nothing) As Complex_Number_Class.RealMatrix
        'Not used for this mechanism
        Return Nothing
    End Function

    Public Function MechanismValue(Optional ByVal MechanismList1 As Complex_Number_Class.MechanismList = Nothing) As Double
        Dim RetValue As Double = 0
        If MechanismCount > 0 Then
            If myEvaluateExpression Then
                Dim eval As String = myExpression
                For i As Integer = 0 To MechanismCount - 1
                    Dim value As Double = myMechanisms(i).MechanismValue(MechanismList1)
                    ' Each {name} placeholder is replaced by the parameter's value in parentheses;
                    ' for example, the expression "{A}*2" with A = 3 becomes "(3)*2" before it is
                    ' evaluated.
                    eval = eval.Replace("{" & myNames(i) & "}", "(" & value.ToString & ")")
                Next
                Dim evaluator As New Evaluate
                ' When e_eval reports failure, the error is recorded only if a MechanismList was
                ' passed in; without one, the failure is not reported anywhere.
                If Not evaluator.e_eval(eval, RetValue) Then
                    If Not IsNothing(MechanismList1) Then
                        MechanismList1.ErrorReport = "Error in numerical expression evaluation"
                        MechanismList1.FatalError = True                      'for debug use in calling routine
                    End If
                End If
            Else
                For i As Integer = 0 To MechanismCount - 1
                    ' With no expression, the parameter values are summed; for example, values 1.5
                    ' and 2 return 3.5, and a count of 0 returns 0.
                    RetValue = RetValue + myMechanisms(i).MechanismValue(MechanismList1)
                Next
            End If
        End If
        myListOfValues(2) = RetValue.ToString
        myListOfValues(8) = RetValue.ToString
        myListOfValues(13) = "Mixed."
        myListOfValues(14) = "Mixed."
        myListOfValues(15) = "Mixed."
        myListOfValues(9) = "Mixed."
        myListOfValues(10) = "1.0"
        myListOfValues(12) = "Sum of Parameters."
        myListOfValues(5) = "Mixed."
        myListOfValues(6) = "Mixed."
        myListOfValues(7) = "Sum of Parameters."
        myListOfValues(3) = ""
        myListOfValues(11) = ""
        myListOfValues(4) = "Mixed."
        If Not IsNothing(MechanismList1) Then
            ' Only a call made while InitializeFlag is set records the base values; later calls
            ' leave them unchanged.
            If MechanismList1.InitializeFlag Then
                myBaseValue = RetValue.ToString
                myBaseValues = RetValue.ToString & " + mixed errors."
            End If
        End If
        Return RetValue
    End Function
End Class
