''' <summary>
''' The settings dialog: the optionPage with OK, which closes once the page has stored the
''' settings, and Cancel.
''' </summary>
Friend Class frmProperties
    Inherits System.Windows.Forms.Form

    Friend WithEvents page As New optionPage
    Private WithEvents cmdOK As New Button
    Private WithEvents cmdCancel As New Button

    ''' <summary>
    ''' The layout follows the page's size: the client area is 40 pixels taller than the page, and
    ''' both buttons sit 8 pixels below it. For a page 400 wide, OK lands at x=220 and Cancel at
    ''' x=310.
    ''' </summary>
    Public Sub New()
        Text = mainModul.SettingsCaption
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(page.Width, page.Height + 40)
        cmdOK.Text = "OK"
        cmdOK.Location = New Point(page.Width - 180, page.Height + 8)
        cmdCancel.Text = "Abbrechen"
        cmdCancel.Location = New Point(page.Width - 90, page.Height + 8)
        AcceptButton = cmdOK
        CancelButton = cmdCancel
        Controls.AddRange({page, cmdOK, cmdCancel})
    End Sub

    ''' <summary>
    ''' Closes only when StoreSettings returns True; otherwise the dialog stays open with the user's
    ''' entries kept.
    ''' </summary>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        If page.StoreSettings() Then Close()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Close()
    End Sub
End Class
