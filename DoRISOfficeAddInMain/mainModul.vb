''' <summary>
''' What the add-ins share: the message title, the settings caption, and the resource, file and
''' clipboard helpers.
''' </summary>
Public Module mainModul
    ''' <summary>Title of the message boxes; each Connect_*.init sets it from getHeader().</summary>
    Public header As String = ""
    ''' <summary>Caption of the options page; Connect sets it.</summary>
    Public SettingsCaption As String = ""
    Public chkSettingsButtonVisible As Boolean = True

    Public Function getResourceString(ByVal name As String) As String
        Return My.Resources.Resource1.ResourceManager.GetString(name, My.Resources.Resource1.Culture)
    End Function

    ''' <summary>The Resource1 icon of that name as an image, or Nothing.</summary>
    Public Function getPicture(ByVal name As String) As Image
        Dim picture As Icon = CType(My.Resources.Resource1.ResourceManager.GetObject(name, My.Resources.Resource1.Culture), Icon)
        If picture Is Nothing Then Return Nothing
        Return picture.ToBitmap()
    End Function

    ''' <summary>
    ''' The whole file as one clipboard entry, "data:application/octet-stream;name=NAME;base64,DATA".
    ''' An empty name stands for the file's own name; a name without the file's extension gets it.
    ''' </summary>
    Public Function fileToDoRISFileString(ByVal file As String, ByVal name As String) As String
        Dim extension As String = IO.Path.GetExtension(file)
        If name = "" Then
            name = IO.Path.GetFileName(file)
        ElseIf Not name.EndsWith(extension, StringComparison.OrdinalIgnoreCase) Then
            name &= extension
        End If
        Return "data:application/octet-stream;name=" & Uri.EscapeDataString(name) & ";base64," & Convert.ToBase64String(IO.File.ReadAllBytes(file))
    End Function

    Public Sub copyStringToClipboard(ByVal text As String)
        Clipboard.SetText(text)
    End Sub

    ''' <summary>
    ''' The text with the characters a file name cannot hold (\ / : * ? " &lt; &gt; | and control
    ''' characters) replaced by "_", trimmed; "(leer)" when nothing is left.
    ''' </summary>
    Public Function toFileName(ByVal text As String) As String
        Dim name As New Text.StringBuilder
        For Each c As Char In If(text, "")
            name.Append(If(Char.IsControl(c) OrElse "\/:*?""<>|".Contains(c), "_"c, c))
        Next
        Dim result As String = name.ToString.Trim
        Return If(result = "", "(leer)", result)
    End Function
End Module
