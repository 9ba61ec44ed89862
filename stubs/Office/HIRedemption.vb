Imports Microsoft.Office.Interop.Outlook

' Stand-in for the HIRedemption safe mail item, a COM component that cannot be had here.
' CreateObject("HIRedemption.HISafeMailItem") finds this class by its ProgId.
<System.Runtime.InteropServices.ProgId("HIRedemption.HISafeMailItem")>
Public Class HISafeMailItem
    ''' <summary>The wrapped MailItem or Attachment.</summary>
    Public Property Item As Object

    Public ReadOnly Property SenderName As String
        Get
            Return CType(Item, MailItem).SenderName
        End Get
    End Property

    Public ReadOnly Property Subject As String
        Get
            Return CType(Item, MailItem).Subject
        End Get
    End Property

    Public ReadOnly Property ReceivedTime As Date
        Get
            Return CType(Item, MailItem).ReceivedTime
        End Get
    End Property

    ''' <summary>Writes the mail as plain-text headers, a blank line and the body.</summary>
    Public Sub SaveAs(path As String)
        Dim mail = CType(Item, MailItem)
        IO.File.WriteAllText(path, "Subject: " & mail.Subject & vbCrLf & "From: " & mail.SenderName & vbCrLf &
                             "Date: " & mail.ReceivedTime.ToString("yyyy-MM-dd HH:mm") & vbCrLf & vbCrLf & mail.Body)
    End Sub

    ''' <summary>Writes the attachment's bytes.</summary>
    Public Sub SaveAsFile(path As String)
        CType(Item, Attachment).SaveAsFile(path)
    End Sub
End Class
