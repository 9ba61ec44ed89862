Imports System.IO
Imports System.Drawing.Imaging
Imports System.Text
Imports System.Security.Cryptography
Imports System.Windows.Forms
Module codedecode
    ''' <summary>
    ''' Only the first 8 characters of this key are used: Encrypt and Decrypt take Left(privKey, 8)
    ''' because DES needs an 8-byte key, which also means the characters must be single-byte in
    ''' UTF-8.
    ''' </summary>
    Private Const privKey As String = "<encryption-key>"
    ''' <summary>
    ''' Used whole as the DES IV, which must also encode to exactly 8 UTF-8 bytes or
    ''' CreateEncryptor/CreateDecryptor throws.
    ''' </summary>
    Private Const privInitVector As String = "<init-vector>"

    ''' <summary>
    ''' Builds a timestamped token: the seconds since midnight of suppliedDate (or of Now when
    ''' suppliedDate is missing or not a date) encrypted, followed by the encrypted input.
    ''' lifedecode splits the token back into these two parts.
    ''' </summary>
    Friend Function lifeencode(ByVal inpstr As String, Optional ByVal suppliedDate As Object = Nothing) As String
        Dim suppliedDate0 As Date
        Dim nt As Long
        If IsDate(suppliedDate) Then
            suppliedDate0 = CDate(suppliedDate)
        Else
            suppliedDate0 = Now
        End If
        ' Seconds since midnight, so the date part is dropped. For example, 13:05:07 gives 13*3600
        ' + 5*60 + 7 = 47107, at most 86399.
        nt = suppliedDate0.Hour * 60 * 60 + suppliedDate0.Minute * 60 + suppliedDate0.Second
        ' The number has at most 5 digits, so it fits in one padded 8-byte DES block, which is
        ' always 12 Base64 characters. lifedecode relies on this fixed width.
        lifeencode = Encrypt(nt.ToString) + Encrypt(inpstr)
    End Function

    ''' <summary>
    ''' Returns the decrypted payload only if the token is no older than dauer minutes, otherwise
    ''' "". The age is measured against the current time of day.
    ''' </summary>
    Friend Function lifedecode(ByVal inpstr As String, ByVal dauer As Integer) As String
        Dim tstr As String
        Dim t As Date
        Dim nt As Long
        Dim ol As Long

        ' The first 12 characters are the encrypted timestamp written by lifeencode. A malformed
        ' prefix makes Decrypt or CLng throw, and this function does not catch it.
        tstr = Decrypt(Left(inpstr, 12))
        t = Now
        ol = CLng(tstr)
        nt = t.Hour * 60 * 60 + t.Minute * 60 + t.Second
        ' Rejects tokens from a later time of day, which includes any token issued before midnight
        ' and read after it. Example: with ol=47107 and dauer=5, a read at nt=47500 is 393 seconds
        ' late, which is more than 300, so the result is "".
        If nt < ol Or nt - ol > 60 * dauer Then
            lifedecode = ""
        Else
            lifedecode = Decrypt(Mid(inpstr, 13))
        End If
    End Function


    ''' <summary>
    ''' Encrypts the UTF-8 bytes of strText with DES, using the provider's default CBC mode and
    ''' PKCS7 padding, and returns the result as Base64. Decrypt reverses it with the same key and
    ''' IV.
    ''' </summary>
    Friend Function Encrypt(ByVal strText As String) As String
        Dim byKey() As Byte = System.Text.Encoding.UTF8.GetBytes(Left(privKey, 8))
        Dim IV() As Byte = System.Text.Encoding.UTF8.GetBytes(privInitVector)

        Dim ms As IO.MemoryStream

        Dim cs As CryptoStream

        Dim byEncrypt() As Byte
        Dim ret As String

        ms = New System.IO.MemoryStream

        Dim des As New System.Security.Cryptography.DESCryptoServiceProvider()

        byEncrypt = System.Text.Encoding.UTF8.GetBytes(strText)

        cs = New CryptoStream(ms, des.CreateEncryptor(byKey, IV), System.Security.Cryptography.CryptoStreamMode.Write)

        cs.Write(byEncrypt, 0, byEncrypt.Length)

        ' Writes the final padded block. Without it, ms would lack the last block and Decrypt
        ' would fail.
        cs.FlushFinalBlock()

        ret = System.Convert.ToBase64String(ms.ToArray)

        Return ret

    End Function


    ''' <summary>
    ''' Reverses Encrypt. Bad Base64 throws FormatException, and a wrong key or bad padding throws
    ''' CryptographicException from FlushFinalBlock. Neither is caught here.
    ''' </summary>
    Friend Function Decrypt(ByVal strText As String) As String

        Dim byKey() As Byte = System.Text.Encoding.UTF8.GetBytes(Left(privKey, 8))
        Dim IV() As Byte = System.Text.Encoding.UTF8.GetBytes(privInitVector)

        Dim ms As IO.MemoryStream
        Dim cs As CryptoStream

        Dim byEncrypt() As Byte
        Dim encoding As System.Text.Encoding


        ms = New System.IO.MemoryStream

        Dim des As New System.Security.Cryptography.DESCryptoServiceProvider()

        encoding = System.Text.Encoding.UTF8

        byEncrypt = System.Convert.FromBase64String(strText)
        cs = New CryptoStream(ms, des.CreateDecryptor(byKey, IV), System.Security.Cryptography.CryptoStreamMode.Write)
        cs.Write(byEncrypt, 0, byEncrypt.Length)
        cs.FlushFinalBlock()
        Decrypt = encoding.GetString(ms.ToArray())
    End Function
End Module

''' <summary>
''' Shared base for the Office add-in connectors. It reads settings at construction, holds the
''' dialogs, and offers the checks and the process picker that derived connectors call before and
''' during web-service actions.
''' </summary>
Public Class Connect
    Private optionPage As optionPage = New optionPage
    ''' <summary>
    ''' Cached by getPicture after the first successful load.
    ''' </summary>
    Private picture As System.Drawing.Image

    Private frmProp As New frmProperties
    Private frmFind As frmFind
    Private frmLogin As frmLogin = Nothing


    Public Sub New()
        init()
    End Sub

    ''' <summary>
    ''' Reads add-in options through VB's GetSetting registry store. On Error Resume Next lets a
    ''' failing read leave that value unchanged and carry on with the rest.
    ''' </summary>
    Private Sub init()
        SettingsCaption = "DoRIS Add-In Settings"


        On Error Resume Next

        showSettingsButton = GetSetting("MIRES Outlook AddIn", "Application", "ShowSettingsButton", "True")
        DocumentTypeDD = GetSetting("MIRES Outlook AddIn", "Application", "DocumentType", "DD")
        DocumentTypeDV = GetSetting("MIRES Outlook AddIn", "Application", "DocumentTypeDV", "")
        ' An empty stored document type falls back to "DD".
        If DocumentTypeDD = "" Then
            DocumentTypeDD = "DD"
            hasDoc = True
        End If


        ' hasWF records whether a process (DV) document type is configured.
        If DocumentTypeDV = "" Then
            hasWF = False
        Else
            hasWF = True
        End If
    End Sub
    ''' <summary>
    ''' Loads the toolbar image once. It uses doris_vb.ico from the current working directory if
    ''' present, and otherwise, or if loading fails, the image on the option page.
    ''' </summary>
    Private Function getPicture() As System.Drawing.Image
        Try
            If picture Is Nothing Then

                Try
                    If File.Exists("doris_vb.ico") Then
                        Dim imgList As System.Windows.Forms.ImageList = New ImageList
                        Dim myIcon As System.Drawing.Icon = New System.Drawing.Icon("doris_vb.ico")
                        imgList.Images.Add(myIcon)
                        picture = imgList.Images(0)
                    Else
                        picture = optionPage.PictureAddMail.Image
                    End If
                Catch ex As Exception
                    picture = optionPage.PictureAddMail.Image
                End Try

            End If

            Return picture
        Catch ex As Exception
            MsgBox("Error in getPicture() :" & ex.Message, MsgBoxStyle.Information, header)
        End Try
        Return Nothing
    End Function
    Friend Sub showFrmProp()
        Try
            ' A new form each time, so the modal dialog starts from fresh values rather than from
            ' a previous session's controls.
            frmProp = New frmProperties
            frmProp.ShowDialog()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, header)
        End Try
    End Sub
    Friend Function showLoginScreen() As Boolean
        frmLogin.ShowDialog()
        Return frmLogin.ret
    End Function
    ''' <summary>
    ''' Lets the user pick a row in frmFind and returns its cells as a Hashtable keyed by
    ''' upper-cased DataPropertyName. It returns Nothing on cancel or on any error.
    ''' </summary>
    Friend Function selectProcess() As System.Collections.Hashtable
        Dim aDataCell As DataGridViewCell
        Dim aDataRow As DataGridViewRow
        Dim colName As String
        Dim val As String
        Try

900:
            Me.frmFind = New frmFind
            ' The numeric labels in this class are read by Erl() so that error messages report
            ' which labelled step failed.
            Application.DoEvents()

902:
            frmFind.ShowDialog()
903:
            aDataRow = frmFind.ret
            If aDataRow Is Nothing Then Return Nothing
        Catch ex As Exception
            MsgBox(My.Resources.Resource1.msgerrorline & " " & Erl() & ": " & ex.Message, MsgBoxStyle.Information, header)
            Return Nothing
        Finally
            ' Runs even on early Return, so the finder form is dropped after every call.
            Me.frmFind = Nothing
        End Try
        Try
            Dim retval As New Hashtable
915:
            For Each aDataCell In aDataRow.Cells
916:
                colName = aDataRow.DataGridView.Columns(aDataCell.ColumnIndex).DataPropertyName
                Debug.Print(colName)
                ' Database nulls become "" so that every entry is a String.
                If DBNull.Value.Equals(aDataCell.Value) Then
                    val = ""
                Else
917:
                    val = CType(aDataCell.Value, String)
                End If
918:
                ' Add throws on a repeated key. For example, columns "id" and "Id" both map to
                ' "ID", and the catch below then returns Nothing.
                retval.Add(colName.ToUpper, val)
            Next

            Return retval

        Catch ex As Exception
            MsgBox(My.Resources.Resource1.msgerrorline & " " & Erl() & ": " & ex.Message, MsgBoxStyle.Information, header)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Late-bound lookup that works whether the passed object exposes an Application property or is
    ''' itself the application.
    ''' </summary>
    Private Function getApplicName(ByVal application As Object) As String
        Dim appName As String
        Try

            appName = application.Application.name
        Catch ex As Exception
            appName = application.name
        End Try
        Return appName
    End Function

    Public Sub ShowDoRISHome()

        Dim homeService As New WebService
        Try
            ' Stops silently when settings cannot be loaded. The credentials and root URL are set
            ' on the service before the home page is opened.
            If Not DoRISSettings.loadSettings(False, True) Then Return
829:
            homeService.setUser(DoRISSettings.UserName)
830:
            homeService.setPass(DoRISSettings.DecPwd)
831:
            homeService.RootURL = DoRISSettings.Url

            homeService.showDoRISHome()
        Catch ex As Exception
            MsgBox(My.Resources.Resource1.msgerrorline & " " & Erl() & ": " & ex.Message, MsgBoxStyle.Information, header)
        End Try
    End Sub
    Public Sub ShowDoRISSettings()
        Dim frmProp As New frmProperties
        Try
            frmProp = New frmProperties
            frmProp.ShowDialog()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, header)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the checks in order and stops at the first failure, which shows its message, opens the
    ''' settings dialog and returns False. Expired is asked of the same HILicence only after
    ''' CheckLicence has passed.
    ''' </summary>
    Friend Function plausi(ByVal DocumentType As String) As Boolean
        Dim li As New HILicence
        If Len(UserName) = 0 Or Len(Url) = 0 Or Len(DocumentType) = 0 Then

            MsgBox(My.Resources.Resource1.msgplausimissinginformation, MsgBoxStyle.Information, header)
            showFrmProp()
            Return False
        End If
        If Len(Licence) = 0 Then

            MsgBox(My.Resources.Resource1.msgplausimissinglicence, MsgBoxStyle.Information, header)
            showFrmProp()
            Return False
        ElseIf Not li.CheckLicence(Licence, "MOLA", True) Then
            MsgBox(My.Resources.Resource1.msgplausiinvalidlicence, MsgBoxStyle.Information, header)
            showFrmProp()
            Return False
        ElseIf li.Expired() Then
            MsgBox(My.Resources.Resource1.msgplausilicenceexired1 & vbNewLine & My.Resources.Resource1.msgplausilicenceexired2, MsgBoxStyle.Exclamation, header)
            showFrmProp()
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' The steps of a document action: the settings and their checks, the licence (for the process
    ''' document type too where the action makes a process file), then the action itself; the
    ''' settings dialog opens when the action fails.
    ''' </summary>
    Protected Function runAction(ByVal withProcessFile As Boolean, ByVal action As Func(Of Boolean)) As Boolean
        Try
            If Not loadSettings(True, True) Then Return False
            If Not plausi(DocumentTypeDD) Then Return False
            ' AndAlso skips the second check when no process file is involved, so only one
            ' settings dialog can appear per failing check.
            If withProcessFile AndAlso Not plausi(DocumentTypeDV) Then Return False
            If Not action() Then
                showFrmProp()
                Return False
            End If
            Return True
        Catch ex As Exception
            MsgBox(My.Resources.Resource1.msgerrorline & " " & Erl() & ": " & ex.Message, MsgBoxStyle.Information, header)
            Return False
        End Try
    End Function
    Private Sub signOut()

    End Sub
    Private Sub signIn()

    End Sub
End Class


''' <summary>
''' Excel connector: init stores the Excel application and service, and each action checks the
''' settings and licence before handing the active workbook to Webservice_Excel. init must run
''' first, or the actions hit Nothing and end in the error message.
''' </summary>
Public Class Connect_Excel
    Inherits Connect
    Implements Connect_Interface

    Private addInName As String = "MS Excel Add-In"
    Private objExcelApplication As Microsoft.Office.Interop.Excel.Application



    Private webserviceExcel As Webservice_Excel
    Public Function copyDocumentToClipboard() As Boolean
        Try
440:
            If Not loadSettings(True, True) Then Return False
441:
            If Not plausi(DocumentTypeDD) Then Return False
442:
            If Not webserviceExcel.copyDocumentToClipboard(objExcelApplication.ActiveWorkbook) Then
                showFrmProp()
                Return False
            End If
            Return True
        Catch ex As Exception
            ' After the message, the function falls out without Return and yields the Boolean
            ' default, False.
            MsgBox(My.Resources.Resource1.msgerrorline & " " & Erl() & ": " & ex.Message, MsgBoxStyle.Information, header)
        End Try
    End Function
    Public Function newDocument() As Boolean
        Try
440:
            If Not loadSettings(True, True) Then Return False
441:
            If Not plausi(DocumentTypeDD) Then Return False
442:
            If Not webserviceExcel.newDocument(objExcelApplication.ActiveWorkbook) Then
                showFrmProp()
                Return False
            End If
            Return True
        Catch ex As Exception
            MsgBox(My.Resources.Resource1.msgerrorline & " " & Erl() & ": " & ex.Message, MsgBoxStyle.Information, header)
        End Try
    End Function

    Public Function newProcessFile() As Boolean
        Try
25:
            If Not loadSettings(True, True) Then Return False

26:
            ' OrElse skips the DV check once the DD check has failed, so at most one settings
            ' dialog opens.
            If Not plausi(DocumentTypeDD) OrElse Not plausi(DocumentTypeDV) Then Return False

742:
            If Not webserviceExcel.createNewProcessWithDocument(objExcelApplication.ActiveWorkbook) Then
                showFrmProp()
                Return False
            End If
            Return True
        Catch ex As Exception
            MsgBox(My.Resources.Resource1.msgerrorline & " " & Erl() & ": " & ex.Message, MsgBoxStyle.Information, header)
            Return False
        End Try
    End Function

    Public Function addNewDocumentToProcess() As Boolean
        Try
            Dim retval As System.Collections.Hashtable
            Try
880:


                If Not loadSettings(True, True) Then Return False
882:


                If Not plausi(DocumentTypeDD) Then Return False
            Catch ex As Exception
                MsgBox(My.Resources.Resource1.msgerrorline & " " & Erl() & ": " & ex.Message, MsgBoxStyle.Information, header)
                ' Exit Function returns the default False.
                Exit Function
            End Try
            retval = selectProcess()
            ' A cancelled or failed selection still reaches Return True. The result of
            ' newDocumentToProcessFile is not checked.
            If Not retval Is Nothing Then
442:

                webserviceExcel.newDocumentToProcessFile(objExcelApplication.ActiveWorkbook, retval)
            End If
            Return True
        Catch ex As Exception
            MsgBox(My.Resources.Resource1.msgerrorline & " " & Erl() & ": " & ex.Message, MsgBoxStyle.Information, header)
            Return False
        End Try
    End Function

    Public Sub init(ByVal application As Object) Implements Connect_Interface.init
        webserviceExcel = New Webservice_Excel
        objExcelApplication = application


        ' The header is built once here and used as the caption of every message box.
        header = getHeader()
    End Sub

    Public Sub initBeforeAction() Implements Connect_Interface.initBeforeAction

    End Sub

    Public Function getAddInName() As String Implements Connect_Interface.getAddInName
        Return addInName
    End Function

    Public Function getAddInVersion() As String Implements Connect_Interface.getAddInVersion
        Try
            Return My.Application.Info.Version.ToString
        Catch ex As Exception
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Produces "DoRIS MS Excel Add-In " followed by the assembly version, with nothing after the
    ''' trailing space when the version cannot be read.
    ''' </summary>
    Public Function getHeader() As String Implements Connect_Interface.getHeader
        Return "DoRIS " & getAddInName() & " " & getAddInVersion()
    End Function
End Class
