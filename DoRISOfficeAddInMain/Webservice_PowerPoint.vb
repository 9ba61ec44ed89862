' Sends the active PowerPoint presentation to a document service through the WebService class, or
' puts a string built from its file path on the clipboard. Each action first runs the same gate:
' the presentation must exist, be saved to a path, and not sit at an http location; otherwise a
' notice is shown and the action ends. Upload actions copy the saved file into the temp folder,
' keep that path in tmpFileName, and pass it to a WebService set up with DoRISSettings credentials
' and URL. The temp copy is deleted before the next copy and by closeMe, so an instance tracks one
' temp file at a time.
Imports DoRISOfficeAddInMain.mainModul

<System.Runtime.InteropServices.ComVisible(False)> _
Class Webservice_PowerPoint
    ''' <summary>
    ''' Path of the temp copy made by the latest upload, or "" when none exists. It is read and
    ''' replaced by each upload method and deleted by closeMe.
    ''' </summary>
    Dim tmpFileName As String

    Public Sub New()
        tmpFileName = ""
    End Sub
    ''' <summary>
    ''' Adopts an existing temp path, so closeMe or the next upload will delete that file.
    ''' </summary>
    Sub New(tmpFileName As String)

        Me.tmpFileName = tmpFileName
    End Sub

    Friend Sub closeMe()
        ' Cleanup ignores every error, so a locked or already removed file ends the call quietly.
        ' The field keeps its value, and a repeated call only finds the file missing.
        On Error Resume Next
        If Len(tmpFileName) > 0 Then
            If System.IO.File.Exists(tmpFileName) Then
                Kill(tmpFileName)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Works from the file on disk, so the saved state must match the open presentation. All paths
    ''' return True, so a caller cannot tell a copied string from a stop at one of the notices.
    ''' </summary>
    Friend Function copyDocumentToClipboard(ByVal activeDocument As Microsoft.Office.Interop.PowerPoint.Presentation) As Boolean
        Dim errline As Integer

        Try

            If activeDocument Is Nothing Then
                MsgBox(My.Resources.Resource1.msgfileisnothing, MsgBoxStyle.Information, mainModul.header)
                Return True
            End If

            ' Or does not short-circuit, so Saved is read even when Path is empty. A saved
            ' presentation with no pending changes skips Save entirely.
            If (activeDocument.Path = "" Or activeDocument.Saved = Microsoft.Office.Core.MsoTriState.msoFalse) Then

                Try
                    ' A failed or cancelled save is swallowed here. The check below tests whether
                    ' a file now exists and holds the changes.
                    activeDocument.Save()
                Catch ex As Exception

                End Try
                ' After the attempted save, the action stops with a notice unless the presentation
                ' now has a path and no unsaved changes.
                If activeDocument.Path = "" Or activeDocument.Saved = Microsoft.Office.Core.MsoTriState.msoFalse Then
                    MsgBox(My.Resources.Resource1.msgfilenotsaved, MsgBoxStyle.Information, mainModul.header)
                    Return True
                End If
            End If

            ' A presentation opened from an http: or https: location has no local file to copy, so
            ' it is treated like an unsaved one. The test ignores case.
            If (activeDocument.Path.StartsWith("http", StringComparison.OrdinalIgnoreCase)) Then
                MsgBox(My.Resources.Resource1.msgfilenotsaved, MsgBoxStyle.Information, mainModul.header)
                Return True
            End If
28:         System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            ' The string is built from the full local path with an empty second argument and then
            ' placed on the clipboard.
            Dim fileString As String = fileToDoRISFileString(activeDocument.FullName, "")
            copyStringToClipboard(fileString)

50:         System.Windows.Forms.Cursor.Current = Cursors.Default
            Return True
        Catch ex As Exception
            ' Erl returns the last numbered line label reached before the exception. The message
            ' shows that label with Err.Description, after the wait cursor has been reset.
            errline = Erl()
55:         System.Windows.Forms.Cursor.Current = Cursors.Default
56:
57:         MsgBox(My.Resources.Resource1.msgfailurecopydocumenttoclipboard & vbNewLine & vbNewLine & My.Resources.Resource1.msgfailureline & " " & errline & vbNewLine & Err.Description, MsgBoxStyle.Critical, mainModul.header)
            Return True
        End Try

    End Function

    ''' <summary>
    ''' Passes the gate, then sets credentials on a new WebService and replaces the temp copy. It
    ''' builds the metadata table and calls addNewDocumentBrowser. An empty reply means success.
    ''' </summary>
    Friend Function newDocument(ByVal activeDocument As Microsoft.Office.Interop.PowerPoint.Presentation) As Boolean

        Dim dokTitel As String
        Dim dokValues As Hashtable
        Dim errline As Integer
        ' A new service object is made on each call, and credentials are set only after the gate
        ' has passed.
        Dim ws As New WebService
        dokValues = New Hashtable
        ''Only if new file create id and insert content into collection
        Try
            If activeDocument Is Nothing Then
                MsgBox(My.Resources.Resource1.msgfileisnothing, MsgBoxStyle.Information, mainModul.header)
                Return True
            End If
            If (activeDocument.Path = "" Or activeDocument.Saved = Microsoft.Office.Core.MsoTriState.msoFalse) Then

                Try
                    activeDocument.Save()
                Catch ex As Exception

                End Try
                If activeDocument.Path = "" Or activeDocument.Saved = Microsoft.Office.Core.MsoTriState.msoFalse Then
                    MsgBox(My.Resources.Resource1.msgfilenotsaved, MsgBoxStyle.Information, mainModul.header)
                    Return True
                End If
            End If

            If (activeDocument.Path.StartsWith("http", StringComparison.OrdinalIgnoreCase)) Then
                MsgBox(My.Resources.Resource1.msgfilenotsaved, MsgBoxStyle.Information, mainModul.header)
                Return True
            End If
28:         System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
29:         ws.setUser(DoRISSettings.UserName)
30:         ws.setPass(DoRISSettings.DecPwd)
31:         ws.RootURL = DoRISSettings.Url

            ' Removes the previous temp copy. Errors here are ignored; if the old file is still
            ' locked, the copy below can fail and land in the outer Catch.
            Try
33:             If tmpFileName.Length > 0 Then
                    If System.IO.File.Exists(tmpFileName) Then
                        System.IO.File.Delete(tmpFileName)
                    End If
                End If
            Catch ex As Exception

            End Try

            ' erstelle Dok auf Datei-System
37:         tmpFileName = System.IO.Path.GetTempPath() & activeDocument.Name
            ' The temp path is the temp folder plus the presentation's Name, so two presentations
            ' with the same file name share one temp path. The copy is taken from disk, which is
            ' why the gate requires a saved presentation.
            FileCopy(activeDocument.FullName, tmpFileName)

            Dim lpos As Integer
            ' The document title is the file name without its last extension. For example,
            ' "Plan.v2.pptx" gives "Plan.v2" and "Notes" stays "Notes".
            lpos = activeDocument.Name.LastIndexOf(".")
            If lpos > -1 Then
                dokTitel = (activeDocument.Name.Substring(0, lpos))
            Else
                dokTitel = (activeDocument.Name)
            End If
45:         dokValues.Add("URHEBNAM", DoRISSettings.UserLongName)
            '  erstelle DokInh auf FileSystem    
47:         dokValues.Add("DOKINH", dokTitel)
            ' Each ID key gets the login name and each name key gets the long name of the current
            ' user. Hashtable.Add throws on a repeated key, so each key may be added only once.
            dokValues.Add("FREIANID", DoRISSettings.UserName)
            dokValues.Add("FREIANNA", DoRISSettings.UserLongName)
            dokValues.Add("FREIDID", DoRISSettings.UserName)
            dokValues.Add("FREIDNAM", DoRISSettings.UserLongName)
            dokValues.Add("ACCESS", DoRISSettings.UserName)

            Dim retString As String
49:         retString = ws.addNewDocumentBrowser(dokValues, tmpFileName)
50:         System.Windows.Forms.Cursor.Current = Cursors.Default
51:         If Len(retString) > 0 Then
52:
53:             MsgBox(My.Resources.Resource1.msgcheckconnection & vbNewLine & vbNewLine & My.Resources.Resource1.msgcheckconnectionerror & vbNewLine & retString, MsgBoxStyle.Critical, mainModul.header)
                ' The only False result: a non-empty reply is treated as error text and shown
                ' together with the connection notice.
                Return False
            End If
            Return True
        Catch ex As Exception
            errline = Erl()
55:         System.Windows.Forms.Cursor.Current = Cursors.Default
56:
57:         MsgBox(My.Resources.Resource1.msgfailurenewdocument & vbNewLine & vbNewLine & My.Resources.Resource1.msgfailureline & " " & errline & vbNewLine & Err.Description, MsgBoxStyle.Critical, mainModul.header)
            Return True
        End Try

    End Function

    ''' <summary>
    ''' Follows newDocument but sends only URHEBNAM and DOKINH, and passes WFvalues through to
    ''' addNewDocumentToProcessFile. When WFvalues is Nothing it returns True at once, without a
    ''' message or any upload.
    ''' </summary>
    Friend Function newDocumentToProcessFile(ByVal activeDocument As Microsoft.Office.Interop.PowerPoint.Presentation, ByVal WFvalues As Hashtable) As Boolean

        Dim dokTitel As String
        Dim dokValues As Hashtable
        Dim errline As Integer
        Dim ws As New WebService
        dokValues = New Hashtable
        Dim retString As String
        ''Only if new file create id and insert content into collection
        If WFvalues Is Nothing Then Return True
        Try
            If activeDocument Is Nothing Then
                MsgBox(My.Resources.Resource1.msgfileisnothing, MsgBoxStyle.Information, mainModul.header)
                Return True
            End If

            If (activeDocument.Path = "" Or activeDocument.Saved = Microsoft.Office.Core.MsoTriState.msoFalse) Then

                Try
                    activeDocument.Save()
                Catch ex As Exception

                End Try

                If activeDocument.Path = "" Or activeDocument.Saved = Microsoft.Office.Core.MsoTriState.msoFalse Then
                    MsgBox(My.Resources.Resource1.msgfilenotsaved, MsgBoxStyle.Information, mainModul.header)
                    Return True
                End If
            End If

            If (activeDocument.Path.StartsWith("http", StringComparison.OrdinalIgnoreCase)) Then
                MsgBox(My.Resources.Resource1.msgfilenotsaved, MsgBoxStyle.Information, mainModul.header)
                Return True
            End If
928:        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
929:        ws.setUser(DoRISSettings.UserName)
930:        ws.setPass(DoRISSettings.DecPwd)
931:        ws.RootURL = DoRISSettings.Url

            Try
933:            If tmpFileName.Length > 0 Then
                    If System.IO.File.Exists(tmpFileName) Then
                        System.IO.File.Delete(tmpFileName)
                    End If
                End If
            Catch ex As Exception

            End Try

            ' erstelle Dok auf Datei-System
937:        tmpFileName = System.IO.Path.GetTempPath() & activeDocument.Name
            FileCopy(activeDocument.FullName, tmpFileName)

            Dim lpos As Integer
            lpos = activeDocument.Name.LastIndexOf(".")
            If lpos > -1 Then
                dokTitel = (activeDocument.Name.Substring(0, lpos))
            Else
                dokTitel = (activeDocument.Name)
            End If
945:        dokValues.Add("URHEBNAM", DoRISSettings.UserLongName)
            '  erstelle DokInh auf FileSystem    
947:        dokValues.Add("DOKINH", dokTitel)
949:        retString = ws.addNewDocumentToProcessFile(dokValues, tmpFileName, WFvalues)
950:        System.Windows.Forms.Cursor.Current = Cursors.Default
951:        If Len(retString) > 0 Then
952:
953:            MsgBox(My.Resources.Resource1.msgcheckconnection & vbNewLine & vbNewLine & My.Resources.Resource1.msgcheckconnectionerror & vbNewLine & retString, MsgBoxStyle.Critical, mainModul.header)
                ' A non-empty service reply is shown as a connection error, and only this case
                ' returns False.
                Return False
            End If
            Return True
        Catch ex As Exception
            errline = Erl()
955:        System.Windows.Forms.Cursor.Current = Cursors.Default
956:
957:        MsgBox(My.Resources.Resource1.msgfailurenewdocumentoprocessfile & vbNewLine & vbNewLine & My.Resources.Resource1.msgfailureline & " " & errline & vbNewLine & Err.Description, MsgBoxStyle.Critical, mainModul.header)
            Return True
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Makes two service calls. The first uploads the document with
    ''' addNewDocumentToProcessFileHidden. The second creates a process with createNewProcessFile,
    ''' passing processId, dokGUID and the document number from the first call. Both GUIDs come from
    ''' ws.GetGUID before the gate runs.
    ''' </summary>
    Friend Function createNewProcessWithDocument(ByVal activeDocument As Microsoft.Office.Interop.PowerPoint.Presentation) As Boolean

        Dim ws As New WebService
        Dim dokValues As New Hashtable
        Dim dokTitel, dokGUID, docID, retString, processId As String
        processId = ws.GetGUID()
        dokGUID = ws.GetGUID()
        docID = ""
        ''Only if new file create id and insert content into collection
        Try
            If activeDocument Is Nothing Then
                MsgBox(My.Resources.Resource1.msgfileisnothing, MsgBoxStyle.Information, mainModul.header)
                Return True
            End If

            If (activeDocument.Path = "" Or activeDocument.Saved = Microsoft.Office.Core.MsoTriState.msoFalse) Then

                Try
                    activeDocument.Save()
                Catch ex As Exception

                End Try

                If activeDocument.Path = "" Or activeDocument.Saved = Microsoft.Office.Core.MsoTriState.msoFalse Then
                    MsgBox(My.Resources.Resource1.msgfilenotsaved, MsgBoxStyle.Information, mainModul.header)
                    Return True
                End If
            End If

            If (activeDocument.Path.StartsWith("http", StringComparison.OrdinalIgnoreCase)) Then
                MsgBox(My.Resources.Resource1.msgfilenotsaved, MsgBoxStyle.Information, mainModul.header)
                Return True
            End If
808:        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
809:        ws.setUser(DoRISSettings.UserName)
810:        ws.setPass(DoRISSettings.DecPwd)
811:        ws.RootURL = DoRISSettings.Url
            ' dokVal describes the document and dokValues describes the process. Both tables use
            ' processId as FREIDID, which ties the document to the new process.
            Dim dokVal As New Hashtable

            Dim lpos As Integer
            lpos = activeDocument.Name.LastIndexOf(".")
            If lpos > -1 Then
                dokTitel = (activeDocument.Name.Substring(0, lpos))
            Else
                dokTitel = (activeDocument.Name)
            End If
918:        dokVal.Add("DOKINH", dokTitel)
940:        dokVal.Add("GUID", dokGUID)
            dokVal.Add("FREIANID", DoRISSettings.UserName)
            dokVal.Add("FREIANNA", DoRISSettings.UserLongName)
            ' Unlike newDocument, FREIDID holds the process GUID rather than the user name, and
            ' FREIDNAM is the fixed text "Vorgang".
            dokVal.Add("FREIDID", processId)
            dokVal.Add("FREIDNAM", "Vorgang")
            dokVal.Add("ACCESS", DoRISSettings.UserName)
            dokVal.Add("URHEBNAM", DoRISSettings.UserLongName)
            Try
33:             If tmpFileName.Length > 0 Then
                    If System.IO.File.Exists(tmpFileName) Then
                        System.IO.File.Delete(tmpFileName)
                    End If
                End If
            Catch ex As Exception

            End Try

            ' erstelle Dok auf Datei-System
37:         tmpFileName = System.IO.Path.GetTempPath() & activeDocument.Name
            FileCopy(activeDocument.FullName, tmpFileName)
949:
            ' Needs the temp copy made just above. The reply can be a document number, an empty
            ' string, or error text.
            retString = ws.addNewDocumentToProcessFileHidden(dokVal, tmpFileName)
950:        System.Windows.Forms.Cursor.Current = Cursors.Default
            ' A numeric reply is taken as the document number. An empty reply is not an error:
            ' docID stays "" and the process is still created.
            If IsNumeric(retString) Then
                docID = retString
                retString = ""
951:
            Else
                ' A reply that is neither numeric nor empty counts as an error and stops the
                ' action before any process is created.
                If Len(retString) > 0 Then
952:
953:                MsgBox(My.Resources.Resource1.msgcheckconnection & vbNewLine & vbNewLine & My.Resources.Resource1.msgcheckconnectionerror & vbNewLine & retString, MsgBoxStyle.Critical, mainModul.header)
                    Return False
                End If
            End If

            ' The wait cursor is set again because it was reset after the first service call.
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

847:        dokValues.Add("AKTEINH", dokTitel)
            dokValues.Add("FREIANID", DoRISSettings.UserName)
            dokValues.Add("FREIANNA", DoRISSettings.UserLongName)
            dokValues.Add("FREIDID", processId)
            dokValues.Add("FREIDNAM", "Vorgang")
            dokValues.Add("ACCESS", DoRISSettings.UserName)
            ' Both dates use the time of the call in day.month.year form; day 5 of month 3 gives
            ' "05.03." followed by the four-digit year. URHEBNAM here holds UserName, while the
            ' document table used UserLongName.
            dokValues.Add("URHEBAM", Now.ToString("dd.MM.yyyy"))
            dokValues.Add("URHEBNAM", DoRISSettings.UserName)
            dokValues.Add("ERFAM", Now.ToString("dd.MM.yyyy"))
860:        retString = ws.createNewProcessFile(dokValues, processId, dokGUID, docID)

            System.Windows.Forms.Cursor.Current = Cursors.Default
            ' Only a numeric reply counts as success for the process step. Any other reply,
            ' including an empty one, is shown as an information message and returns False.
            If IsNumeric(retString) Then
                docID = retString
                retString = ""
            Else
                MsgBox(retString, MsgBoxStyle.Information, mainModul.header)
                Return False
            End If
            Return True
        Catch ex As Exception
            ' Erl gives the last numbered label reached, and it is shown with the error
            ' description after the cursor is reset. The method still returns True here.
            Dim errline As Integer = Erl()
955:        System.Windows.Forms.Cursor.Current = Cursors.Default
956:
957:        MsgBox(My.Resources.Resource1.msgfailurecreatenewprocesswithdocument & vbNewLine & vbNewLine & My.Resources.Resource1.msgfailureline & " " & errline & vbNewLine & Err.Description, MsgBoxStyle.Critical, mainModul.header)
            Return True
        End Try

    End Function

End Class
