''' <summary>
''' Codes the passwords kept in the settings store.
''' </summary>
Friend Module crypt
    ''' <summary>
    ''' Codes text with a key stream from a random generator seeded by key. A printable ASCII
    ''' character c becomes (k - c) mod 95 within that range, so the result stays storable and
    ''' coding it again with the same key gives the text back. Other characters stay as they are.
    ''' </summary>
    Friend Function RndCrypt(ByVal text As String, ByVal key As String) As String
        Dim seed As Integer = 0
        For Each c As Char In key
            seed = (seed * 31 + AscW(c)) Mod 1000003
        Next
        Dim keyStream As New Random(seed)
        Dim result As New Text.StringBuilder
        For Each c As Char In If(text, "")
            Dim k As Integer = keyStream.Next(95)
            Dim code As Integer = AscW(c) - 32
            If code >= 0 And code < 95 Then
                result.Append(ChrW(32 + ((k - code) Mod 95 + 95) Mod 95))
            Else
                result.Append(c)
            End If
        Next
        Return result.ToString
    End Function
End Module
