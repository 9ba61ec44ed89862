''' <summary>The sign-in form; ret tells whether the user signed in.</summary>
Friend Class frmLogin
    Inherits System.Windows.Forms.Form

    Friend ret As Boolean
End Class
