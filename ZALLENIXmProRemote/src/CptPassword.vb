''' <summary>
''' Keyed, reversible encoding of the stored user password (My.Settings.UserPasswort): each
''' character is shifted by the key character at the same position, repeating the key.
''' </summary>
Public Class CptPassword

    Public Function EncodeString(ByVal Text As String, ByVal Key As String) As String
        Return Shift(Text, Key, 1)
    End Function

    Public Function DecodeString(ByVal Text As String, ByVal Key As String) As String
        Return Shift(Text, Key, -1)
    End Function

    Private Function Shift(ByVal Text As String, ByVal Key As String, ByVal Direction As Integer) As String
        Dim Result As New System.Text.StringBuilder
        For i As Integer = 0 To Len(Text) - 1
            Result.Append(ChrW((AscW(Text(i)) + Direction * AscW(Key(i Mod Key.Length)) + &H10000) Mod &H10000))
        Next
        Return Result.ToString
    End Function

End Class
