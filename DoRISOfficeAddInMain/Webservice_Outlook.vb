' Hands Outlook mail items and their attachments either to the clipboard or to a DoRIS web
' service. A late-bound COM object from getHIRedemption reads the item and writes it to a
' temporary file. Each operation first deletes the temp file left by the previous one, gets a
' fresh path from GetTmpFile, swaps its .tmp ending for .msg or the attachment's extension, and
' saves the item there. It then turns the file into a clipboard string, or posts it with a
' Hashtable of metadata through a WebService set up from DoRISSettings. The tmpFileName field is
' the only state shared between calls, and the Catch paths and early exits all return True.
Imports Microsoft.Office.Interop

''' <summary>
''' ComVisible(False) keeps this class out of the COM-visible types of the add-in assembly, so it
''' can only be reached from .NET code inside the add-in.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Friend Class Webservice_Outlook
    ''' <summary>
    ''' Holds the path of the most recent temp file. The clipboard methods delete their file right
    ''' away, but the upload methods leave theirs on disk. That file is removed at the start of the
    ''' next operation or by closeMe, so this field must keep pointing at it until then.
    ''' </summary>
    Private tmpFileName As String = ""

#Region "CloseMe"
    ''' <summary>
    ''' Deletes the last upload's temp file, if any is still on disk; call it when the instance is
    ''' no longer needed so that no saved mail or attachment copy is left in the temp folder.
    ''' </summary>
    Friend Sub closeMe()
        ' Any failure, such as the file still being locked, is skipped silently, so closing never
        ' shows an error.
        On Error Resume Next
        If Len(tmpFileName) > 0 Then
            If System.IO.File.Exists(tmpFileName) Then
                Kill(tmpFileName)
            End If
        End If
    End Sub
#End Region

#Region "DocumentToClipboard"
    ''' <summary>
    ''' Saves the whole mail as a .msg file and puts a string built from that file on the clipboard.
    ''' The temp file is deleted as soon as the string exists, so nothing is left for closeMe. The
    ''' display name comes from toFileName applied to the mail's subject.
    ''' </summary>
    Friend Function copyDocumentToClipboard(ByVal MailItem As Outlook.MailItem) As Boolean
        Try
28:         Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor

33:         If tmpFileName.Length > 0 Then
                Try
                    ' The previous operation's file is removed first because tmpFileName is about
                    ' to be overwritten. A failed delete is ignored here, so a locked old file
                    ' does not stop the new copy.
                    If System.IO.File.Exists(tmpFileName) Then
34:                     Kill(tmpFileName)
                    End If
                Catch ex As Exception

                End Try
36:
            End If

37:         tmpFileName = GetTmpFile()
38:         tmpFileName = Replace(tmpFileName, ".tmp", ".msg")

39:
            ' The COM wrapper is created fresh for each call; when neither of its two
            ' registrations can be created, getHIRedemption has already shown a message.
            Dim objRedemptionItemToAttach = getHIRedemption()
            ' Leaving here returns True without touching the clipboard.
            If objRedemptionItemToAttach Is Nothing Then Return True

40:         objRedemptionItemToAttach.Item = MailItem

44:         objRedemptionItemToAttach.SaveAs(tmpFileName)

            ' The temp file is read here and turned into one string that carries the file together
            ' with the display name; the clipboard receives that string, not the file path.
            Dim s As String = fileToDoRISFileString(tmpFileName, toFileName(MailItem.Subject))
            copyStringToClipboard(s)
            ' Deleting right after copying is possible because the clipboard now holds the string,
            ' not a reference to the file.
            Kill(tmpFileName)

50:         Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
            Return True
        Catch ex As Exception
            ' Erl() and Err().Description are read first thing in the Catch, before anything else
            ' can reset the error state, and both go into the message box.
            Dim iErlError As Integer = Erl()
55:         Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
56:
57:         MsgBox(My.Resources.Resource1.msgfailurecopydocumenttoclipboard & vbCrLf & vbCrLf & My.Resources.Resource1.msgfailureline & " " & iErlError & vbCrLf & Err().Description, MsgBoxStyle.Critical, header)
            Return True
        End Try
    End Function
    ''' <summary>
    ''' Same clipboard flow for one attachment of the mail. The attachment is saved with its own
    ''' extension, and its original FileName, extension included, becomes the display name.
    ''' </summary>
    Friend Function copyDocumentToClipboard(ByVal MailItem As Outlook.MailItem, ByVal AttachmentItem As Outlook.Attachment) As Boolean
        Try
28:         Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor

            Dim sFileName As String = AttachmentItem.FileName
            Dim sFileExtention As String = ""
            ' The extension is split off at the last dot. For "report.v2.pdf" i is 9, so
            ' sFileExtention becomes "pdf" and sFileName "report.v2". With no dot (i = -1) or only
            ' a leading one (i = 0), the extension stays empty and the temp path ends in a bare
            ' dot.
            Dim i As Integer = sFileName.LastIndexOf(".")
            If i > 0 Then
                sFileExtention = sFileName.Substring(i + 1)
                sFileName = sFileName.Substring(0, i)
            End If

33:         If tmpFileName.Length > 0 Then
                Try
                    If System.IO.File.Exists(tmpFileName) Then
34:                     Kill(tmpFileName)
                    End If
                Catch ex As Exception

                End Try
36:
            End If

37:         tmpFileName = GetTmpFile()
38:         tmpFileName = Replace(tmpFileName, ".tmp", "." & sFileExtention)

39:
            ' The wrapper is pointed at the attachment first so that SaveAsFile writes the
            ' attachment's content rather than the mail.
            Dim objRedemptionItemToAttach = getHIRedemption()
            If objRedemptionItemToAttach Is Nothing Then Return True

40:         objRedemptionItemToAttach.Item = AttachmentItem

44:         objRedemptionItemToAttach.SaveAsFile(tmpFileName)

            objRedemptionItemToAttach.Item = MailItem

            ' AttachmentItem.FileName is used directly here, not the split sFileName, so the
            ' clipboard name keeps its extension.
            Dim s As String = fileToDoRISFileString(tmpFileName, AttachmentItem.FileName)
            copyStringToClipboard(s)
            Kill(tmpFileName)

50:         Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
            Return True
        Catch ex As Exception
            Dim iErlError As Integer = Erl()
55:         Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
56:
57:         MsgBox(My.Resources.Resource1.msgfailurecopydocumenttoclipboard & vbCrLf & vbCrLf & My.Resources.Resource1.msgfailureline & " " & iErlError & vbCrLf & Err().Description, MsgBoxStyle.Critical, header)
            Return True
        End Try
    End Function
#End Region

#Region "New Document"
    ''' <summary>
    ''' Uploads the whole mail as a .msg file through addNewDocumentBrowser. Sender, subject and
    ''' received date are read from the wrapper after it has been pointed at the mail, and the
    ''' current user fills the FREI* and ACCESS keys. A non-empty answer from the service is shown
    ''' as a connection error and yields False.
    ''' </summary>
    Friend Function newDocument(ByVal MailItem As Outlook.MailItem) As Boolean
        ' A new WebService instance is made per call; user, password and RootURL must be set on it
        ' before any request method is used.
        Dim WSDoRISNewDocument As WebService = New WebService
        Dim htc As Hashtable = New Hashtable
        Dim rueckgabe As String
        Dim objHIRedemption As Object
        Try
28:         Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
29:         WSDoRISNewDocument.setUser(DoRISSettings.UserName)
30:         WSDoRISNewDocument.setPass(DoRISSettings.DecPwd)
31:         WSDoRISNewDocument.RootURL = DoRISSettings.Url

33:         If tmpFileName.Length > 0 Then
                Try
                    If System.IO.File.Exists(tmpFileName) Then
34:                     Kill(tmpFileName)
                    End If
                Catch ex As Exception

                End Try
36:
            End If
37:         tmpFileName = GetTmpFile()
38:         tmpFileName = Replace(tmpFileName, ".tmp", ".msg")

39:         objHIRedemption = getHIRedemption()
            ' Leaving here skips the upload and returns True. By this point the old temp file is
            ' already gone and tmpFileName holds the new, unsaved path.
            If objHIRedemption Is Nothing Then Return True

40:         objHIRedemption.Item = MailItem
44:         objHIRedemption.SaveAs(tmpFileName)

45:         htc.Add("URHEBNAM", objHIRedemption.SenderName)
47:
            ' An empty or all-blank subject is replaced by "(leer)" so that DOKINH is never sent
            ' blank.
            Dim doktitel As String = objHIRedemption.Subject
            If doktitel.Trim.Length = 0 Then doktitel = "(leer)"
48:         htc.Add("DOKINH", doktitel)
            Dim dt As Date
            Try
                ' ReceivedTime is read late-bound. If it throws or cannot convert to Date, the
                ' Catch swallows it and URHEBAM is simply left out. A value equal to the default
                ' Date is also skipped. The format gives two-digit day and month and a four-digit
                ' year, separated by dots.
                dt = objHIRedemption.ReceivedTime
                If dt <> Nothing Then
                    htc.Add("URHEBAM", dt.ToString("dd.MM.yyyy"))

                End If
            Catch ex As Exception
            End Try
            ' Each key is added once. Hashtable.Add throws on a repeated key, and the outer Catch
            ' would turn that into the failure message.
            htc.Add("FREIANID", DoRISSettings.UserName)
            htc.Add("FREIANNA", DoRISSettings.UserLongName)
            htc.Add("FREIDID", DoRISSettings.UserName)
            htc.Add("FREIDNAM", DoRISSettings.UserLongName)
            htc.Add("ACCESS", DoRISSettings.UserName)
49:         rueckgabe = WSDoRISNewDocument.addNewDocumentBrowser(htc, tmpFileName)
50:         Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
51:         If Len(rueckgabe) > 0 Then
52:
53:             MsgBox(My.Resources.Resource1.msgcheckconnection & vbCrLf & vbCrLf & My.Resources.Resource1.msgcheckconnectionerror & vbCrLf & rueckgabe, MsgBoxStyle.Critical, header)

                ' False is the only outcome that tells the caller the service refused the
                ' document; an empty answer counts as success.
                Return False
            End If
            Return True
        Catch ex As Exception
            Dim iErlError As Integer = Erl()
55:         Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
56:
57:         MsgBox(My.Resources.Resource1.msgfailurenewdocument & vbCrLf & vbCrLf & My.Resources.Resource1.msgfailureline & " " & iErlError & vbCrLf & Err().Description, MsgBoxStyle.Critical, header)
            Return True
        End Try
    End Function
    ''' <summary>
    ''' Uploads one attachment through addNewDocumentBrowser. The file name without extension
    ''' becomes DOKINH, while sender and date still come from the mail the attachment belongs to.
    ''' </summary>
    Friend Function newDocument(ByVal MailItem As Outlook.MailItem, ByVal AttachmentItem As Outlook.Attachment) As Boolean
        Dim WSDoRISNewDocument As WebService = New WebService
        Dim htc As Hashtable = New Hashtable
        Dim rueckgabe As String
        Dim objHIRedemption As Object
        Try
28:         Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
29:         WSDoRISNewDocument.setUser(DoRISSettings.UserName)
30:         WSDoRISNewDocument.setPass(DoRISSettings.DecPwd)
31:         WSDoRISNewDocument.RootURL = DoRISSettings.Url

            ' Same split as in the clipboard overload: "scan.final.tif" gives extension "tif" and
            ' title "scan.final".
            Dim sFileName As String = AttachmentItem.FileName
            Dim sFileExtention As String = ""
            Dim i As Integer = sFileName.LastIndexOf(".")
            If i > 0 Then
                sFileExtention = sFileName.Substring(i + 1)
                sFileName = sFileName.Substring(0, i)
            End If

33:         If tmpFileName.Length > 0 Then
                Try
                    If System.IO.File.Exists(tmpFileName) Then
34:                     Kill(tmpFileName)
                    End If
                Catch ex As Exception

                End Try
36:
            End If
37:         tmpFileName = GetTmpFile()
38:         tmpFileName = Replace(tmpFileName, ".tmp", "." & sFileExtention)

39:         objHIRedemption = getHIRedemption()
            If objHIRedemption Is Nothing Then Return True

40:         objHIRedemption.Item = AttachmentItem
44:         objHIRedemption.SaveAsFile(tmpFileName)
            ' The wrapper is switched back to the mail after saving, so SenderName and
            ' ReceivedTime below describe the mail, not the attachment.
            objHIRedemption.Item = MailItem

45:         htc.Add("URHEBNAM", objHIRedemption.SenderName)
47:
            ' The title is the attachment name without its extension. A name such as ".pdf" splits
            ' nothing (i = 0) and stays ".pdf", so "(leer)" is used only when FileName itself is
            ' blank.
            Dim doktitel As String = sFileName
            If doktitel.Trim.Length = 0 Then doktitel = "(leer)"
48:         htc.Add("DOKINH", doktitel)
            Dim dt As Date
            Try
                dt = objHIRedemption.ReceivedTime
                If dt <> Nothing Then
                    htc.Add("URHEBAM", dt.ToString("dd.MM.yyyy"))

                End If
            Catch ex As Exception
            End Try
            htc.Add("FREIANID", DoRISSettings.UserName)
            htc.Add("FREIANNA", DoRISSettings.UserLongName)
            htc.Add("FREIDID", DoRISSettings.UserName)
            htc.Add("FREIDNAM", DoRISSettings.UserLongName)
            htc.Add("ACCESS", DoRISSettings.UserName)
49:         rueckgabe = WSDoRISNewDocument.addNewDocumentBrowser(htc, tmpFileName)
50:         Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
51:         If Len(rueckgabe) > 0 Then
52:
53:             MsgBox(My.Resources.Resource1.msgcheckconnection & vbCrLf & vbCrLf & My.Resources.Resource1.msgcheckconnectionerror & vbCrLf & rueckgabe, MsgBoxStyle.Critical, header)

                Return False
            End If
            Return True
        Catch ex As Exception
            Dim iErlError As Integer = Erl()
55:         Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
56:
57:         MsgBox(My.Resources.Resource1.msgfailurenewdocument & vbCrLf & vbCrLf & My.Resources.Resource1.msgfailureline & " " & iErlError & vbCrLf & Err().Description, MsgBoxStyle.Critical, header)
            Return True
        End Try
    End Function
#End Region

#Region "New Document for ProcessFile"
    ''' <summary>
    ''' Like newDocument, but the mail is handed to addNewDocumentToProcessFile together with the
    ''' caller's WFvalues, and no FREI* or ACCESS keys are added here.
    ''' </summary>
    Friend Function newDocumentToProcessFile(ByVal MailItem As Outlook.MailItem, ByVal WFvalues As Hashtable) As Boolean
        Dim WSDoRISNewDocument As WebService = New WebService
        Dim htc As Hashtable = New Hashtable
        Dim rueckgabe As String
        Dim objHIRedemption As Object
        ' Without WFvalues the method returns True at once, before the cursor, the web service or
        ' any file is touched.
        If WFvalues Is Nothing Then Return True
        Try
928:        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
929:        WSDoRISNewDocument.setUser(DoRISSettings.UserName)
930:        WSDoRISNewDocument.setPass(DoRISSettings.DecPwd)
931:        WSDoRISNewDocument.RootURL = DoRISSettings.Url

933:        If tmpFileName.Length > 0 Then
                Try
                    If System.IO.File.Exists(tmpFileName) Then
934:                    Kill(tmpFileName)
                    End If
                Catch ex As Exception

                End Try
936:
            End If
937:        tmpFileName = GetTmpFile()
938:        tmpFileName = Replace(tmpFileName, ".tmp", ".msg")

939:        objHIRedemption = getHIRedemption()
            If objHIRedemption Is Nothing Then Return True

940:        objHIRedemption.Item = MailItem
944:        objHIRedemption.SaveAs(tmpFileName)

945:        htc.Add("URHEBNAM", objHIRedemption.SenderName)
            Dim doktitel As String = objHIRedemption.Subject
            If doktitel.Trim.Length = 0 Then doktitel = "(leer)"
947:        htc.Add("DOKINH", doktitel)
            Dim dt As Date
            Try
                dt = objHIRedemption.ReceivedTime
                If dt <> Nothing Then
                    htc.Add("URHEBAM", dt.ToString("dd.MM.yyyy"))

                End If
            Catch ex As Exception
            End Try
            ' Only URHEBNAM, DOKINH and, if readable, URHEBAM go into htc; everything else the
            ' service needs must come from WFvalues.
            rueckgabe = WSDoRISNewDocument.addNewDocumentToProcessFile(htc, tmpFileName, WFvalues)
950:        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
951:        If Len(rueckgabe) > 0 Then
952:
953:            MsgBox(My.Resources.Resource1.msgcheckconnection & vbCrLf & vbCrLf & My.Resources.Resource1.msgcheckconnectionerror & vbCrLf & rueckgabe, MsgBoxStyle.Critical, header)
                Return False
            End If
            Return True
        Catch ex As Exception
            Dim iErlError As Integer = Erl()
955:        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
956:
957:        MsgBox(My.Resources.Resource1.msgfailurenewdocumentoprocessfile & vbCrLf & vbCrLf & My.Resources.Resource1.msgfailureline & " " & iErlError & vbCrLf & Err().Description, MsgBoxStyle.Critical, header)
            Return True
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Attachment variant of newDocumentToProcessFile. The attachment is saved under its own
    ''' extension, titled by its name without extension, and dated and attributed from the parent
    ''' mail.
    ''' </summary>
    Friend Function newDocumentToProcessFile(ByVal MailItem As Outlook.MailItem, ByVal AttachmentItem As Outlook.Attachment, ByVal WFvalues As Hashtable) As Boolean
        Dim WSDoRISNewDocument As WebService = New WebService
        Dim htc As Hashtable = New Hashtable
        Dim rueckgabe As String
        Dim objHIRedemption As Object
        ' Same early return as the mail overload: Nothing for WFvalues means no work and a True
        ' result.
        If WFvalues Is Nothing Then Return True
        Try
928:        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
929:        WSDoRISNewDocument.setUser(DoRISSettings.UserName)
930:        WSDoRISNewDocument.setPass(DoRISSettings.DecPwd)
931:        WSDoRISNewDocument.RootURL = DoRISSettings.Url

            Dim sFileName As String = AttachmentItem.FileName
            Dim sFileExtention As String = ""
            Dim i As Integer = sFileName.LastIndexOf(".")
            If i > 0 Then
                sFileExtention = sFileName.Substring(i + 1)
                sFileName = sFileName.Substring(0, i)
            End If

933:        If tmpFileName.Length > 0 Then
                Try
                    If System.IO.File.Exists(tmpFileName) Then
934:                    Kill(tmpFileName)
                    End If
                Catch ex As Exception

                End Try
936:
            End If
937:        tmpFileName = GetTmpFile()
938:        tmpFileName = Replace(tmpFileName, ".tmp", "." & sFileExtention)

939:        objHIRedemption = getHIRedemption()
            If objHIRedemption Is Nothing Then Return True

940:        objHIRedemption.Item = AttachmentItem
941:        objHIRedemption.SaveAsFile(tmpFileName)
942:        objHIRedemption.Item = MailItem

945:        htc.Add("URHEBNAM", objHIRedemption.SenderName)
            ' sFileName already has its extension removed by the split above.
            Dim doktitel As String = sFileName
            If doktitel.Trim.Length = 0 Then doktitel = "(leer)"
947:        htc.Add("DOKINH", doktitel)
            Dim dt As Date
            Try
                dt = objHIRedemption.ReceivedTime
                If dt <> Nothing Then
                    htc.Add("URHEBAM", dt.ToString("dd.MM.yyyy"))

                End If
            Catch ex As Exception
            End Try
            ' WFvalues is passed through unchanged; this method only adds the file and the three
            ' metadata keys.
            rueckgabe = WSDoRISNewDocument.addNewDocumentToProcessFile(htc, tmpFileName, WFvalues)
950:        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
951:        If Len(rueckgabe) > 0 Then
952:
953:            MsgBox(My.Resources.Resource1.msgcheckconnection & vbCrLf & vbCrLf & My.Resources.Resource1.msgcheckconnectionerror & vbCrLf & rueckgabe, MsgBoxStyle.Critical, header)
                Return False
            End If
            Return True
        Catch ex As Exception
            Dim iErlError As Integer = Erl()
955:        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
956:
957:        MsgBox(My.Resources.Resource1.msgfailurenewdocumentoprocessfile & vbCrLf & vbCrLf & My.Resources.Resource1.msgfailureline & " " & iErlError & vbCrLf & Err().Description, MsgBoxStyle.Critical, header)
            Return True
        Finally

        End Try
    End Function
#End Region

#Region "Other Stuff"
    Private Sub addDocumentToLaufweg(ByVal rownumberDocument As String, ByVal rownumberWF As String)
    End Sub

    ''' <summary>
    ''' Path.GetTempFileName creates an empty .tmp file and returns its path; the file is deleted
    ''' again, as the callers save under that name with their own extension. If creating it
    ''' fails, the method returns an empty string, and the caller's later save then fails into its
    ''' own Catch.
    ''' </summary>
    Private Function GetTmpFile() As String
        ' Starts empty, so a failure in GetTempFileName returns "". If only the delete fails, the
        ' created path is returned and that empty file stays on disk.
        Dim tmpFile As String = ""
        Try
            tmpFile = System.IO.Path.GetTempFileName()
            ' Only the name is needed, because the callers write a file with a different
            ' extension; deleting here keeps an empty .tmp file from being left behind for each
            ' call.
            Kill(tmpFile)
        Catch ex As Exception
            MsgBox("Fehler in Zeile 653:" & ex.Message, MsgBoxStyle.Information, header)
        End Try
        Return tmpFile
    End Function
#End Region

#Region "NewProcess with new Document"
    ''' <summary>
    ''' Makes a new process file from a mail in two service calls. First the mail is uploaded hidden
    ''' with a GUID and the new process id, and a numeric answer becomes docID. Then
    ''' createNewProcessFile is called with both GUIDs and that docID, and only a numeric second
    ''' answer yields True.
    ''' </summary>
    Friend Function createNewProcessWithDocument(ByVal MailItem As Outlook.MailItem) As Boolean
        Dim WSDoRISCreateNewProcess As WebService = New WebService

        Dim htc As Hashtable = New Hashtable
        ' Both GUIDs are fetched before the Try, so an exception from GetGUID reaches the caller
        ' instead of this method's message box. aktid is sent as FREIDID in both requests, and
        ' akteid as GUID in the first and as an argument in the second, which ties the two calls
        ' together.
        Dim aktid As String = WSDoRISCreateNewProcess.GetGUID
        Dim akteid As String = WSDoRISCreateNewProcess.GetGUID
        Dim rueckgabe As String
        Dim docID As String = ""
        Dim objHIRedemption As Object
        Try
808:        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
809:        WSDoRISCreateNewProcess.setUser(DoRISSettings.UserName)
810:        WSDoRISCreateNewProcess.setPass(DoRISSettings.DecPwd)
811:        WSDoRISCreateNewProcess.RootURL = DoRISSettings.Url

839:        objHIRedemption = getHIRedemption()
            ' Returning here happens before any temp file work, so the previous tmpFileName is
            ' kept untouched.
            If objHIRedemption Is Nothing Then Return True
840:        objHIRedemption.Item = MailItem

            ' htc1 carries the document metadata for the hidden upload; htc, filled later, carries
            ' the process-file metadata. The two tables share key names and must stay separate.
            Dim htc1 As Hashtable = New Hashtable

            ' An empty subject becomes "(leer)"; the same subject is read and checked again later
            ' for AKTEINH.
            Dim aktentitel As String = objHIRedemption.Subject
            If aktentitel.Trim.Length = 0 Then aktentitel = "(leer)"
            Dim dt As Date
            Try
                dt = objHIRedemption.ReceivedTime
                If dt <> Nothing Then
                    htc1.Add("URHEBAM", dt.ToString("dd.MM.yyyy"))
                End If
            Catch ex As Exception
            End Try

918:        htc1.Add("DOKINH", aktentitel)

940:        htc1.Add("GUID", akteid)

            htc1.Add("FREIANID", DoRISSettings.UserName)
            htc1.Add("FREIANNA", DoRISSettings.UserLongName)
            ' FREIDID is the process id from aktid rather than the user name, and FREIDNAM is the
            ' fixed text "Vorgang", unlike the plain newDocument upload.
            htc1.Add("FREIDID", aktid)
            htc1.Add("FREIDNAM", "Vorgang")
            htc1.Add("ACCESS", DoRISSettings.UserName)
            ' For the document, URHEBNAM is the mail's sender; the process file further down uses
            ' the current user name instead.
            htc1.Add("URHEBNAM", objHIRedemption.SenderName)

33:         If tmpFileName.Length > 0 Then
                Try
                    If System.IO.File.Exists(tmpFileName) Then
34:                     Kill(tmpFileName)
                    End If
                Catch ex As Exception

                End Try
36:
            End If

37:         tmpFileName = GetTmpFile()
38:         tmpFileName = Replace(tmpFileName, ".tmp", ".msg")
            ' The mail is saved only after htc1 is complete, but before the upload that sends this
            ' path.
            objHIRedemption.SaveAs(tmpFileName)

949:        rueckgabe = WSDoRISCreateNewProcess.addNewDocumentToProcessFileHidden(htc1, tmpFileName)
950:        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
            ' A numeric answer is taken as the new document's id. An empty answer leaves docID as
            ' "" and still goes on to create the process file. Any other text is shown as a
            ' connection error and returns False.
            If IsNumeric(rueckgabe) = True Then
                docID = rueckgabe
                rueckgabe = ""
951:
            ElseIf Len(rueckgabe) > 0 Then
952:
953:            MsgBox(My.Resources.Resource1.msgcheckconnection & vbCrLf & vbCrLf & My.Resources.Resource1.msgcheckconnectionerror & vbCrLf & rueckgabe, MsgBoxStyle.Critical, header)

                Return False
            End If

            ' The cursor was reset after the first call and is set to wait again for the second
            ' request.
            Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor

845:        aktentitel = objHIRedemption.Subject
            If aktentitel.Trim.Length = 0 Then aktentitel = "(leer)"
847:        htc.Add("AKTEINH", aktentitel)

            Try
                ' Unlike the document metadata, a failed date read here falls back to today's
                ' date. A date equal to the default Date adds no URHEBAM at all.
                dt = objHIRedemption.ReceivedTime
                If dt <> Nothing Then
                    htc.Add("URHEBAM", dt.ToString("dd.MM.yyyy"))
                End If
            Catch ex As Exception
                htc.Add("URHEBAM", Now.ToString("dd.MM.yyyy"))
            End Try

            htc.Add("FREIANID", DoRISSettings.UserName)
            htc.Add("FREIANNA", DoRISSettings.UserLongName)
            htc.Add("FREIDID", aktid)
            htc.Add("FREIDNAM", "Vorgang")
            htc.Add("ACCESS", DoRISSettings.UserName)
            htc.Add("URHEBNAM", DoRISSettings.UserName)
            ' ERFAM is always today, whatever the mail's received date is.
            htc.Add("ERFAM", Now.ToString("dd.MM.yyyy"))

860:        rueckgabe = WSDoRISCreateNewProcess.createNewProcessFile(htc, aktid, akteid, docID)
            Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
            ' Here every non-numeric answer, an empty one included, is shown as an information
            ' message and returns False. The document from the first call has then already been
            ' stored.
            If IsNumeric(rueckgabe) = True Then
                docID = rueckgabe
                rueckgabe = ""
            Else
                MsgBox(rueckgabe, MsgBoxStyle.Information, header)
                Return False
            End If

            Return True

        Catch ex As Exception
            Dim iErlError As Integer = Erl()
955:        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
956:
957:        MsgBox(My.Resources.Resource1.msgfailurecreatenewprocesswithdocument & vbCrLf & vbCrLf & My.Resources.Resource1.msgfailureline & " " & iErlError & vbCrLf & Err().Description, MsgBoxStyle.Critical, header)
            Return True
        End Try
    End Function
    ''' <summary>
    ''' Attachment variant of createNewProcessWithDocument. The attachment is uploaded as the hidden
    ''' document, titled by its name without extension. The process file is titled by the mail's
    ''' subject, and sender and date come from the mail.
    ''' </summary>
    Friend Function createNewProcessWithDocument(ByVal MailItem As Outlook.MailItem, ByVal AttachmentItem As Outlook.Attachment) As Boolean
        Dim WSDoRISCreateNewProcess As WebService = New WebService

        Dim htc As Hashtable = New Hashtable
        Dim aktid As String = WSDoRISCreateNewProcess.GetGUID
        Dim akteid As String = WSDoRISCreateNewProcess.GetGUID
        Dim rueckgabe As String
        Dim docID As String = ""
        Dim objHIRedemption As Object
        Try

808:        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
809:        WSDoRISCreateNewProcess.setUser(DoRISSettings.UserName)
810:        WSDoRISCreateNewProcess.setPass(DoRISSettings.DecPwd)
811:        WSDoRISCreateNewProcess.RootURL = DoRISSettings.Url
            ' Split at the last dot, as in the other attachment overloads: "offer.docx" gives
            ' "docx" and "offer".
            Dim sFileName As String = AttachmentItem.FileName
            Dim sFileExtention As String = ""
            Dim i As Integer = sFileName.LastIndexOf(".")
            If i > 0 Then
                sFileExtention = sFileName.Substring(i + 1)
                sFileName = sFileName.Substring(0, i)
            End If

813:        If tmpFileName.Length > 0 Then
                Try
                    If System.IO.File.Exists(tmpFileName) Then
814:                    Kill(tmpFileName)
                    End If
                Catch ex As Exception

                End Try
816:
            End If

822:        tmpFileName = GetTmpFile()
823:        tmpFileName = Replace(tmpFileName, ".tmp", "." & sFileExtention)

829:        objHIRedemption = getHIRedemption()
            ' Leaving here returns True with the old temp file already deleted and nothing
            ' uploaded.
            If objHIRedemption Is Nothing Then Return True

830:        objHIRedemption.Item = AttachmentItem
831:        objHIRedemption.SaveAsFile(tmpFileName)

840:        objHIRedemption.Item = MailItem
            ' From here on the wrapper points at the mail, so Subject, SenderName and ReceivedTime
            ' describe the mail.
            Dim htc1 As Hashtable = New Hashtable

            ' DOKINH gets the attachment name, while AKTEINH gets the mail subject; each falls
            ' back to "(leer)" on its own.
            Dim aktentitel As String = sFileName
            If aktentitel.Trim.Length = 0 Then aktentitel = "(leer)"
            Dim dt As Date
            Try
                dt = objHIRedemption.ReceivedTime
                If dt <> Nothing Then
                    htc1.Add("URHEBAM", dt.ToString("dd.MM.yyyy"))
                End If
            Catch ex As Exception
            End Try

            ' Read once and used for AKTEINH in both htc1 and htc, so the document and the process
            ' file carry the same process title.
            Dim akteintitel1 As String = objHIRedemption.Subject
            If akteintitel1.Trim.Length = 0 Then akteintitel1 = "(leer)"
847:        htc1.Add("AKTEINH", akteintitel1)

918:        htc1.Add("DOKINH", aktentitel)

940:        htc1.Add("GUID", akteid)

            htc1.Add("FREIANID", DoRISSettings.UserName)
            htc1.Add("FREIANNA", DoRISSettings.UserLongName)
            htc1.Add("FREIDID", aktid)
            htc1.Add("FREIDNAM", "Vorgang")
            htc1.Add("ACCESS", DoRISSettings.UserName)
            ' The hidden upload must answer with a number for docID to be set. An empty answer
            ' continues with docID "".
            htc1.Add("URHEBNAM", objHIRedemption.SenderName)
949:        rueckgabe = WSDoRISCreateNewProcess.addNewDocumentToProcessFileHidden(htc1, tmpFileName)
950:        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
            If IsNumeric(rueckgabe) = True Then
                docID = rueckgabe
                rueckgabe = ""
951:
            ElseIf Len(rueckgabe) > 0 Then
952:
953:            MsgBox(My.Resources.Resource1.msgcheckconnection & vbCrLf & vbCrLf & My.Resources.Resource1.msgcheckconnectionerror & vbCrLf & rueckgabe, MsgBoxStyle.Critical, header)

                Return False
            End If

            ' The second request builds htc from scratch, so changes to htc1 above do not reach
            ' createNewProcessFile.
            Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor

845:
846:        htc.Add("AKTEINH", akteintitel1)
            ' As in the mail overload, only an exception falls back to today's date; a
            ' default-valued date leaves URHEBAM out.
            Try
                dt = objHIRedemption.ReceivedTime
                If dt <> Nothing Then
                    htc.Add("URHEBAM", dt.ToString("dd.MM.yyyy"))
                End If
            Catch ex As Exception
                htc.Add("URHEBAM", Now.ToString("dd.MM.yyyy"))
            End Try

            htc.Add("FREIANID", DoRISSettings.UserName)
            htc.Add("FREIANNA", DoRISSettings.UserLongName)
            htc.Add("FREIDID", aktid)
            htc.Add("FREIDNAM", "Vorgang")
            htc.Add("ACCESS", DoRISSettings.UserName)
            htc.Add("URHEBNAM", DoRISSettings.UserName)
            htc.Add("ERFAM", Now.ToString("dd.MM.yyyy"))

860:        rueckgabe = WSDoRISCreateNewProcess.createNewProcessFile(htc, aktid, akteid, docID)
            Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
            ' Only a numeric answer counts as success. An empty answer shows an empty message box
            ' and returns False.
            If IsNumeric(rueckgabe) = True Then
                docID = rueckgabe
                rueckgabe = ""
            Else
                MsgBox(rueckgabe, MsgBoxStyle.Information, header)
                Return False
            End If

            Return True

        Catch ex As Exception
            Dim iErlError As Integer = Erl()
955:        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
956:
957:        MsgBox(My.Resources.Resource1.msgfailurecreatenewprocesswithdocument & vbCrLf & vbCrLf & My.Resources.Resource1.msgfailureline & " " & iErlError & vbCrLf & Err().Description, MsgBoxStyle.Critical, header)
            Return True
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Creates the late-bound COM object used to read and save Outlook items, trying the
    ''' HIORedemption.HIOSafeMailItem ProgID first and HIRedemption.HISafeMailItem second. Callers
    ''' treat Nothing as "skip the operation" and do not show their own message for it.
    ''' </summary>
    Private Function getHIRedemption() As Object
        Dim objHIRedemption As Object = Nothing
        Try
            Try
                ' A failure of the first ProgID is swallowed so that the second one can be tried.
                objHIRedemption = CreateObject("HIORedemption.HIOSafeMailItem")
            Catch ex As Exception

            End Try
            If objHIRedemption Is Nothing Then
                ' Unlike the first attempt, this one is not wrapped. If it throws, the outer Catch
                ' shows the start error and returns Nothing, which is the same result as the
                ' Nothing check below.
                objHIRedemption = CreateObject("HIRedemption.HISafeMailItem")
                If objHIRedemption Is Nothing Then
                    MsgBox(My.Resources.Resource1.msgerrorstarthiredemtion, MsgBoxStyle.Information, header)
                    Return Nothing
                End If
                Return objHIRedemption

            End If

            Return objHIRedemption
        Catch ex As Exception
            MsgBox(My.Resources.Resource1.msgerrorstarthiredemtion, MsgBoxStyle.Information, header)
            Return Nothing
        End Try
    End Function
End Class
