Public Class Mechanism
    ''' <summary>
    ''' Set by MechanismRepository.Add, which adds the group prefix only when Systematic is False.
    ''' </summary>
    Public MechanismKey As String = ""          ' unique key in collection of all mechanisms: MechanismName or MechanismGroup:MechanismName if MechanismGroup has characters
    Public MechanismGroup As String = ""        ' grouping of related mechanisms
    Public MechanismName As String = ""         ' Name by which the mechanism is referred to synthetically
    Public Systematic As Boolean = True         ' True if LS and NB (non-atomic) AND scaled by DUT, not True if float model
    Public FileS As String = ""                 ' Name of back-end file that contains :s ;S and !s :Sinv
    Public FileTotal As String = ""             ' Name of file that contains JSigma vector and ;S
    Public FileTotalAux As String = ""          ' Name of file that contains JSigma vector and :S
    Public FileSP1 As String = ""               ' Name of file that contains SP1
    Public FileSP2 As String = ""               ' Name of file that contains SP2
    Public FileEmbed As String = ""             ' Name of file that contains small signal model data
    Public FileEmbedAux As String = ""          ' Name of file that contains Auxillary data
    '
    Public JsigmaIndex As Integer = -1          ' JsigmaIndex for this mechanism, if a systematic mechanism; -1 for others
    '
    '
    Public Sub New()

    End Sub
    '
    Public Sub ClearErrors()
        ' Resets only the key, name, Systematic, the total and embed files and JsigmaIndex;
        ' MechanismGroup, FileS, FileSP1 and FileSP2 keep their values.
        MechanismKey = ""
        MechanismName = ""          ' Name by which the mechanism is referred to synthetically
        Systematic = True   ' True if LS and NB (non-atomic) AND scaled by DUT, not True if float model
        FileTotal = ""
        FileTotalAux = ""
        FileEmbed = ""
        FileEmbedAux = ""
        JsigmaIndex = -1          ' JsigmaIndex for this mechanism, if a systematic mechanism; -1 if a non-atomic or variable size mechanism
    End Sub
    '
    Public Sub ClearAll()
        ' Returns every field to its initial value, including the group and all file names.
        MechanismKey = ""
        MechanismGroup = ""          ' grouping of related mechanisms
        MechanismName = ""           ' Name by which the mechanism is referred to synthetically
        Systematic = True   ' True if LS and NB (non-atomic) AND scaled by DUT, not True if float model
        FileS = ""
        FileTotal = ""
        FileTotalAux = ""
        FileSP1 = ""
        FileSP2 = ""
        FileEmbed = ""
        FileEmbedAux = ""
        JsigmaIndex = -1          ' JsigmaIndex for this mechanism, if a systematic mechanism; -1 if a non-atomic or variable size mechanism
    End Sub

End Class
