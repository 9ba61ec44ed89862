''' <summary>
''' Lets the user edit proxy settings held in the shared DoRISSettings object and persist them with
''' SaveSetting. On load the form fills its controls from DoRISSettings and decodes the password
''' with crypt.RndCrypt. OK runs StoreSettings, which validates the input, writes each value to the
''' registry, then mirrors it into DoRISSettings for the current session. The two authentication
''' checkboxes drive handleCheckboxes, which disables the credential fields while either is ticked.
''' </summary>
Public Class frmProxySettings

    Private Sub LoadSettings()
        txtProxyAdress.Text = DoRISSettings.proxyAdress
        txtProxyPort.Text = DoRISSettings.proxyPort

        ' CBool reads the strings StoreSettings writes from Checked.ToString(), such as "True" or
        ' "False".
        chkProxyserver.Checked = CBool(DoRISSettings.proxyAvailable)

        ' The stored password is passed through RndCrypt with the same key StoreSettings uses when
        ' saving it.
        txtPassword.Text = crypt.RndCrypt(DoRISSettings.proxyPasswordCod, "DoRIS/MIRES")
        txtName.Text = DoRISSettings.proxyUsername
        chkProxyWinAuth.Checked = CBool(DoRISSettings.proxyWinAuth)
        chkProxyNetAuth.Checked = CBool(DoRISSettings.proxyNetAuth)
        txtProxyDomain.Text = DoRISSettings.proxyDomain
        txtProxyURI.Text = DoRISSettings.proxyURI
    End Sub

    ''' <summary>
    ''' Returns False with a message box when validation fails, so cmdOK_Click leaves the form open,
    ''' and returns True after saving.
    ''' </summary>
    Friend Function StoreSettings() As Boolean
        Try

            If Not IsNumeric(txtProxyPort.Text) Then
                MsgBox("Port muss eine Zahlangabe sein", MsgBoxStyle.Information, mainModul.header)
                Return False
            End If

            ' Both authentication modes cannot be saved together, and either one alone disables
            ' the credential fields.
            If chkProxyNetAuth.Checked And chkProxyWinAuth.Checked Then
                MsgBox("Nur Windows- oder Netzwerk Authentication möglich", MsgBoxStyle.Information, mainModul.header)
                Return False
            End If


            ' Values go to the registry first and into DoRISSettings afterwards, so a failing
            ' SaveSetting leaves the session values unchanged.
            SaveSetting("MIRES Outlook AddIn", "Application", "ProxyAvailable", chkProxyserver.Checked.ToString())
            SaveSetting("MIRES Outlook AddIn", "Application", "ProxyAdress", txtProxyAdress.Text.Trim())
            SaveSetting("MIRES Outlook AddIn", "Application", "ProxyPort", txtProxyPort.Text.Trim())

            SaveSetting("MIRES Outlook AddIn", "Application", "ProxyUserName", txtName.Text)
            SaveSetting("MIRES Outlook AddIn", "Application", "ProxyWinAuth", chkProxyWinAuth.Checked.ToString())
            SaveSetting("MIRES Outlook AddIn", "Application", "ProxyNetAuth", chkProxyNetAuth.Checked.ToString())
            SaveSetting("MIRES Outlook AddIn", "Application", "ProxyDomain", txtProxyDomain.Text.Trim())
            ' Only the RndCrypt result is persisted, never the plain password text.
            SaveSetting("MIRES Outlook AddIn", "Application", "ProxyPassword", crypt.RndCrypt(txtPassword.Text.Trim(), "DoRIS/MIRES"))
            SaveSetting("MIRES Outlook AddIn", "Application", "ProxyURI", txtProxyURI.Text.Trim())

            'store settings in current session
            DoRISSettings.proxyAvailable = chkProxyserver.Checked.ToString()
            DoRISSettings.proxyAdress = txtProxyAdress.Text.Trim()
            DoRISSettings.proxyPort = txtProxyPort.Text.Trim()
            DoRISSettings.proxyUsername = txtName.Text
            DoRISSettings.proxyWinAuth = chkProxyWinAuth.Checked.ToString()
            DoRISSettings.proxyNetAuth = chkProxyNetAuth.Checked.ToString()
            DoRISSettings.proxyDomain = txtProxyDomain.Text.Trim()
            DoRISSettings.proxyPasswordCod = crypt.RndCrypt(txtPassword.Text.Trim(), "DoRIS/MIRES")
            DoRISSettings.proxyURI = txtProxyURI.Text.Trim()

            Return True

        Catch ex As Exception
            ' Rethrows with the original message and ex's inner exception, not ex itself, so
            ' callers receive an InvalidOperationException.
            Throw New InvalidOperationException(ex.Message, ex.InnerException)
        End Try
    End Function

    Private Sub chkProxyserver_CheckedChanged(sender As Object, e As EventArgs) Handles chkProxyserver.CheckedChanged

    End Sub

    Private Sub frmProxySettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Filling the controls also sets the checkboxes, and when a loaded value changes one, its
        ' CheckedChanged handler updates which credential fields are enabled.
        LoadSettings()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        If StoreSettings() Then
            Me.Close()
        End If

    End Sub

    Private Sub chkProxyWinAuth_CheckedChanged(sender As Object, e As EventArgs) Handles chkProxyWinAuth.CheckedChanged
        handleCheckboxes()
    End Sub

    Private Sub chkProxyNetAuth_CheckedChanged(sender As Object, e As EventArgs) Handles chkProxyNetAuth.CheckedChanged
        handleCheckboxes()
    End Sub

    ''' <summary>
    ''' User name, password, domain and URI stay editable only while neither authentication checkbox
    ''' is ticked.
    ''' </summary>
    Private Sub handleCheckboxes()
        If chkProxyNetAuth.Checked Then
            txtName.Enabled = False
            txtPassword.Enabled = False
            txtProxyDomain.Enabled = False
            txtProxyURI.Enabled = False
        Else
            If chkProxyWinAuth.Checked Then
                txtName.Enabled = False
                txtPassword.Enabled = False
                txtProxyDomain.Enabled = False
                txtProxyURI.Enabled = False
            Else
                txtName.Enabled = True
                txtProxyDomain.Enabled = True
                txtPassword.Enabled = True
                txtProxyURI.Enabled = True

            End If

        End If
    End Sub
End Class
