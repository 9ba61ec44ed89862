' Stand-in for the Outlook object model (Microsoft.Office.Interop.Outlook), which cannot be had here.
' Plain classes, no COM: they hold their values in memory and offer only the members the add-in
' calls, plus the Raise* methods through which a host plays Outlook's part.
Namespace Microsoft.Office.Interop.Outlook

    ''' <summary>
    ''' Only the first four of Outlook's item types exist in this stub, with Outlook's values.
    ''' Outlook's other types, such as journal, note and post items, have no member here.
    ''' </summary>
    Public Enum OlItemType
        olMailItem = 0
        olAppointmentItem = 1
        olContactItem = 2
        olTaskItem = 3
    End Enum

    Public Class Application
        Public Property Explorer As Explorer
        Public Property Inspector As Inspector
        Public Event OptionsPagesAdd(Pages As PropertyPages)

        Public Function ActiveExplorer() As Explorer
            Return Explorer
        End Function

        Public Function ActiveInspector() As Inspector
            Return Inspector
        End Function

        Public Sub RaiseOptionsPagesAdd(pages As PropertyPages)
            RaiseEvent OptionsPagesAdd(pages)
        End Sub
    End Class

    Public Class Explorer
        Public Property CurrentFolder As MAPIFolder
        Public Property Selection As Selection
        Public Property AttachmentSelection As AttachmentSelection
        Public Event Activate()
        Public Event Deactivate()
        Public Event FolderSwitch()

        Public Sub RaiseActivate()
            RaiseEvent Activate()
        End Sub

        Public Sub RaiseDeactivate()
            RaiseEvent Deactivate()
        End Sub

        Public Sub RaiseFolderSwitch()
            RaiseEvent FolderSwitch()
        End Sub
    End Class

    Public Class Inspector
        Public Property CurrentItem As Object
        Public Property AttachmentSelection As AttachmentSelection
    End Class

    Public Class MAPIFolder
        Public Property DefaultItemType As OlItemType
    End Class

    ''' <summary>A 1-based list, as Outlook's collections are.</summary>
    Public Class Selection
        Private ReadOnly items As New List(Of Object)

        Public Sub New(ParamArray items() As Object)
            Me.items.AddRange(items)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return items.Count
            End Get
        End Property

        Public Function Item(index As Object) As Object
            Return items(CInt(index) - 1)
        End Function
    End Class

    Public Class AttachmentSelection
        Inherits Selection

        Public Sub New(ParamArray attachments() As Attachment)
            MyBase.New(attachments)
        End Sub
    End Class

    Public Class MailItem
        Public Property Subject As String = ""
        Public Property SenderName As String = ""
        Public Property ReceivedTime As Date
        Public Property Body As String = ""
        ''' <summary>
        ''' Attachments is a 0-based List in this stub, unlike Outlook's Attachments collection,
        ''' which is 1-based and indexed through Item.
        ''' </summary>
        Public ReadOnly Property Attachments As New List(Of Attachment)
    End Class

    Public Class Attachment
        Private ReadOnly data() As Byte

        Public Sub New(fileName As String, data() As Byte)
            Me.FileName = fileName
            Me.data = data
        End Sub

        Public ReadOnly Property FileName As String

        Public Sub SaveAsFile(path As String)
            IO.File.WriteAllBytes(path, data)
        End Sub
    End Class

    Public Interface PropertyPage
        ReadOnly Property Dirty As Boolean
        Sub Apply()
        Sub GetPageInfo(ByRef HelpFile As String, ByRef HelpContext As Integer)
    End Interface

    Public Interface PropertyPageSite
        Sub OnStatusChange()
    End Interface

    ''' <summary>The pages of Outlook's options dialog, with the caption each was added under.</summary>
    Public Class PropertyPages
        Public ReadOnly Property Pages As New List(Of Object)
        Public ReadOnly Property Titles As New List(Of String)

        Public Sub Add(Page As Object, Title As String)
            Pages.Add(Page)
            Titles.Add(Title)
        End Sub
    End Class
End Namespace
