''' <summary>
''' Sends the active Excel workbook either to the clipboard or to the DoRIS web service, and keeps
''' track of a temporary copy of the file. Each action first checks that the workbook exists, is
''' saved and has a local path. An upload then copies the saved file into the temp folder and sends
''' that copy, so the open workbook itself is never handed to the service. The three upload methods
''' share the tmpFileName field: each one deletes the previous copy before making its own, and
''' closeMe removes the last one. Problems are reported in message boxes. False is returned only
''' when the service answers with an error text.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)>
Friend Class Webservice_Excel
    ''' <summary>
    ''' Full path of the last temp copy made by any upload method, or empty before the first upload.
    ''' It is shared by all three upload methods and closeMe.
    ''' </summary>
    Dim tmpFileName As String = ""

    ''' <summary>
    ''' Deletes the last temp copy, if one exists. Any error, such as the file still being locked,
    ''' is ignored because of On Error Resume Next.
    ''' </summary>
    Friend Sub closeMe()
        On Error Resume Next
        If Len(tmpFileName) > 0 Then
            If System.IO.File.Exists(tmpFileName) Then
                Kill(tmpFileName)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Converts the saved workbook file into a string and puts that string on the clipboard. No web
    ''' service call is made. Every path through the method returns True, so the caller learns of
    ''' problems only from the message boxes.
    ''' </summary>
    Friend Function copyDocumentToClipboard(ByVal activeDocument As Microsoft.Office.Interop.Excel.Workbook) As Boolean
        Dim lineNumber As Integer


        Try

            If activeDocument Is Nothing Then
                MsgBox(My.Resources.Resource1.msgfileisnothing, MsgBoxStyle.Information, mainModul.header)
                Return True
            End If
            ' The upload reads the file on disk, so unsaved changes would be missing. Save errors
            ' are swallowed. A workbook that still has no path or unsaved changes afterwards stops
            ' the upload, so the older version on disk is not sent.
            If activeDocument.Path = "" Or Not activeDocument.Saved Then
                Try
                    activeDocument.Save()
                Catch ex As Exception

                End Try
                If activeDocument.Path = "" Or Not activeDocument.Saved Then
                    MsgBox(My.Resources.Resource1.msgfilenotsaved, MsgBoxStyle.Information, mainModul.header)
                    Return True
                End If
            End If

            ' A workbook opened from a web location has a URL as its Path. Such a file cannot be
            ' read as a local file, so it is rejected with the same "not saved" message.
            If LCase(Left(activeDocument.Path, 4)) = "http" Then
                MsgBox(My.Resources.Resource1.msgfilenotsaved, MsgBoxStyle.Information, mainModul.header)
                Return True
            End If

            ' lineNumber is only a progress marker. Its value appears in the failure message to
            ' show how far the method got.
            lineNumber = 28
            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            Dim serializedDocument As String

            ' Reads the file at FullName, which the save checks above guarantee matches the
            ' workbook's current contents.
            serializedDocument = fileToDoRISFileString(activeDocument.FullName, "")

            copyStringToClipboard(serializedDocument)

            lineNumber = 50
            Cursor.Current = System.Windows.Forms.Cursors.Default


            Return True
        Catch ex As Exception
            ' Resets the cursor so that a failure does not leave the wait cursor showing.
            Cursor.Current = System.Windows.Forms.Cursors.Default

            MsgBox(My.Resources.Resource1.msgfailurecopydocumenttoclipboard _
            & vbNewLine & vbNewLine & My.Resources.Resource1.msgfailureline & " " & lineNumber & vbNewLine & Err.Description, MsgBoxStyle.Critical, mainModul.header)

            Return True
        End Try

    End Function
    ''' <summary>
    ''' Uploads the saved workbook as a new standalone document. The service's reply is treated as
    ''' an error text when it is non-empty and as success when it is empty. False is returned only
    ''' for that error text. Every other exit, including exceptions, returns True.
    ''' </summary>
    Friend Function newDocument(ByVal activeDocument As Microsoft.Office.Interop.Excel.Workbook) As Boolean
        Dim DoRIS As New WebService
        Dim docHash As New Hashtable
        Dim result As String
        Dim shortName As String
        Dim exPnt As Integer
        Dim lineNumber As Integer


        Try

            If activeDocument Is Nothing Then
                MsgBox(My.Resources.Resource1.msgfileisnothing, MsgBoxStyle.Information, mainModul.header)
                Return True
            End If
            ' Same save-or-stop rule as in copyDocumentToClipboard: the upload sends the file on
            ' disk, not the open workbook.
            If activeDocument.Path = "" Or Not activeDocument.Saved Then
                Try
                    activeDocument.Save()
                Catch ex As Exception

                End Try
                If activeDocument.Path = "" Or Not activeDocument.Saved Then
                    MsgBox(My.Resources.Resource1.msgfilenotsaved, MsgBoxStyle.Information, mainModul.header)
                    Return True
                End If
            End If

            If LCase(Left(activeDocument.Path, 4)) = "http" Then
                MsgBox(My.Resources.Resource1.msgfilenotsaved, MsgBoxStyle.Information, mainModul.header)
                Return True
            End If

            lineNumber = 28
            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            lineNumber = 29
            ' The service is set up with the user name, password and root URL from DoRISSettings
            ' before any request is made.
            DoRIS.setUser(DoRISSettings.UserName)

            lineNumber = 30
            DoRIS.setPass(DoRISSettings.DecPwd)
            lineNumber = 31
            DoRIS.RootURL = DoRISSettings.Url
            ' Removes the previous temp copy first, so only the newest copy remains. A failed
            ' delete, for example on a locked file, is ignored, and the copy below then runs
            ' against whatever file is left.
            Try
                lineNumber = 33
                If tmpFileName.Length > 0 Then
                    If System.IO.File.Exists(tmpFileName) Then
                        System.IO.File.Delete(tmpFileName)
                    End If
                End If
            Catch ex As Exception

            End Try
            lineNumber = 37
            ' GetTempPath ends with a directory separator, so appending the workbook name gives a
            ' full path in the temp folder.
            tmpFileName = System.IO.Path.GetTempPath & activeDocument.Name
            FileCopy(activeDocument.FullName, tmpFileName)

            ' Strips the extension from the last dot onward. For example, "Report.v2.xlsx" gives
            ' index 9 and "Report.v2", while a name without a dot is kept whole.
            exPnt = activeDocument.Name.LastIndexOf(".")
            If exPnt > -1 Then
                shortName = activeDocument.Name.Substring(0, exPnt)
            Else
                shortName = activeDocument.Name
            End If


            lineNumber = 45
            ' Besides the author and the document content, the FREI* pairs and ACCESS are all
            ' filled with the current user's id or long name.
            docHash.Add("URHEBNAM", DoRISSettings.UserLongName)
            lineNumber = 47
            docHash.Add("DOKINH", shortName)


            docHash.Add("FREIANID", DoRISSettings.UserName)
            docHash.Add("FREIANNA", DoRISSettings.UserLongName)
            docHash.Add("FREIDID", DoRISSettings.UserName)
            docHash.Add("FREIDNAM", DoRISSettings.UserLongName)
            docHash.Add("ACCESS", DoRISSettings.UserName)

            lineNumber = 49
            result = DoRIS.addNewDocumentBrowser(docHash, tmpFileName)

            lineNumber = 50
            Cursor.Current = System.Windows.Forms.Cursors.Default
            lineNumber = 51
            ' An empty result counts as success. Any other text is shown as the server's error,
            ' and the method returns False.
            If Len(result) > 0 Then
                lineNumber = 53
                MsgBox(My.Resources.Resource1.msgcheckconnection _
                       & vbNewLine & vbNewLine & My.Resources.Resource1.msgcheckconnectionerror _
                       & vbNewLine & result, MsgBoxStyle.Critical, mainModul.header)
                Return False
            End If

            Return True
        Catch ex As Exception
            Cursor.Current = System.Windows.Forms.Cursors.Default

            MsgBox(My.Resources.Resource1.msgfailurenewdocument _
            & vbNewLine & vbNewLine & My.Resources.Resource1.msgfailureline & " " & lineNumber & vbNewLine & Err.Description, MsgBoxStyle.Critical, mainModul.header)

            Return True
        End Try

    End Function
    ''' <summary>
    ''' Uploads the saved workbook into an existing process file described by WFvalues. The checks,
    ''' temp copy and result handling are the same as in newDocument. The metadata here carries only
    ''' the author and the document content.
    ''' </summary>
    Friend Function newDocumentToProcessFile(ByVal activeDocument As Microsoft.Office.Interop.Excel.Workbook, ByVal WFvalues As Hashtable) As Boolean
        Dim DoRIS As New WebService
        Dim docHash As New Hashtable
        Dim result As String
        Dim shortName As String
        Dim exPnt As Integer
        Dim lineNumber As Integer


        ' If WFvalues is Nothing, the method returns True at once, with no message and no upload.
        If WFvalues Is Nothing Then
            Return True
        End If


        Try


            If activeDocument Is Nothing Then
                MsgBox(My.Resources.Resource1.msgfileisnothing, MsgBoxStyle.Information, mainModul.header)
                Return True
            End If
            If activeDocument.Path = "" Or Not activeDocument.Saved Then
                Try
                    activeDocument.Save()
                Catch ex As Exception

                End Try
                If activeDocument.Path = "" Or Not activeDocument.Saved Then

                    MsgBox(My.Resources.Resource1.msgfilenotsaved, MsgBoxStyle.Information, mainModul.header)
                    Return True
                End If

            End If

            If LCase(Left(activeDocument.Path, 4)) = "http" Then
                MsgBox(My.Resources.Resource1.msgfilenotsaved, MsgBoxStyle.Information, mainModul.header)
                Return True

            End If


            lineNumber = 928
            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            lineNumber = 929
            DoRIS.setUser(DoRISSettings.UserName)

            lineNumber = 930
            DoRIS.setPass(DoRISSettings.DecPwd)
            lineNumber = 931
            DoRIS.RootURL = DoRISSettings.Url
            Try
                lineNumber = 933
                If tmpFileName.Length > 0 Then
                    If System.IO.File.Exists(tmpFileName) Then
                        System.IO.File.Delete(tmpFileName)
                    End If
                End If
            Catch ex As Exception

            End Try
            lineNumber = 937
            tmpFileName = System.IO.Path.GetTempPath & activeDocument.Name
            FileCopy(activeDocument.FullName, tmpFileName)
            exPnt = activeDocument.Name.LastIndexOf(".")
            If exPnt > -1 Then
                shortName = activeDocument.Name.Substring(0, exPnt)
            Else
                shortName = activeDocument.Name
            End If


            lineNumber = 945
            docHash.Add("URHEBNAM", DoRISSettings.UserLongName)
            lineNumber = 947
            docHash.Add("DOKINH", shortName)

            lineNumber = 949
            ' WFvalues is passed through unchanged, together with the metadata and the temp copy.
            result = DoRIS.addNewDocumentToProcessFile(docHash, tmpFileName, WFvalues)

            lineNumber = 950
            Cursor.Current = System.Windows.Forms.Cursors.Default
            lineNumber = 951
            If Len(result) > 0 Then
                lineNumber = 953
                MsgBox(My.Resources.Resource1.msgcheckconnection _
                       & vbNewLine & vbNewLine & My.Resources.Resource1.msgcheckconnectionerror _
                       & vbNewLine & result, MsgBoxStyle.Critical, mainModul.header)
                Return False
            End If

            Return True
        Catch ex As Exception
            Cursor.Current = System.Windows.Forms.Cursors.Default

            MsgBox(My.Resources.Resource1.msgfailurenewdocumentoprocessfile _
            & vbNewLine & vbNewLine & My.Resources.Resource1.msgfailureline & " " & lineNumber & vbNewLine & Err.Description, MsgBoxStyle.Critical, mainModul.header)

            Return True
        Finally

        End Try

    End Function
    ''' <summary>
    ''' Creates a new process and its first document in two service calls. First the workbook is
    ''' uploaded as a hidden document, then the process file is created. The two calls are linked by
    ''' the GUIDs generated at the start and by the number returned from the first call. Both calls
    ''' are made under the wait cursor.
    ''' </summary>
    Friend Function createNewProcessWithDocument(ByVal activeDocument As Microsoft.Office.Interop.Excel.Workbook) As Boolean
        Dim DoRIS As New WebService
        Dim result As String
        Dim shortName As String
        Dim exPnt As Integer

        Dim mailFHash As New Hashtable
        ' freigNummer and processGUID are each fetched once. freigNummer is used as FREIDID in
        ' both hash tables and is also passed to createNewProcessFile. processGUID is stored as
        ' the document's GUID and passed along too, so both records carry the same identifiers.
        Dim freigNummer As String = DoRIS.GetGUID
        Dim processGUID As String = DoRIS.GetGUID
        Dim winAktenzeichen As String = ""
        Dim lineNumber As Integer


        Try
            If activeDocument Is Nothing Then
                MsgBox(My.Resources.Resource1.msgfileisnothing, MsgBoxStyle.Information, mainModul.header)
                Return True
            End If
            If activeDocument.Path = "" Or Not activeDocument.Saved Then
                Try
                    activeDocument.Save()
                Catch ex As Exception

                End Try
                If activeDocument.Path = "" Or Not activeDocument.Saved Then
                    MsgBox(My.Resources.Resource1.msgfilenotsaved, MsgBoxStyle.Information, mainModul.header)
                    Return True
                End If

            End If
            If LCase(Left(activeDocument.Path, 4)) = "http" Then
                MsgBox(My.Resources.Resource1.msgfilenotsaved, MsgBoxStyle.Information, mainModul.header)
                Return True

            End If
            lineNumber = 808
            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            lineNumber = 809
            DoRIS.setUser(DoRISSettings.UserName)

            lineNumber = 810
            DoRIS.setPass(DoRISSettings.DecPwd)
            lineNumber = 811
            DoRIS.RootURL = DoRISSettings.Url

            'dokumenteigenschaft anlegen
            Dim docPHash As New Hashtable
            exPnt = activeDocument.Name.LastIndexOf(".")
            If exPnt > -1 Then
                shortName = activeDocument.Name.Substring(0, exPnt)
            Else
                shortName = activeDocument.Name
            End If

            lineNumber = 918
            docPHash.Add("DOKINH", shortName)

            lineNumber = 940
            docPHash.Add("GUID", processGUID)


            docPHash.Add("FREIANID", DoRISSettings.UserName)
            docPHash.Add("FREIANNA", DoRISSettings.UserLongName)
            docPHash.Add("FREIDID", freigNummer)
            ' FREIDNAM is the fixed text "Vorgang" in both hash tables, not a user name.
            docPHash.Add("FREIDNAM", "Vorgang")
            docPHash.Add("ACCESS", DoRISSettings.UserName)
            docPHash.Add("URHEBNAM", DoRISSettings.UserLongName)

            Try
                lineNumber = 33
                If tmpFileName.Length > 0 Then
                    If System.IO.File.Exists(tmpFileName) Then
                        System.IO.File.Delete(tmpFileName)
                    End If
                End If
            Catch ex As Exception

            End Try
            lineNumber = 37
            tmpFileName = System.IO.Path.GetTempPath & activeDocument.Name
            FileCopy(activeDocument.FullName, tmpFileName)

            lineNumber = 949
            ' The result of this upload is read in three ways. A numeric reply, such as "12345",
            ' becomes winAktenzeichen for the next call. A non-empty, non-numeric reply is an
            ' error. An empty reply lets the method continue with winAktenzeichen left empty.
            result = DoRIS.addNewDocumentToProcessFileHidden(docPHash, tmpFileName)
            lineNumber = 950
            Cursor.Current = System.Windows.Forms.Cursors.Default
            If IsNumeric(result) Then

                winAktenzeichen = result
                result = ""
                lineNumber = 951

            Else

                If Len(result) > 0 Then
                    lineNumber = 953
                    MsgBox(My.Resources.Resource1.msgcheckconnection _
                           & vbNewLine & vbNewLine & My.Resources.Resource1.msgcheckconnectionerror _
                           & vbNewLine & result, MsgBoxStyle.Critical, mainModul.header)
                    Return False
                End If

            End If

            ' The wait cursor is set again because it was reset right after the first call.
            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            lineNumber = 847
            'Faenger anlegen
            mailFHash.Add("AKTEINH", shortName)


            mailFHash.Add("FREIANID", DoRISSettings.UserName)
            mailFHash.Add("FREIANNA", DoRISSettings.UserLongName)
            mailFHash.Add("FREIDID", freigNummer)
            mailFHash.Add("FREIDNAM", "Vorgang")
            mailFHash.Add("ACCESS", DoRISSettings.UserName)
            ' URHEBAM and ERFAM both receive today's date as day.month.year. URHEBNAM here gets
            ' the user name, not the long name used in the document metadata.
            mailFHash.Add("URHEBAM", Now.ToString("dd.MM.yyyy"))
            mailFHash.Add("URHEBNAM", DoRISSettings.UserName)
            mailFHash.Add("ERFAM", Now.ToString("dd.MM.yyyy"))
            lineNumber = 860
            ' This call counts as successful only if it returns a numeric reply. Any other reply,
            ' even an empty one, is shown as plain information, and the method returns False. By
            ' then the hidden document from the first call has already been uploaded.
            result = DoRIS.createNewProcessFile(mailFHash, freigNummer, processGUID, winAktenzeichen)
            Cursor.Current = System.Windows.Forms.Cursors.Default
            If IsNumeric(result) Then

                winAktenzeichen = result
                result = ""
            Else

                MsgBox(result, MsgBoxStyle.Information, mainModul.header)
                Return False

            End If


            Return True
        Catch ex As Exception
            ' As in the other methods, an exception resets the cursor, reports the progress marker
            ' and Err.Description, and still returns True.
            Cursor.Current = System.Windows.Forms.Cursors.Default

            MsgBox(My.Resources.Resource1.msgfailurecreatenewprocesswithdocument _
            & vbNewLine & vbNewLine & My.Resources.Resource1.msgfailureline & " " & lineNumber & vbNewLine & Err.Description, MsgBoxStyle.Critical, mainModul.header)

            Return True
        End Try
    End Function
End Class
