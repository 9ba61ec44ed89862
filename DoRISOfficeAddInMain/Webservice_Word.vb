' Takes the active Word document and passes it on in one of four ways: as a string for the
' clipboard, as a new document, as a document added to a process file, or as a new process file
' built around a document uploaded for it. Each action first checks that the document exists, is
' saved to a local path and is not at a web address, and tries to save it once if needed. The
' upload actions send a copy in the temp folder and keep its path in tmpFileName. The next upload
' deletes that copy, and closeMe removes the last one. Failures appear in message boxes, and Erl
' reports the last numeric label that ran before the error.
Imports System.IO
Imports Microsoft.Office.Interop
Imports System.Windows.Forms


<Runtime.InteropServices.ComVisible(False)> _
Class Webservice_Word

    ''' <summary>
    ''' Path of the most recent temp copy, shared by all upload actions. An empty string means no
    ''' copy has been made yet.
    ''' </summary>
    Dim tmpFileName As String = ""

    ''' <summary>
    ''' Call this when the add-in shuts down, so the last temp copy is not left behind. On Error
    ''' Resume Next makes any failure to delete it silent.
    ''' </summary>
    Friend Sub closeMe()
        On Error Resume Next
        If Len(tmpFileName) > 0 Then
            If File.Exists(tmpFileName) = True Then
                Kill(tmpFileName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Always returns True, whether the document is rejected, copied or fails. The saved file is
    ''' read in place from its full path, and no temp copy is made.
    ''' </summary>
    Friend Function copyDocumentToClipboard(ByVal activeDocument As Word.Document) As Boolean

        Try

            'check wether document is nothing
            If activeDocument Is Nothing Then
                MsgBox(My.Resources.Resource1.msgfileisnothing, MsgBoxStyle.Information, header)
                Return True
            End If

            'check wether document is saved on the hard-drive and not a temporary file
            If activeDocument.Path = "" Or activeDocument.Saved = False Then
                Try
                    activeDocument.Save()
                Catch ex As Exception
                End Try
                ' Save can be cancelled or fail, also on a stored but locked file. The exception is
                ' swallowed, so an empty Path or unsaved changes here reject the document.
                If activeDocument.Path = "" Or activeDocument.Saved = False Then
                    MsgBox(My.Resources.Resource1.msgfilenotsaved, MsgBoxStyle.Information, header)
                    Return True
                End If
            End If


            ' Paths starting with "http:" or "https:", in any case, are web addresses and rejected.
            If activeDocument.Path.StartsWith("http", StringComparison.OrdinalIgnoreCase) Then
                MsgBox(My.Resources.Resource1.msgfilenotsaved, MsgBoxStyle.Information, header)
                Return True
            End If

28:         Cursor.Current = Cursors.WaitCursor

            ' The second argument is passed as an empty string, and the string that comes back
            ' goes to copyStringToClipboard.
            Dim fileString = fileToDoRISFileString(activeDocument.FullName, "")

            copyStringToClipboard(fileString)

50:         Cursor.Current = Cursors.Default

            Return True

        Catch ex As Exception
            ' Erl gives the last numeric label reached. Label 28 means the failure came after the
            ' wait cursor was set, inside fileToDoRISFileString or the clipboard copy.
            Dim myerl = Erl()
55:         Cursor.Current = Cursors.Default
56:
57:         MsgBox(My.Resources.Resource1.msgfailurecopydocumenttoclipboard & vbNewLine & vbNewLine & My.Resources.Resource1.msgfailureline & " " & myerl & vbNewLine & Err.Description, MsgBoxStyle.Critical, header)
            Return True
        End Try

    End Function

    ''' <summary>
    ''' Returns False only when addNewDocumentBrowser returns text, which has already been shown as
    ''' a connection error. Rejected documents and caught exceptions both return True.
    ''' </summary>
    Friend Function newDocument(ByVal activeDocument As Word.Document) As Boolean

        ' The credentials and root URL are set on this instance at labels 29 to 31, before any
        ' upload call.
        Dim WS As New WebService

        'holen der Eingabewerte
        Dim values As New Hashtable

        Try

            'check wether document is nothing
            If activeDocument Is Nothing Then
                MsgBox(My.Resources.Resource1.msgfileisnothing, MsgBoxStyle.Information, header)
                Return True
            End If

            'check wether document is saved on the hard-drive and not a temporary file
            If activeDocument.Path = "" Or activeDocument.Saved = False Then
                ' Same save-then-recheck rule as copyDocumentToClipboard: a failed or cancelled
                ' save leaves Saved False, and the document is rejected.
                Try
                    activeDocument.Save()
                Catch ex As Exception
                End Try
                If activeDocument.Path = "" Or activeDocument.Saved = False Then
                    MsgBox(My.Resources.Resource1.msgfilenotsaved, MsgBoxStyle.Information, header)
                    Return True
                End If
            End If

            If activeDocument.Path.StartsWith("http", StringComparison.OrdinalIgnoreCase) Then
                MsgBox(My.Resources.Resource1.msgfilenotsaved, MsgBoxStyle.Information, header)
                Return True
            End If

28:         Cursor.Current = Cursors.WaitCursor
29:         WS.setUser(DoRISSettings.UserName)
30:         WS.setPass(DoRISSettings.DecPwd)
31:         WS.RootURL = DoRISSettings.Url

            ' The previous temp copy is deleted first. Any failure is ignored, so an old file may
            ' remain.
            Try
33:             If tmpFileName.Length > 0 Then
                    If File.Exists(tmpFileName) = True Then
                        File.Delete(tmpFileName)
                    End If
                End If
            Catch ex As Exception

            End Try
37:         tmpFileName = Path.GetTempPath() & activeDocument.Name

            ' The copy is named after the document alone, so two documents with the same name
            ' share one temp path. The copy, not the open file, is what gets uploaded.
            FileCopy(activeDocument.FullName, tmpFileName)


            Dim fileName As String

            ' The text after the last dot is cut off as the extension. For example,
            ' "Report.final.docx" gives pos 12 and "Report.final", while a name with no dot, such
            ' as "README", is kept whole.
            Dim pos As Integer = activeDocument.Name.LastIndexOf(".")
            If pos > -1 Then
                fileName = activeDocument.Name.Substring(0, pos)
            Else
                fileName = activeDocument.Name
            End If


45:         values.Add("URHEBNAM", DoRISSettings.UserLongName)

47:         values.Add("DOKINH", fileName)
            ' The same user name or long name fills several fields. Hashtable.Add throws on a
            ' duplicate key, so each key may appear only once.
            values.Add("FREIANID", DoRISSettings.UserName)
            values.Add("FREIANNA", DoRISSettings.UserLongName)
            values.Add("FREIDID", DoRISSettings.UserName)
            values.Add("FREIDNAM", DoRISSettings.UserLongName)
            values.Add("ACCESS", DoRISSettings.UserName)

            ' An empty result means the upload succeeded. Any other text is an error message from
            ' the web service.
            Dim result As String
49:         result = WS.addNewDocumentBrowser(values, tmpFileName)

50:         Cursor.Current = Cursors.Default

51:         If Len(result) > 0 Then
52:
53:             MsgBox(My.Resources.Resource1.msgcheckconnection & vbNewLine & vbNewLine & My.Resources.Resource1.msgcheckconnectionerror & vbNewLine & result, MsgBoxStyle.Critical, header)
                Return False
            Else
                Return True
            End If

        Catch ex As Exception
            ' Erl tells where the failure happened: label 37 or 45 points to building the temp
            ' copy or the values, and label 49 points to the upload itself.
            Dim myerl = Erl()
55:         Cursor.Current = Cursors.Default
56:
57:         MsgBox(My.Resources.Resource1.msgfailurenewdocument & vbNewLine & vbNewLine & My.Resources.Resource1.msgfailureline & " " & myerl & vbNewLine & Err.Description, MsgBoxStyle.Critical, header)
            Return True
        End Try

    End Function

    ''' <summary>
    ''' Adds the document to the process file that WFvalues describes. WFvalues is handed unchanged
    ''' to addNewDocumentToProcessFile. Only the author and content fields are sent for the document
    ''' itself.
    ''' </summary>
    Friend Function newDocumentToProcessFile(ByVal activeDocument As Word.Document, ByVal WFvalues As Hashtable) As Boolean
        Dim result As String

        Dim WS As New WebService
        'holen der Eingabewerte
        Dim values As New Hashtable

        ' With no workflow values it returns True at once, before any check and without a message.
        If WFvalues Is Nothing Then Return True

        Try

            'check wether document is nothing
            If activeDocument Is Nothing Then
                MsgBox(My.Resources.Resource1.msgfileisnothing, MsgBoxStyle.Information, header)
                Return True
            End If

            'check wether document is saved on the hard-drive and not a temporary file
            If activeDocument.Path = "" Or activeDocument.Saved = False Then
                ' The same save-then-recheck rule as the other actions.
                Try
                    activeDocument.Save()
                Catch ex As Exception
                End Try
                If activeDocument.Path = "" Or activeDocument.Saved = False Then
                    MsgBox(My.Resources.Resource1.msgfilenotsaved, MsgBoxStyle.Information, header)
                    Return True
                End If
            End If

            If activeDocument.Path.StartsWith("http", StringComparison.OrdinalIgnoreCase) Then
                MsgBox(My.Resources.Resource1.msgfilenotsaved, MsgBoxStyle.Information, header)
                Return True
            End If


928:        Cursor.Current = Cursors.WaitCursor
929:        WS.setUser(DoRISSettings.UserName)
930:        WS.setPass(DoRISSettings.DecPwd)
931:        WS.RootURL = DoRISSettings.Url

            ' The temp copy is managed exactly as in newDocument and shares the same tmpFileName
            ' field.
            Try
933:            If tmpFileName.Length > 0 Then
                    If File.Exists(tmpFileName) = True Then
                        File.Delete(tmpFileName)
                    End If
                End If
            Catch ex As Exception

            End Try
937:        tmpFileName = Path.GetTempPath() & activeDocument.Name

            ' If FileCopy fails, for example because the source cannot be read, the Catch below
            ' reports it and returns True.
            FileCopy(activeDocument.FullName, tmpFileName)


            Dim fileName As String


            Dim pos As Integer = activeDocument.Name.LastIndexOf(".")
            If pos > -1 Then
                fileName = activeDocument.Name.Substring(0, pos)
            Else
                fileName = activeDocument.Name
            End If


945:        values.Add("URHEBNAM", DoRISSettings.UserLongName)


947:        values.Add("DOKINH", fileName)
949:        result = WS.addNewDocumentToProcessFile(values, tmpFileName, WFvalues)

950:        Cursor.Current = Cursors.Default

951:        If Len(result) > 0 Then
952:
953:            MsgBox(My.Resources.Resource1.msgcheckconnection & vbNewLine & vbNewLine & My.Resources.Resource1.msgcheckconnectionerror & vbNewLine & result, MsgBoxStyle.Critical, header)
                ' False is returned only after the web service reports an error; the message box
                ' has already shown its text.
                Return False
            Else
                Return True
            End If

        Catch ex As Exception
            ' The labels in the 900s separate this method's failure points from those in
            ' newDocument.
            Dim myerl = Erl()
955:        Cursor.Current = Cursors.Default
956:
957:        MsgBox(My.Resources.Resource1.msgfailurenewdocumentoprocessfile & vbNewLine & vbNewLine & My.Resources.Resource1.msgfailureline & " " & myerl & vbNewLine & Err.Description, MsgBoxStyle.Critical, header)
            Return True
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Works in two steps: it uploads the document hidden, then creates a process file that refers
    ''' to that document. Returns False when either step reports an error, and True on success, on a
    ''' rejected document or after an exception.
    ''' </summary>
    Friend Function createNewProcessWithDocument(ByVal activeDocument As Word.Document) As Boolean

        Dim WS As New WebService
        Dim values As New Hashtable
        ' Both GUIDs are created before the Try block. FREIDID is shared by the document and the
        ' process file, which ties the two together, and DokGUID is sent with both.
        Dim FREIDID As String = WS.GetGUID() ' Process ID
        Dim DokGUID As String = WS.GetGUID() ' Dokument GUID
        Dim docID As String = ""

        Try

            'check wether document is nothing
            If activeDocument Is Nothing Then
                MsgBox(My.Resources.Resource1.msgfileisnothing, MsgBoxStyle.Information, header)
                Return True
            End If

            'check wether document is saved on the hard-drive and not a temporary file
            If activeDocument.Path = "" Or activeDocument.Saved = False Then
                Try
                    activeDocument.Save()
                Catch ex As Exception
                End Try
                If activeDocument.Path = "" Or activeDocument.Saved = False Then
                    MsgBox(My.Resources.Resource1.msgfilenotsaved, MsgBoxStyle.Information, header)
                    Return True
                End If
            End If


            If activeDocument.Path.StartsWith("http", StringComparison.OrdinalIgnoreCase) Then
                MsgBox(My.Resources.Resource1.msgfilenotsaved, MsgBoxStyle.Information, header)
                Return True
            End If


808:        Cursor.Current = Cursors.WaitCursor
809:        WS.setUser(DoRISSettings.UserName)
810:        WS.setPass(DoRISSettings.DecPwd)
811:        WS.RootURL = DoRISSettings.Url

            ' Fields for the document upload. The process file has its own Hashtable, values, so
            ' that each web service call gets a separate set of keys.
            Dim docValues As Hashtable
            docValues = New Hashtable

            Dim result As String


            Dim fileName As String

            Dim pos As Integer = activeDocument.Name.LastIndexOf(".")
            If pos > -1 Then
                fileName = activeDocument.Name.Substring(0, pos)
            Else
                fileName = activeDocument.Name
            End If

918:        docValues.Add("DOKINH", fileName)
940:        docValues.Add("GUID", DokGUID)
            docValues.Add("FREIANID", DoRISSettings.UserName)
            docValues.Add("FREIANNA", DoRISSettings.UserLongName)
            docValues.Add("FREIDID", FREIDID)
            docValues.Add("FREIDNAM", "Vorgang")
            docValues.Add("ACCESS", DoRISSettings.UserName)
            docValues.Add("URHEBNAM", DoRISSettings.UserLongName)

            ' The temp copy is made after docValues is built, using the same delete-then-copy
            ' steps as the other uploads.
            Try
33:             If tmpFileName.Length > 0 Then
                    If File.Exists(tmpFileName) = True Then
                        File.Delete(tmpFileName)
                    End If
                End If
            Catch ex As Exception

            End Try
37:         tmpFileName = Path.GetTempPath() & activeDocument.Name

            FileCopy(activeDocument.FullName, tmpFileName)


949:        result = WS.addNewDocumentToProcessFileHidden(docValues, tmpFileName)

950:        Cursor.Current = Cursors.Default

            ' Only a numeric result is the document number. An empty result leaves docID empty and
            ' carries on, and any other text is treated as an error.
            If IsNumeric(result) = True Then
                'if the result is numeric, the document was created successfully

                docID = result
                result = ""
951:

            ElseIf Len(result) > 0 Then
952:
953:            MsgBox(My.Resources.Resource1.msgcheckconnection & vbNewLine & vbNewLine & My.Resources.Resource1.msgcheckconnectionerror & vbNewLine & result, MsgBoxStyle.Critical, header)
                Return False
            End If

            ' The second step runs only if the first returned a number or nothing. In the empty
            ' case, docID stays "" when it is passed to createNewProcessFile.
            Cursor.Current = Cursors.WaitCursor
847:        values.Add("AKTEINH", fileName)
            ' Process file fields: the content field reuses the document's base name, and the
            ' FREIDID value matches docValues.
            values.Add("FREIANID", DoRISSettings.UserName)
            values.Add("FREIANNA", DoRISSettings.UserLongName)
            values.Add("FREIDID", FREIDID)
            values.Add("FREIDNAM", "Vorgang")
            values.Add("ACCESS", DoRISSettings.UserName)
            ' Dates use the day.month.year form with two-digit day and month, built from the local
            ' clock at call time.
            values.Add("URHEBAM", Now.ToString("dd.MM.yyyy"))
            values.Add("URHEBNAM", DoRISSettings.UserName)
            values.Add("ERFAM", Now.ToString("dd.MM.yyyy"))

860:        result = WS.createNewProcessFile(values, FREIDID, DokGUID, docID)

            Cursor.Current = Cursors.Default

            ' Any non-numeric result counts as failure, and that includes an empty string. Its
            ' text is shown as plain information, not as a connection error.
            If IsNumeric(result) = True Then
                'if the result ist numeric than process file was created successfully
                docID = result
                result = ""
            Else
                MsgBox(result, MsgBoxStyle.Information, header)
                Return False
            End If

            ' Reached only when both web service calls returned numbers, or when the first
            ' returned nothing and the second returned a number.
            Return True

        Catch ex As Exception
            ' Labels 808 to 811 and 918 to 953 cover the first step, and labels 847 and 860 cover
            ' the process file step.
            Dim myerl = Erl()
955:        Cursor.Current = Cursors.Default
956:
957:        MsgBox(My.Resources.Resource1.msgfailurecreatenewprocesswithdocument & vbNewLine & vbNewLine & My.Resources.Resource1.msgfailureline & " " & myerl & vbNewLine & Err.Description, MsgBoxStyle.Critical, header)
            Return True
        End Try

    End Function

End Class
