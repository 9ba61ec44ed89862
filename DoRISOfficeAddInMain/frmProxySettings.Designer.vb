<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProxySettings
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim Label12 As System.Windows.Forms.Label
        Dim Label11 As System.Windows.Forms.Label
        Dim Label1 As System.Windows.Forms.Label
        Dim Label2 As System.Windows.Forms.Label
        Dim Label3 As System.Windows.Forms.Label
        Dim Label4 As System.Windows.Forms.Label
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProxySettings))
        Me.chkProxyserver = New System.Windows.Forms.CheckBox()
        Me.txtProxyPort = New System.Windows.Forms.TextBox()
        Me.txtProxyAdress = New System.Windows.Forms.TextBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.chkProxyWinAuth = New System.Windows.Forms.CheckBox()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.chkProxyNetAuth = New System.Windows.Forms.CheckBox()
        Me.txtProxyDomain = New System.Windows.Forms.TextBox()
        Me.txtProxyURI = New System.Windows.Forms.TextBox()
        Me.pnlProxy = New System.Windows.Forms.Panel()
        Label12 = New System.Windows.Forms.Label()
        Label11 = New System.Windows.Forms.Label()
        Label1 = New System.Windows.Forms.Label()
        Label2 = New System.Windows.Forms.Label()
        Label3 = New System.Windows.Forms.Label()
        Label4 = New System.Windows.Forms.Label()
        Me.pnlProxy.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label12
        '
        Label12.Location = New System.Drawing.Point(237, 11)
        Label12.Name = "Label12"
        Label12.Size = New System.Drawing.Size(56, 37)
        Label12.TabIndex = 48
        Label12.Text = "Port"
        '
        'Label11
        '
        Label11.Location = New System.Drawing.Point(3, 11)
        Label11.Name = "Label11"
        Label11.Size = New System.Drawing.Size(126, 37)
        Label11.TabIndex = 46
        Label11.Text = "Adresse"
        '
        'Label1
        '
        Label1.Location = New System.Drawing.Point(9, 171)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(96, 17)
        Label1.TabIndex = 55
        Label1.Text = "Password"
        '
        'Label2
        '
        Label2.Location = New System.Drawing.Point(9, 145)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(69, 20)
        Label2.TabIndex = 53
        Label2.Text = "Name"
        '
        'Label3
        '
        Label3.Location = New System.Drawing.Point(9, 197)
        Label3.Name = "Label3"
        Label3.Size = New System.Drawing.Size(96, 17)
        Label3.TabIndex = 58
        Label3.Text = "Domäne"
        '
        'Label4
        '
        Label4.Location = New System.Drawing.Point(9, 223)
        Label4.Name = "Label4"
        Label4.Size = New System.Drawing.Size(96, 17)
        Label4.TabIndex = 60
        Label4.Text = "URI"
        '
        'chkProxyserver
        '
        Me.chkProxyserver.Location = New System.Drawing.Point(12, 26)
        Me.chkProxyserver.Name = "chkProxyserver"
        Me.chkProxyserver.Size = New System.Drawing.Size(312, 20)
        Me.chkProxyserver.TabIndex = 0
        Me.chkProxyserver.Text = "Proxyserver verwenden"
        Me.chkProxyserver.UseVisualStyleBackColor = True
        '
        'txtProxyPort
        '
        Me.txtProxyPort.Location = New System.Drawing.Point(267, 10)
        Me.txtProxyPort.Name = "txtProxyPort"
        Me.txtProxyPort.Size = New System.Drawing.Size(51, 20)
        Me.txtProxyPort.TabIndex = 1
        '
        'txtProxyAdress
        '
        Me.txtProxyAdress.Location = New System.Drawing.Point(57, 10)
        Me.txtProxyAdress.Name = "txtProxyAdress"
        Me.txtProxyAdress.Size = New System.Drawing.Size(174, 20)
        Me.txtProxyAdress.TabIndex = 0
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Location = New System.Drawing.Point(108, 372)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(84, 23)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "Abbruch"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(18, 372)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(84, 23)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "Übernehmen"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'chkProxyWinAuth
        '
        Me.chkProxyWinAuth.Location = New System.Drawing.Point(6, 103)
        Me.chkProxyWinAuth.Name = "chkProxyWinAuth"
        Me.chkProxyWinAuth.Size = New System.Drawing.Size(312, 20)
        Me.chkProxyWinAuth.TabIndex = 3
        Me.chkProxyWinAuth.Text = "Windows Authentifizierung verwenden"
        Me.chkProxyWinAuth.UseVisualStyleBackColor = True
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(66, 168)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(146, 20)
        Me.txtPassword.TabIndex = 5
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(66, 142)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(146, 20)
        Me.txtName.TabIndex = 4
        '
        'chkProxyNetAuth
        '
        Me.chkProxyNetAuth.Location = New System.Drawing.Point(6, 77)
        Me.chkProxyNetAuth.Name = "chkProxyNetAuth"
        Me.chkProxyNetAuth.Size = New System.Drawing.Size(312, 20)
        Me.chkProxyNetAuth.TabIndex = 2
        Me.chkProxyNetAuth.Text = "Netzwerk Authentifizierung verwenden"
        Me.chkProxyNetAuth.UseVisualStyleBackColor = True
        '
        'txtProxyDomain
        '
        Me.txtProxyDomain.Location = New System.Drawing.Point(66, 194)
        Me.txtProxyDomain.Name = "txtProxyDomain"
        Me.txtProxyDomain.Size = New System.Drawing.Size(146, 20)
        Me.txtProxyDomain.TabIndex = 6
        '
        'txtProxyURI
        '
        Me.txtProxyURI.Location = New System.Drawing.Point(66, 220)
        Me.txtProxyURI.Name = "txtProxyURI"
        Me.txtProxyURI.Size = New System.Drawing.Size(146, 20)
        Me.txtProxyURI.TabIndex = 7
        '
        'pnlProxy
        '
        Me.pnlProxy.Controls.Add(Me.txtName)
        Me.pnlProxy.Controls.Add(Me.txtProxyURI)
        Me.pnlProxy.Controls.Add(Me.txtProxyDomain)
        Me.pnlProxy.Controls.Add(Me.txtPassword)
        Me.pnlProxy.Controls.Add(Label4)
        Me.pnlProxy.Controls.Add(Label3)
        Me.pnlProxy.Controls.Add(Label1)
        Me.pnlProxy.Controls.Add(Me.txtProxyPort)
        Me.pnlProxy.Controls.Add(Me.txtProxyAdress)
        Me.pnlProxy.Controls.Add(Label11)
        Me.pnlProxy.Controls.Add(Label12)
        Me.pnlProxy.Controls.Add(Me.chkProxyWinAuth)
        Me.pnlProxy.Controls.Add(Me.chkProxyNetAuth)
        Me.pnlProxy.Controls.Add(Label2)
        Me.pnlProxy.Location = New System.Drawing.Point(12, 52)
        Me.pnlProxy.Name = "pnlProxy"
        Me.pnlProxy.Size = New System.Drawing.Size(335, 276)
        Me.pnlProxy.TabIndex = 1
        '
        'frmProxySettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(358, 407)
        Me.Controls.Add(Me.pnlProxy)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.chkProxyserver)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmProxySettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Proxy Settings"
        Me.pnlProxy.ResumeLayout(False)
        Me.pnlProxy.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents chkProxyserver As System.Windows.Forms.CheckBox
    Private WithEvents txtProxyPort As System.Windows.Forms.TextBox
    Private WithEvents txtProxyAdress As System.Windows.Forms.TextBox
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents cmdOK As System.Windows.Forms.Button
    Private WithEvents chkProxyWinAuth As System.Windows.Forms.CheckBox
    Private WithEvents txtPassword As System.Windows.Forms.TextBox
    Private WithEvents txtName As System.Windows.Forms.TextBox
    Private WithEvents chkProxyNetAuth As System.Windows.Forms.CheckBox
    Private WithEvents txtProxyDomain As System.Windows.Forms.TextBox
    Private WithEvents txtProxyURI As System.Windows.Forms.TextBox
    Friend WithEvents pnlProxy As System.Windows.Forms.Panel
End Class
