''' <summary>
''' Declarations shared by the VNA uncertainty programs.
''' </summary>
Public Module GeneralDeclarations
    ''' <summary>
    ''' The kinds of analyzer, in the order of the VNADataType list.
    ''' </summary>
    Public Enum VNATypeNames
        vtVNA = 0
        vtLSNA = 2
    End Enum
End Module
