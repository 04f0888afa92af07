''' <summary>
''' Keeps one Mechanism per key, merging repeated adds. Add derives the key from the name: "/D"
''' becomes "/&lt;D&gt;" and "/dD" becomes "/d&lt;D&gt;", and a non-systematic mechanism gets its
''' group and a colon in front. A known key has its stored entry updated; a new key gets a copy
''' appended to the array and registered in the collection under that key.
''' </summary>
Public Class MechanismRepository
    Public MechanismColl As Collection = New Collection

    ''' <summary>
    ''' Index of the last filled array slot; -1 means the array is empty.
    ''' </summary>
    Private N As Integer = -1
    Private myMechanismArray() As Mechanism
    '
    Public Sub Add(ByVal NewMechanism As Mechanism)
        '
        Dim Key As String = NewMechanism.MechanismName
        ' Example: "Vth/D" becomes "Vth/<D>"; with Systematic False and group "G" the key becomes
        ' "G:Vth/<D>".
        If InStrRev(Key, "/D") <> 0 Then Key = Replace(Key, "/D", "/<D>")
        If InStrRev(Key, "/dD") <> 0 Then Key = Replace(Key, "/dD", "/d<D>")
        '
        If NewMechanism.Systematic = False Then
            ' The prefix is added even when the group is empty, giving ":Name".
            Key = NewMechanism.MechanismGroup + ":" + Key
        End If
        NewMechanism.MechanismKey = Key
        '
        If MechanismColl.Contains(Key) Then
            ' Only non-empty file names and a non-negative JsigmaIndex overwrite stored values;
            ' name, group and Systematic keep their first values.
            Dim ThisMechanism As Mechanism = MechanismColl(Key)
            If NewMechanism.FileS <> "" Then ThisMechanism.FileS = NewMechanism.FileS
            If NewMechanism.FileTotal <> "" Then ThisMechanism.FileTotal = NewMechanism.FileTotal
            If NewMechanism.FileTotalAux <> "" Then ThisMechanism.FileTotalAux = NewMechanism.FileTotalAux
            If NewMechanism.FileSP1 <> "" Then ThisMechanism.FileSP1 = NewMechanism.FileSP1
            If NewMechanism.FileSP2 <> "" Then ThisMechanism.FileSP2 = NewMechanism.FileSP2
            If NewMechanism.FileEmbed <> "" Then ThisMechanism.FileEmbed = NewMechanism.FileEmbed
            If NewMechanism.FileEmbedAux <> "" Then ThisMechanism.FileEmbedAux = NewMechanism.FileEmbedAux
            If NewMechanism.JsigmaIndex >= 0 Then ThisMechanism.JsigmaIndex = NewMechanism.JsigmaIndex
            Exit Sub
        Else
            N += 1
            If N = 0 Then
                ReDim myMechanismArray(N)
            Else
                ReDim Preserve myMechanismArray(N)
            End If
            ' The caller's object is copied, not stored, though its MechanismKey is still set
            ' above.
            myMechanismArray(N) = New Mechanism
            myMechanismArray(N).MechanismName = NewMechanism.MechanismName
            myMechanismArray(N).MechanismGroup = NewMechanism.MechanismGroup
            myMechanismArray(N).FileS = NewMechanism.FileS
            myMechanismArray(N).FileTotal = NewMechanism.FileTotal
            myMechanismArray(N).FileTotalAux = NewMechanism.FileTotalAux
            myMechanismArray(N).FileSP1 = NewMechanism.FileSP1
            myMechanismArray(N).FileSP2 = NewMechanism.FileSP2
            myMechanismArray(N).FileEmbed = NewMechanism.FileEmbed
            myMechanismArray(N).FileEmbedAux = NewMechanism.FileEmbedAux
            myMechanismArray(N).Systematic = NewMechanism.Systematic
            myMechanismArray(N).JsigmaIndex = NewMechanism.JsigmaIndex
            myMechanismArray(N).MechanismKey = Key
            ' The array and the collection hold the same object, so a later merge updates both.
            MechanismColl.Add(myMechanismArray(N), Key)
        End If

    End Sub

End Class
