Option Explicit On

Imports Microsoft.Office.Interop

''' <summary>
''' An Outlook options page that edits the add-in's connection, document-type, licence and display
''' settings. On Load it copies values from DoRISSettings into the controls, then fetches the
''' Outlook PropertyPageSite through reflection. Every edit handler calls setDirty, which notifies
''' that site. Apply and the OK button both run StoreSettings, which validates with plausi and may
''' refresh user settings from the server when the credentials differ from the stored ones. It then
''' writes every field with SaveSetting and reloads DoRISSettings so the rest of the add-in sees the
''' new values.
''' </summary>
Public Class optionPage
    Implements Outlook.PropertyPage

#Region "Windows Form Designer generated code"


#End Region

#Region "UI-Controls"


#End Region

    ''' <summary>
    ''' Stays Nothing when the reflection lookup in Load fails, for example at design time, so
    ''' setDirty must check it before use.
    ''' </summary>
    Private m_site As Outlook.PropertyPageSite

    Public Sub New()
        InitializeComponent()
    End Sub


#Region "UI-Code"

#End Region


#Region "OptionPage-Definitionen"
    'Für die Angabe des Changed-Status in der GetDirty-Funktion


    Public Overridable ReadOnly Property Dirty() As Boolean _
       Implements Outlook.PropertyPage.Dirty
        Get
            ' The page reports itself as changed whether or not anything was edited; setDirty only
            ' prompts Outlook to query this property again.
            Return True
        End Get
    End Property

    ''' <summary>
    ''' The Boolean from StoreSettings is not checked here, so a failed validation shows only its
    ''' message box.
    ''' </summary>
    Public Sub Apply() Implements Outlook.PropertyPage.Apply

        ' Save the changes to the data store in the Apply method.

        StoreSettings()

    End Sub

    ' GetPageInfo helps Microsoft Office Outlook organize pages
    ' in the Options dialog box.
    Public Overridable Sub GetPageInfo( _
        ByRef HelpFile As String, ByRef HelpContext As Integer) _
        Implements Outlook.PropertyPage.GetPageInfo

    End Sub


    ' Property to store the caption.
    Public ReadOnly Property PageCaption() As String

        Get

            ' The caption comes from mainModul rather than being fixed in this class.
            Return mainModul.SettingsCaption

        End Get

    End Property
#End Region

#Region "Code"
    Private Sub optionPage_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Call LoadSettings()
            ' The licence box is unlocked only when no licence was loaded; otherwise it keeps the
            ' state set in the designer.
            If Len(txtLicence.Text) = 0 Then
                txtLicence.Enabled = True
                txtLicence.ReadOnly = False
            End If

            ' Load the current setting.

        Catch ex As Exception
            ' The new exception carries the original's message and the original's InnerException,
            ' not the original exception itself.
            Throw New InvalidOperationException(ex.Message, ex.InnerException)
        End Try

        ' The current release of Outlook (Outlook 2007) and this version of
        ' Visual Studio do not expose the IOleObject and
        ' IOleWindow interfaces that are required to manage the site object. To work 
        ' around this, use reflection to get the interfaces on the UserControl
        ' class and invoke methods on them to get the information that you
        ' need.

        Try
            ' Get the UserControl type from the Assembly object. 

            Dim userControlType As Type = GetType(UserControl).Assembly.
                GetType("System.Windows.Forms.UnsafeNativeMethods+IOleObject")
            ' Any failure here is caught below and leaves m_site as Nothing, so the page still
            ' works, only without dirty notifications.
            If (userControlType Is Nothing) Then _
                Throw New InvalidOperationException(
                "Could not get 'System.Windows.Forms.UnsafeNativeMethods+IOleObject'")

            ' Get the method you need and invoke it on the
            ' object itself to set the site object.
            Dim getSite As Reflection.MethodInfo = userControlType.GetMethod("GetClientSite")
            If (getSite Is Nothing) Then Throw New InvalidOperationException(
                "Could not get method 'IOleObject.GetClientSite'.")

            ' Store the site object.
            m_site = CType(getSite.Invoke(Me, Nothing), Outlook.PropertyPageSite)

        Catch ex As Exception

            ' At design time, inside Visual Studio, there is no site, so the call fails
            ' with a null reference.

        End Try

        If (Me.m_site Is Nothing) Then

        End If

    End Sub

    ''' <summary>
    ''' Reloads the stored settings first, so the controls show persisted values and not whatever
    ''' DoRISSettings last held in memory.
    ''' </summary>
    Private Sub LoadSettings()
        Try
            Call DoRISSettings.loadSettings(False, False)

            txtUsername.Text = DoRISSettings.UserName
            ' The password is shown in its decrypted form; StoreSettings encrypts it again on
            ' save.
            txtPassword.Text = DoRISSettings.DecPwd
            txtURL.Text = DoRISSettings.Url
            txtDocumentTypeDD.Text = DoRISSettings.DocumentTypeDD
            txtDocumentTypeDV.Text = DoRISSettings.DocumentTypeDV
            txtLicence.Text = DoRISSettings.Licence
            chkAnmeldeScreen.Checked = CBool(DoRISSettings.showLoginScreen)
            chkSettingsButton.Checked = CBool(DoRISSettings.showSettingsButton)
            ' Whether the checkbox is visible is decided by mainModul, independently of its stored
            ' checked value.
            chkSettingsButton.Visible = mainModul.chkSettingsButtonVisible

            ' The load button is usable only when a DV document type is present;
            ' txtDocumentTypeDV_TextChanged applies the same rule as the text changes.
            If txtDocumentTypeDV.TextLength > 0 Then
                cmdLoadSettings.Enabled = True
            Else
                cmdLoadSettings.Enabled = False

            End If
        Catch ex As Exception
            Throw New InvalidOperationException(ex.Message, ex.InnerException)
        End Try
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order: user name, password, URL, licence text, licence validity,
    ''' expiry. The first failure shows a message and returns False, and the first three also move
    ''' focus to the failing box.
    ''' </summary>
    Friend Function plausi() As Boolean
        Dim licence As String
        Dim rtn As Integer
        Dim objLic As HILicence

        objLic = New HILicence

        If Len(txtUsername.Text.Trim) = 0 Then
            txtUsername.Focus()
            MsgBox("Benutzername fehlt!", MsgBoxStyle.Information, mainModul.header)
            Return False
        End If

        If Len(txtPassword.Text.Trim) = 0 Then
            txtPassword.Focus()
            MsgBox("Passwort fehlt!", MsgBoxStyle.Information, mainModul.header)
            Return False
        End If
        If Len(txtURL.Text.Trim()) = 0 Then

            txtURL.Focus()
            MsgBox("URL Webclient!", MsgBoxStyle.Information, mainModul.header)
            Return False
        End If

        ' Focus moves to the licence box before its checks, so it is already there for any of the
        ' licence messages below.
        txtLicence.Focus()
        licence = txtLicence.Text.Trim

        If Len(licence) = 0 Then
            MsgBox("Lizenz fehlt!", MsgBoxStyle.Information, mainModul.header)
            Return False
        End If
        If Not objLic.CheckLicence(licence, "MOLA", True) Then
            MsgBox("Lizenz ungültig!", MsgBoxStyle.Information, mainModul.header)
            Return False
        End If

        ' Expired is read only after CheckLicence has succeeded on the same HILicence object.
        If objLic.Expired Then
            MsgBox("Die Lizenz ist abgelaufen!" & vbNewLine & _
                "Bitte tragen Sie eine neue Lizenz ein!", MsgBoxStyle.Exclamation, mainModul.header)
            Return False

        End If

        Return True
    End Function
    Friend Function StoreSettings() As Boolean
        Try
            If Not plausi() Then
                Return False
            End If
            If (txtUsername.Text <> "" And txtPassword.Text <> "" Or txtURL.Text <> "") Then
                Dim decryptedPwd As String = ""
                Dim userName As String = ""
                Dim password As String = ""
                Dim url As String = ""
                Dim fetchMyUserData As String = ""

                ' The stored values are read so the entered credentials can be compared with what
                ' was saved last time.
                fetchMyUserData = GetSetting(appname:="MIRES Outlook AddIn", section:="Application", key:="fetchMyUserData", default:="")
                userName = GetSetting(appname:="MIRES Outlook AddIn", section:="Application", key:="UserName", default:="")
                password = GetSetting(appname:="MIRES Outlook AddIn", section:="Application", key:="Password", default:="")
                If password <> "" Then

                    ' Decrypted with the same function and key that encrypt the password when
                    ' saving below, so the comparison is made on plain text.
                    decryptedPwd = crypt.RndCrypt(password, "DoRIS/MIRES")
                End If

                url = GetSetting(appname:="MIRES Outlook AddIn", section:="Application", key:="URL", default:="")
                ' The server is contacted when any credential differs or fetchMyUserData is not
                ' "ok". For example, changing only the URL triggers a fetch. The DV type is copied
                ' back whether or not the fetch succeeded.
                If txtUsername.Text <> userName Or txtPassword.Text <> decryptedPwd Or txtURL.Text <> url Or fetchMyUserData <> "ok" Then
                    If Not DoRISSettings.loadUserSettingsFromDoRIS(txtUsername.Text, txtPassword.Text, txtURL.Text) Then

                    End If
                    txtDocumentTypeDV.Text = DoRISSettings.DocumentTypeDV
                End If

            End If

            ' Values are trimmed when saved, while the comparison above uses the untrimmed text,
            ' so trailing spaces alone can trigger a fetch.
            Call SaveSetting(appname:="MIRES Outlook AddIn", section:="Application", key:="UserName", setting:=txtUsername.Text.Trim)
            Call SaveSetting(appname:="MIRES Outlook AddIn", section:="Application", key:="Password", setting:=crypt.RndCrypt(txtPassword.Text.Trim, "DoRIS/MIRES"))
            Call SaveSetting(appname:="MIRES Outlook AddIn", section:="Application", key:="URL", setting:=txtURL.Text.Trim)
            Call SaveSetting(appname:="MIRES Outlook AddIn", section:="Application", key:="DocumentType", setting:=txtDocumentTypeDD.Text.Trim)
            Call SaveSetting(appname:="MIRES Outlook AddIn", section:="Application", key:="DocumentTypeDV", setting:=txtDocumentTypeDV.Text.Trim)
            Call SaveSetting(appname:="MIRES Outlook AddIn", section:="Application", key:="Licence", setting:=txtLicence.Text.Trim)

            ' The checkboxes are stored as the strings "True" or "False", which LoadSettings turns
            ' back into booleans with CBool.
            Call SaveSetting(appname:="MIRES Outlook AddIn", section:="Application", key:="ShowSettingsButton", setting:=chkSettingsButton.Checked.ToString)
            Call SaveSetting(appname:="MIRES Outlook AddIn", section:="Application", key:="ShowLoginScreen", setting:=chkAnmeldeScreen.Checked.ToString)
            ' Reloading makes DoRISSettings reflect what was just written.
            Call DoRISSettings.loadSettings(False, False)

        Catch ex As Exception
            Throw New InvalidOperationException(ex.Message, ex.InnerException)

        End Try

        Return True
    End Function

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        StoreSettings()
    End Sub


    Private Sub txtUsername_TextChanged(sender As Object, e As EventArgs) Handles txtUsername.TextChanged
        setDirty()
    End Sub

    Private Sub txtURL_TextChanged(sender As Object, e As EventArgs) Handles txtURL.TextChanged
        setDirty()
    End Sub
    Private Sub txtPassword_TextChanged(sender As Object, e As EventArgs) Handles txtPassword.TextChanged
        setDirty()
    End Sub

    Private Sub txtDocumentType_TextChanged(sender As Object, e As EventArgs) Handles txtDocumentTypeDD.TextChanged
        setDirty()
    End Sub

    Private Sub txtLicence_TextChanged(sender As Object, e As EventArgs) Handles txtLicence.TextChanged
        setDirty()
    End Sub


    ''' <summary>
    ''' Outlook is told of the change only if a site was obtained during Load.
    ''' </summary>
    Private Sub setDirty()

        ' Indicate that the property page is dirty.
        If (m_site IsNot Nothing) Then m_site.OnStatusChange()

    End Sub

    Private Sub cmdLoadSettings_Click(sender As Object, e As EventArgs) Handles cmdLoadSettings.Click
        Try
            ' The whole page is disabled while the server request runs; Finally re-enables it on
            ' success, on the early exit and on an exception.
            Me.Enabled = False
            ' Unlike StoreSettings, all three fields must be filled here before the server is
            ' asked.
            If (txtUsername.Text <> "" And txtPassword.Text <> "" And txtURL.Text <> "") Then

                If Not DoRISSettings.loadUserSettingsFromDoRIS(txtUsername.Text, txtPassword.Text, txtURL.Text) Then

                    ' Exit Sub inside Try still runs the Finally block, so the page is re-enabled.
                    Exit Sub
                End If
                setDirty()
            Else
                MsgBox("Anmeldedaten nicht vollständig", MsgBoxStyle.Information, mainModul.header)

            End If

        Catch ex As Exception
        Finally
            Me.Enabled = True

        End Try

    End Sub


    Private Sub txtDocumentTypeDV_TextChanged(sender As Object, e As EventArgs) Handles txtDocumentTypeDV.TextChanged
        setDirty()
        If txtDocumentTypeDV.TextLength > 0 Then
            cmdLoadSettings.Enabled = True
        Else
            cmdLoadSettings.Enabled = False
        End If
    End Sub

    Private Sub cmdProxySettings_Click(sender As Object, e As EventArgs) Handles cmdProxySettings.Click

        ' The proxy dialog is modal and is disposed once it closes; nothing on this page reads
        ' from it.
        Dim frm As frmProxySettings
        frm = New frmProxySettings
        frm.ShowDialog()
        frm.Dispose()
    End Sub

    ''' <summary>
    ''' Click, not CheckedChanged, is handled for this box, so only user clicks mark the page dirty.
    ''' </summary>
    Private Sub chkSettingsButton_Click(sender As Object, e As EventArgs) Handles chkSettingsButton.Click
        setDirty()
    End Sub

    Private Sub chkAnmeldeScreen_CheckedChanged(sender As Object, e As EventArgs) Handles chkAnmeldeScreen.CheckedChanged
        ' The account panel is enabled whichever way the box is toggled.
        pnlAccount.Enabled = True
        setDirty()
    End Sub
#End Region
End Class
