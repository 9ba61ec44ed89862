''' <summary>
''' Turns a field value into trimmed text, with DBNull or Nothing giving an empty string.
''' </summary>
Module General

    Friend Function fld2str(wert As Object) As String

        If IsDBNull(wert) OrElse wert Is Nothing Then
            fld2str = ""
        Else
            fld2str = wert.ToString().Trim()
        End If

    End Function

End Module
