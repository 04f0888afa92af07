Partial Public Module PostProcessorModule
    ''' <summary>
    ''' The post-processors hand their results back as an object array: an array is returned as its
    ''' elements, any other object as a one-element array.
    ''' </summary>
    Public Function ToArray(ByVal o As Object) As Object()
        If TypeOf o Is Object() Then Return CType(o, Object())
        If TypeOf o Is Array Then
            Dim a As Array = CType(o, Array)
            Dim r(a.Length - 1) As Object
            Dim i As Integer = 0
            For Each Item As Object In a
                r(i) = Item
                i += 1
            Next
            Return r
        End If
        Return New Object() {o}
    End Function
End Module
