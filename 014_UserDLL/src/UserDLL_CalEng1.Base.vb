''' <summary>
''' The user engine takes its standards and EquivalentDefinition from the engines' base class.
''' </summary>
Partial Public Class UserDLL_CalEng1
    Inherits CalibrationEngine
End Class
