Imports Microsoft.Office.Interop

''' <summary>
''' What the Outlook add-in calls: each action works on the selected mail or on one of its
''' attachments, and the options page joins Outlook's options dialog.
''' </summary>
Public Class Connect_Outlook
    Inherits Connect
    Implements Connect_Interface

    ''' <summary>
    ''' Name returned by getAddInName, so it is also the middle part of the message-box title that
    ''' getHeader builds: "DoRIS MS Outlook Add-In " followed by the assembly version.
    ''' </summary>
    Private addInName As String = "MS Outlook Add-In"
    ''' <summary>
    ''' WithEvents ties objOutlookApplication_OptionsPagesAdd to whichever Outlook application is
    ''' stored here. The field is set only in init, so the options page is not added before init
    ''' runs.
    ''' </summary>
    Private WithEvents objOutlookApplication As Outlook.Application
    ''' <summary>
    ''' Created in init. Every action's lambda dereferences it, so init must run before any action
    ''' is called.
    ''' </summary>
    Private webserviceOutlook As Webservice_Outlook

    ''' <summary>
    ''' Selection guard for the mail-only actions. With no mail it shows the not-selected message
    ''' under the shared header and returns False, so the AndAlso in the caller never reaches
    ''' runAction.
    ''' </summary>
    Private Function selected(ByVal MailItem As Outlook.MailItem) As Boolean
        If MailItem Is Nothing Then MsgBox(My.Resources.Resource1.msgemailnotselected, MsgBoxStyle.Information, header)
        Return MailItem IsNot Nothing
    End Function

    ''' <summary>
    ''' The mail is checked first, so a missing mail shows only the mail message, never both. With a
    ''' mail but no attachment, the attachment message appears instead. Returns True only when both
    ''' are given.
    ''' </summary>
    Private Function selected(ByVal MailItem As Outlook.MailItem, ByVal AttachmentItem As Outlook.Attachment) As Boolean
        If Not selected(MailItem) Then Return False
        If AttachmentItem Is Nothing Then MsgBox(My.Resources.Resource1.msgattachmentnotselected, MsgBoxStyle.Information, header)
        Return AttachmentItem IsNot Nothing
    End Function

    ''' <summary>
    ''' Every action here follows this shape: the selection check short-circuits through AndAlso,
    ''' and the web-service call is wrapped in a lambda. The call therefore happens only if and when
    ''' runAction invokes it. The result is False whenever nothing is selected.
    ''' </summary>
    Public Function copyDocumentToClipboard(ByVal MailItem As Outlook.MailItem) As Boolean
        Return selected(MailItem) AndAlso runAction(False, Function() webserviceOutlook.copyDocumentToClipboard(MailItem))
    End Function

    Public Function copyDocumentToClipboard(ByVal MailItem As Outlook.MailItem, ByVal AttachmentItem As Outlook.Attachment) As Boolean
        Return selected(MailItem, AttachmentItem) AndAlso runAction(False, Function() webserviceOutlook.copyDocumentToClipboard(MailItem, AttachmentItem))
    End Function

    Public Function newDocument(ByVal MailItem As Outlook.MailItem) As Boolean
        Return selected(MailItem) AndAlso runAction(False, Function() webserviceOutlook.newDocument(MailItem))
    End Function

    Public Function newDocument(ByVal MailItem As Outlook.MailItem, ByVal AttachmentItem As Outlook.Attachment) As Boolean
        Return selected(MailItem, AttachmentItem) AndAlso runAction(False, Function() webserviceOutlook.newDocument(MailItem, AttachmentItem))
    End Function

    ''' <summary>
    ''' Both newProcessFile overloads pass True as runAction's first argument; every other action in
    ''' this class passes False.
    ''' </summary>
    Public Function newProcessFile(ByVal MailItem As Outlook.MailItem) As Boolean
        Return selected(MailItem) AndAlso runAction(True, Function() webserviceOutlook.createNewProcessWithDocument(MailItem))
    End Function

    Public Function newProcessFile(ByVal MailItem As Outlook.MailItem, ByVal AttachmentItem As Outlook.Attachment) As Boolean
        Return selected(MailItem, AttachmentItem) AndAlso runAction(True, Function() webserviceOutlook.createNewProcessWithDocument(MailItem, AttachmentItem))
    End Function

    Public Function addNewDocumentToProcess(ByVal MailItem As Outlook.MailItem) As Boolean
        ' selectProcess() sits inside the lambda, so it is evaluated only when runAction invokes
        ' the lambda, and only after the selection check has passed.
        Return selected(MailItem) AndAlso runAction(False, Function() webserviceOutlook.newDocumentToProcessFile(MailItem, selectProcess()))
    End Function

    Public Function addNewDocumentToProcess(ByVal MailItem As Outlook.MailItem, ByVal AttachmentItem As Outlook.Attachment) As Boolean
        Return selected(MailItem, AttachmentItem) AndAlso runAction(False, Function() webserviceOutlook.newDocumentToProcessFile(MailItem, AttachmentItem, selectProcess()))
    End Function

    ''' <summary>
    ''' Outlook raises OptionsPagesAdd while it builds its options dialog. Each time, a fresh
    ''' optionPage is added, with SettingsCaption as its tab caption.
    ''' </summary>
    Private Sub objOutlookApplication_OptionsPagesAdd(ByVal Pages As Outlook.PropertyPages) Handles objOutlookApplication.OptionsPagesAdd
        Pages.Add(New optionPage, SettingsCaption)
    End Sub

    ''' <summary>
    ''' The web service is created first and the application stored next; storing the application
    ''' hooks the OptionsPagesAdd handler. The Object argument is converted to Outlook.Application
    ''' on assignment. header is a shared mainModul field, so the last add-in to call init sets the
    ''' title for all message boxes.
    ''' </summary>
    Public Sub init(ByVal application As Object) Implements Connect_Interface.init
        webserviceOutlook = New Webservice_Outlook
        objOutlookApplication = application
        header = getHeader()
    End Sub

    Public Sub initBeforeAction() Implements Connect_Interface.initBeforeAction

    End Sub

    Public Function getAddInName() As String Implements Connect_Interface.getAddInName
        Return addInName
    End Function

    ''' <summary>
    ''' The executing assembly's version in four dotted parts: major.minor.build.revision.
    ''' </summary>
    Public Function getAddInVersion() As String Implements Connect_Interface.getAddInVersion
        Return My.Application.Info.Version.ToString
    End Function

    Public Function getHeader() As String Implements Connect_Interface.getHeader
        Return "DoRIS " & getAddInName() & " " & getAddInVersion()
    End Function
End Class
