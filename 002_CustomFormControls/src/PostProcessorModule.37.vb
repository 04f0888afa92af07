Imports System.IO
Imports CustomFormControls.RFIOMarkerModule
Imports System.Windows.Forms
Imports Agilent.SA.Vsa
Partial Public Module PostProcessorModule


    Partial Public Class Post_Run_ICCAP
        Implements ICloneable
        ' A shallow copy: the copies share the host session (MATLAB) and the file names found on the first run.
        Public Function Clone() As Object Implements ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function

        'ADS file names
        Public ReadOnly Property GetOutputNames As String()
            Get

                ' One output name per stored path, at the same index.
                Dim myNames(myADSFileNames.Count - 1) As String
                For i As Integer = 0 To myADSFileNames.Count - 1

                    myNames(i) = ""
                    ' For example, "C:\sim\run1.ds" gives "\run1_ds"; Nothing compares equal to ""
                    ' here, so it also stays blank.
                    If myADSFileNames(i) <> "" Then myNames(i) = "\" & Path.GetFileNameWithoutExtension(myADSFileNames(i)) & Path.GetExtension(myADSFileNames(i)).Replace(".", "_")
                Next


                Return myNames

            End Get
        End Property

    End Class


End Module
