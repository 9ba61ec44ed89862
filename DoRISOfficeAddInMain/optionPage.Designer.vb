<Global.System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1726")> _
Partial Class optionPage
    Inherits System.Windows.Forms.UserControl

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If (Not components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim Label1 As System.Windows.Forms.Label
        Dim Label10 As System.Windows.Forms.Label
        Dim Label2 As System.Windows.Forms.Label
        Dim Label3 As System.Windows.Forms.Label
        Dim Label4 As System.Windows.Forms.Label
        Dim Label5 As System.Windows.Forms.Label
        Dim Label6 As System.Windows.Forms.Label
        Dim Label7 As System.Windows.Forms.Label
        Dim Label8 As System.Windows.Forms.Label
        Dim Label9 As System.Windows.Forms.Label
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(optionPage))
        Me.txtURL = New System.Windows.Forms.TextBox()
        Me.txtUsername = New System.Windows.Forms.TextBox()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.txtDocumentTypeDD = New System.Windows.Forms.TextBox()
        Me.txtLicence = New System.Windows.Forms.TextBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.PictureAddMail = New System.Windows.Forms.PictureBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.txtDocumentTypeDV = New System.Windows.Forms.TextBox()
        Me.cmdLoadSettings = New System.Windows.Forms.Button()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.cmdProxySettings = New System.Windows.Forms.Button()
        Me.chkSettingsButton = New System.Windows.Forms.CheckBox()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.chkAnmeldeScreen = New System.Windows.Forms.CheckBox()
        Me.pnlAccount = New System.Windows.Forms.Panel()
        Label2 = New System.Windows.Forms.Label()
        Label3 = New System.Windows.Forms.Label()
        Label4 = New System.Windows.Forms.Label()
        Label5 = New System.Windows.Forms.Label()
        Label6 = New System.Windows.Forms.Label()
        Label7 = New System.Windows.Forms.Label()
        Label1 = New System.Windows.Forms.Label()
        Label8 = New System.Windows.Forms.Label()
        Label9 = New System.Windows.Forms.Label()
        Label10 = New System.Windows.Forms.Label()
        CType(Me.PictureAddMail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlAccount.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label2
        '
        Label2.Location = New System.Drawing.Point(101, 27)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(265, 18)
        Label2.TabIndex = 19
        Label2.Text = "URL Webclient (z.B. http://myserver/webclient)"
        '
        'Label3
        '
        Label3.Location = New System.Drawing.Point(66, 26)
        Label3.Name = "Label3"
        Label3.Size = New System.Drawing.Size(201, 40)
        Label3.TabIndex = 21
        Label3.Text = "Passwort"
        '
        'Label4
        '
        Label4.Location = New System.Drawing.Point(66, 0)
        Label4.Name = "Label4"
        Label4.Size = New System.Drawing.Size(201, 26)
        Label4.TabIndex = 22
        Label4.Text = "Benutzername"
        '
        'Label5
        '
        Label5.Location = New System.Drawing.Point(28, 149)
        Label5.Name = "Label5"
        Label5.Size = New System.Drawing.Size(244, 27)
        Label5.TabIndex = 4
        Label5.Text = "Erweiterte Einstellungen"
        '
        'Label6
        '
        Label6.Location = New System.Drawing.Point(36, 175)
        Label6.Name = "Label6"
        Label6.Size = New System.Drawing.Size(168, 38)
        Label6.TabIndex = 5
        Label6.Text = "Dokument Typ Schriftstück" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(der Standardwert ist hier ""DD"")"
        '
        'Label7
        '
        Label7.Location = New System.Drawing.Point(28, 285)
        Label7.Name = "Label7"
        Label7.Size = New System.Drawing.Size(79, 31)
        Label7.TabIndex = 28
        Label7.Text = "Lizenz"
        '
        'Label1
        '
        Label1.Location = New System.Drawing.Point(28, 7)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(201, 24)
        Label1.TabIndex = 18
        Label1.Text = "Verbindungsinformationen"
        '
        'Label8
        '
        Label8.Location = New System.Drawing.Point(36, 349)
        Label8.Name = "Label8"
        Label8.Size = New System.Drawing.Size(186, 38)
        Label8.TabIndex = 37
        Label8.Text = "Dokument Typ Vorgang" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(der Standardwert ist hier ""DV"")"
        '
        'Label9
        '
        Label9.Location = New System.Drawing.Point(28, 332)
        Label9.Name = "Label9"
        Label9.Size = New System.Drawing.Size(297, 31)
        Label9.TabIndex = 36
        Label9.Text = "Vorgangsbearbeitung"
        '
        'Label10
        '
        Label10.Location = New System.Drawing.Point(28, 237)
        Label10.Name = "Label10"
        Label10.Size = New System.Drawing.Size(79, 31)
        Label10.TabIndex = 36
        Label10.Text = "Proxyserver"
        '
        'txtURL
        '
        Me.txtURL.Location = New System.Drawing.Point(104, 48)
        Me.txtURL.Name = "txtURL"
        Me.txtURL.Size = New System.Drawing.Size(262, 20)
        Me.txtURL.TabIndex = 0
        '
        'txtUsername
        '
        Me.txtUsername.Location = New System.Drawing.Point(171, 0)
        Me.txtUsername.Name = "txtUsername"
        Me.txtUsername.Size = New System.Drawing.Size(160, 20)
        Me.txtUsername.TabIndex = 1
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(171, 26)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(160, 20)
        Me.txtPassword.TabIndex = 2
        '
        'txtDocumentTypeDD
        '
        Me.txtDocumentTypeDD.Location = New System.Drawing.Point(206, 175)
        Me.txtDocumentTypeDD.Name = "txtDocumentTypeDD"
        Me.txtDocumentTypeDD.Size = New System.Drawing.Size(42, 20)
        Me.txtDocumentTypeDD.TabIndex = 3
        Me.txtDocumentTypeDD.Text = "DD"
        '
        'txtLicence
        '
        Me.txtLicence.Location = New System.Drawing.Point(206, 299)
        Me.txtLicence.Name = "txtLicence"
        Me.txtLicence.Size = New System.Drawing.Size(146, 20)
        Me.txtLicence.TabIndex = 6
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(276, 406)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(90, 23)
        Me.cmdOK.TabIndex = 10
        Me.cmdOK.Text = "Übernehmen"
        Me.cmdOK.UseVisualStyleBackColor = True
        Me.cmdOK.Visible = False
        '
        'PictureAddMail
        '
        Me.PictureAddMail.Image = CType(resources.GetObject("PictureAddMail.Image"), System.Drawing.Image)
        Me.PictureAddMail.Location = New System.Drawing.Point(31, 30)
        Me.PictureAddMail.Name = "PictureAddMail"
        Me.PictureAddMail.Size = New System.Drawing.Size(37, 38)
        Me.PictureAddMail.TabIndex = 33
        Me.PictureAddMail.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Location = New System.Drawing.Point(172, 13)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(194, 1)
        Me.Panel1.TabIndex = 34
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Location = New System.Drawing.Point(161, 155)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(205, 1)
        Me.Panel2.TabIndex = 35
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Location = New System.Drawing.Point(79, 291)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(287, 1)
        Me.Panel3.TabIndex = 6
        '
        'txtDocumentTypeDV
        '
        Me.txtDocumentTypeDV.Location = New System.Drawing.Point(206, 349)
        Me.txtDocumentTypeDV.Name = "txtDocumentTypeDV"
        Me.txtDocumentTypeDV.Size = New System.Drawing.Size(42, 20)
        Me.txtDocumentTypeDV.TabIndex = 7
        '
        'cmdLoadSettings
        '
        Me.cmdLoadSettings.Location = New System.Drawing.Point(39, 378)
        Me.cmdLoadSettings.Name = "cmdLoadSettings"
        Me.cmdLoadSettings.Size = New System.Drawing.Size(197, 23)
        Me.cmdLoadSettings.TabIndex = 8
        Me.cmdLoadSettings.Text = "Benutzereinstellungen laden"
        Me.cmdLoadSettings.UseVisualStyleBackColor = True
        '
        'Panel5
        '
        Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel5.Location = New System.Drawing.Point(106, 243)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(260, 1)
        Me.Panel5.TabIndex = 37
        '
        'cmdProxySettings
        '
        Me.cmdProxySettings.Location = New System.Drawing.Point(104, 250)
        Me.cmdProxySettings.Name = "cmdProxySettings"
        Me.cmdProxySettings.Size = New System.Drawing.Size(100, 23)
        Me.cmdProxySettings.TabIndex = 5
        Me.cmdProxySettings.Text = "Einstellungen"
        Me.cmdProxySettings.UseVisualStyleBackColor = True
        '
        'chkSettingsButton
        '
        Me.chkSettingsButton.Location = New System.Drawing.Point(36, 208)
        Me.chkSettingsButton.Name = "chkSettingsButton"
        Me.chkSettingsButton.Size = New System.Drawing.Size(289, 22)
        Me.chkSettingsButton.TabIndex = 4
        Me.chkSettingsButton.Text = "Befehl DoRIS Add-In Settings immer anzeigen"
        Me.chkSettingsButton.UseVisualStyleBackColor = True
        '
        'Panel4
        '
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Location = New System.Drawing.Point(161, 339)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(205, 1)
        Me.Panel4.TabIndex = 39
        '
        'chkAnmeldeScreen
        '
        Me.chkAnmeldeScreen.Location = New System.Drawing.Point(104, 74)
        Me.chkAnmeldeScreen.Name = "chkAnmeldeScreen"
        Me.chkAnmeldeScreen.Size = New System.Drawing.Size(262, 22)
        Me.chkAnmeldeScreen.TabIndex = 40
        Me.chkAnmeldeScreen.Text = "Anmeldefenster in MS Office"
        Me.chkAnmeldeScreen.UseVisualStyleBackColor = True
        Me.chkAnmeldeScreen.Visible = False
        '
        'pnlAccount
        '
        Me.pnlAccount.Controls.Add(Me.txtUsername)
        Me.pnlAccount.Controls.Add(Me.txtPassword)
        Me.pnlAccount.Controls.Add(Label4)
        Me.pnlAccount.Controls.Add(Label3)
        Me.pnlAccount.Location = New System.Drawing.Point(36, 86)
        Me.pnlAccount.Name = "pnlAccount"
        Me.pnlAccount.Size = New System.Drawing.Size(339, 49)
        Me.pnlAccount.TabIndex = 41
        '
        'optionPage
        '
        Me.AutoScroll = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.pnlAccount)
        Me.Controls.Add(Me.chkAnmeldeScreen)
        Me.Controls.Add(Me.cmdProxySettings)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.txtDocumentTypeDV)
        Me.Controls.Add(Me.cmdLoadSettings)
        Me.Controls.Add(Label8)
        Me.Controls.Add(Me.chkSettingsButton)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.txtDocumentTypeDD)
        Me.Controls.Add(Label9)
        Me.Controls.Add(Label5)
        Me.Controls.Add(Label10)
        Me.Controls.Add(Label7)
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.PictureAddMail)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.txtLicence)
        Me.Controls.Add(Label6)
        Me.Controls.Add(Me.txtURL)
        Me.Controls.Add(Label2)
        Me.Controls.Add(Label1)
        Me.Name = "optionPage"
        Me.Size = New System.Drawing.Size(432, 432)
        CType(Me.PictureAddMail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlAccount.ResumeLayout(False)
        Me.pnlAccount.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()


    End Sub
    Private WithEvents txtURL As System.Windows.Forms.TextBox
    Private WithEvents txtUsername As System.Windows.Forms.TextBox
    Private WithEvents txtPassword As System.Windows.Forms.TextBox
    Private WithEvents txtDocumentTypeDD As System.Windows.Forms.TextBox
    Private WithEvents txtLicence As System.Windows.Forms.TextBox
    Private WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents PictureAddMail As System.Windows.Forms.PictureBox
    Private WithEvents Panel1 As System.Windows.Forms.Panel
    Private WithEvents Panel2 As System.Windows.Forms.Panel
    Private WithEvents Panel3 As System.Windows.Forms.Panel
    Private WithEvents txtDocumentTypeDV As System.Windows.Forms.TextBox
    Private WithEvents cmdLoadSettings As System.Windows.Forms.Button
    Private WithEvents Panel5 As System.Windows.Forms.Panel
    Private WithEvents cmdProxySettings As System.Windows.Forms.Button
    Private WithEvents chkSettingsButton As System.Windows.Forms.CheckBox
    Private WithEvents Panel4 As System.Windows.Forms.Panel
    Private WithEvents chkAnmeldeScreen As System.Windows.Forms.CheckBox
    Private WithEvents pnlAccount As System.Windows.Forms.Panel

End Class
