' Outlook ribbon and context-menu glue for the DoRIS add-in. Office loads the ribbon XML through
' GetCustomUI and then asks the callbacks here, by their names in that XML, for the label,
' tooltip, state, visibility, image and action of each control. Every callback branches on the
' control ID. onAction passes the chosen mail or attachment to the Connect_Outlook instance
' created in init. Explorer events keep a flag that decides whether the selection comes from the
' explorer or from the open inspector window.
Imports Microsoft.Office.Tools.Ribbon
Imports Office = Microsoft.Office.Core
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop.Outlook
Imports DoRISOfficeAddInMain

''' <summary>
''' ComVisible is required because Office reaches the IRibbonExtensibility implementation and the
''' callback methods through COM.
''' </summary>
<ComVisible(True)>
Public Class Ribbon1
    Implements Office.IRibbonExtensibility

    ''' <summary>
    ''' Holds the IRibbonUI handle that Office hands to Ribbon_Load.
    ''' </summary>
    Private ribbon As Office.IRibbonUI
    ''' <summary>
    ''' Created in init. Every action in onAction goes through it, so init must run before Office
    ''' invokes any control.
    ''' </summary>
    Private Connect As Connect_Outlook
    Private objOLApplication As Outlook.Application
    ''' <summary>
    ''' WithEvents binds the Activate, Deactivate and FolderSwitch handlers at the end of the class
    ''' to the explorer that was active when init ran, and to no later explorer window.
    ''' </summary>
    WithEvents objOLActiveExplorer As Outlook.Explorer
    ''' <summary>
    ''' Starts True, so the explorer selection is read until a Deactivate event arrives. If no
    ''' explorer existed at init, no events arrive and the flag stays True.
    ''' </summary>
    Private isActiveExplorerActive As Boolean = True

    ''' <summary>
    ''' Stores the application and subscribes to the current explorer's events. Then it creates and
    ''' initialises the Connect_Outlook that receives the actions.
    ''' </summary>
    Public Sub init(application As Outlook.Application)

        objOLApplication = application

        objOLActiveExplorer = objOLApplication.ActiveExplorer()


        Connect = New Connect_Outlook
        Connect.init(application)

    End Sub

    ''' <summary>
    ''' Reads the ribbon XML from the embedded resource. The name lookup in GetResourceText ignores
    ''' case, and if no resource matches, Nothing is returned.
    ''' </summary>
    Public Function GetCustomUI(ByVal ribbonID As String) As String Implements Office.IRibbonExtensibility.GetCustomUI
        Return GetResourceText("OutlookAddIn1.Ribbon1.xml")
    End Function

    Public Sub Ribbon_Load(ByVal ribbonUI As Office.IRibbonUI)
        Me.ribbon = ribbonUI
    End Sub


    ''' <summary>
    ''' The three variants of each action (ribbon button, mail context menu, attachment context
    ''' menu) share one resource key. For example, "DorisNewProcessContextMenuAttachments" yields
    ''' the "labeldorisnewprocess" string. The = comparison is case-sensitive under the default
    ''' Option Compare Binary, so the IDs must match the XML exactly, including the mixed
    ''' "DoRIS"/"Doris" spelling. Unknown IDs get an empty label.
    ''' </summary>
    Public Function getLabel(control As Office.IRibbonControl) As String

        If control.Id = "DoRISHome" Then
            Return mainModul.getResourceString("labeldorishome")
        ElseIf control.Id = "DoRISCopyDocumentToClipboard" Then
            Return mainModul.getResourceString("labeldoriscopydocumenttoclipboard")
        ElseIf control.Id = "DoRISCopyDocumentToClipboardContextMenuMailItem" Then
            Return mainModul.getResourceString("labeldoriscopydocumenttoclipboard")
        ElseIf control.Id = "DoRISCopyDocumentToClipboardContextMenuAttachments" Then
            Return mainModul.getResourceString("labeldoriscopydocumenttoclipboard")
        ElseIf control.Id = "DoRISNewDocument" Then
            Return mainModul.getResourceString("labeldorisnewdocument")
        ElseIf control.Id = "DoRISNewDocumentContextMenuMailItem" Then
            Return mainModul.getResourceString("labeldorisnewdocument")
        ElseIf control.Id = "DoRISNewDocumentContextMenuAttachments" Then
            Return mainModul.getResourceString("labeldorisnewdocument")
        ElseIf control.Id = "DorisNewProcess" Then
            Return mainModul.getResourceString("labeldorisnewprocess")
        ElseIf control.Id = "DorisNewProcessContextMenuMailItem" Then
            Return mainModul.getResourceString("labeldorisnewprocess")
        ElseIf control.Id = "DorisNewProcessContextMenuAttachments" Then
            Return mainModul.getResourceString("labeldorisnewprocess")
        ElseIf control.Id = "DorisAddProcess" Then
            Return mainModul.getResourceString("labeldorisaddprocess")
        ElseIf control.Id = "DorisAddProcessContextMenuMailItem" Then
            Return mainModul.getResourceString("labeldorisaddprocess")
        ElseIf control.Id = "DorisAddProcessContextMenuAttachments" Then
            Return mainModul.getResourceString("labeldorisaddprocess")
        ElseIf control.Id = "DoRISSettings" Then
            Return mainModul.getResourceString("labeldorissettings")
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Same ID mapping as getLabel, but with the supertip resource keys. Unmatched IDs return an
    ''' empty string.
    ''' </summary>
    Public Function getSupertip(control As Office.IRibbonControl) As String

        If control.Id = "DoRISHome" Then
            Return mainModul.getResourceString("supertipdorishome")
        ElseIf control.Id = "DoRISCopyDocumentToClipboard" Then
            Return mainModul.getResourceString("supertipdoriscopydocumenttoclipboard")
        ElseIf control.Id = "DoRISCopyDocumentToClipboardContextMenuMailItem" Then
            Return mainModul.getResourceString("supertipdoriscopydocumenttoclipboard")
        ElseIf control.Id = "DoRISCopyDocumentToClipboardContextMenuAttachments" Then
            Return mainModul.getResourceString("supertipdoriscopydocumenttoclipboard")
        ElseIf control.Id = "DoRISNewDocument" Then
            Return mainModul.getResourceString("supertipdorisnewdocument")
        ElseIf control.Id = "DoRISNewDocumentContextMenuMailItem" Then
            Return mainModul.getResourceString("supertipdorisnewdocument")
        ElseIf control.Id = "DoRISNewDocumentContextMenuAttachments" Then
            Return mainModul.getResourceString("supertipdorisnewdocument")
        ElseIf control.Id = "DorisNewProcess" Then
            Return mainModul.getResourceString("supertipdorisnewprocess")
        ElseIf control.Id = "DorisNewProcessContextMenuMailItem" Then
            Return mainModul.getResourceString("supertipdorisnewprocess")
        ElseIf control.Id = "DorisNewProcessContextMenuAttachments" Then
            Return mainModul.getResourceString("supertipdorisnewprocess")
        ElseIf control.Id = "DorisAddProcess" Then
            Return mainModul.getResourceString("supertipdorisaddprocess")
        ElseIf control.Id = "DorisAddProcessContextMenuMailItem" Then
            Return mainModul.getResourceString("supertipdorisaddprocess")
        ElseIf control.Id = "DorisAddProcessContextMenuAttachments" Then
            Return mainModul.getResourceString("supertipdorisaddprocess")
        ElseIf control.Id = "DoRISSettings" Then
            Return mainModul.getResourceString("supertipdorissettings")
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Every listed control is enabled. Only an ID not listed here falls through to the default
    ''' False, so a new control must be added here or it will be greyed out.
    ''' </summary>
    Public Function getEnabled(control As Office.IRibbonControl) As Boolean

        Dim enabled As Boolean = False

        If control.Id = "DoRISHome" Then
            enabled = True
        ElseIf control.Id = "DoRISCopyDocumentToClipboard" Then
            enabled = True
        ElseIf control.Id = "DoRISCopyDocumentToClipboardContextMenuMailItem" Then
            enabled = True
        ElseIf control.Id = "DoRISCopyDocumentToClipboardContextMenuAttachments" Then
            enabled = True
        ElseIf control.Id = "DoRISNewDocument" Then
            enabled = True
        ElseIf control.Id = "DoRISNewDocumentContextMenuMailItem" Then
            enabled = True
        ElseIf control.Id = "DoRISNewDocumentContextMenuAttachments" Then
            enabled = True
        ElseIf control.Id = "DorisNewProcess" Then
            enabled = True
        ElseIf control.Id = "DorisNewProcessContextMenuMailItem" Then
            enabled = True
        ElseIf control.Id = "DorisNewProcessContextMenuAttachments" Then
            enabled = True
        ElseIf control.Id = "DorisAddProcess" Then
            enabled = True
        ElseIf control.Id = "DorisAddProcessContextMenuMailItem" Then
            enabled = True
        ElseIf control.Id = "DorisAddProcessContextMenuAttachments" Then
            enabled = True
        ElseIf control.Id = "DoRISSettings" Then
            enabled = True
        End If

        Return enabled

    End Function

    ''' <summary>
    ''' Document actions follow DoRISSettings.hasDoc and process actions follow DoRISSettings.hasWF.
    ''' Home and Settings are always visible, and unlisted IDs are hidden. For example, with hasDoc
    ''' True and hasWF False, the copy and new-document entries show, while both process entries are
    ''' hidden in all three places.
    ''' </summary>
    Public Function getVisible(control As Office.IRibbonControl) As Boolean

        Dim visible As Boolean = False

        If control.Id = "DoRISHome" Then
            visible = True
        ElseIf control.Id = "DoRISCopyDocumentToClipboard" Then
            visible = DoRISOfficeAddInMain.DoRISSettings.hasDoc
        ElseIf control.Id = "DoRISCopyDocumentToClipboardContextMenuMailItem" Then
            visible = DoRISOfficeAddInMain.DoRISSettings.hasDoc
        ElseIf control.Id = "DoRISCopyDocumentToClipboardContextMenuAttachments" Then
            visible = DoRISOfficeAddInMain.DoRISSettings.hasDoc
        ElseIf control.Id = "DoRISNewDocument" Then
            visible = DoRISOfficeAddInMain.DoRISSettings.hasDoc
        ElseIf control.Id = "DoRISNewDocumentContextMenuMailItem" Then
            visible = DoRISOfficeAddInMain.DoRISSettings.hasDoc
        ElseIf control.Id = "DoRISNewDocumentContextMenuAttachments" Then
            visible = DoRISOfficeAddInMain.DoRISSettings.hasDoc
        ElseIf control.Id = "DorisNewProcess" Then
            visible = DoRISOfficeAddInMain.DoRISSettings.hasWF
        ElseIf control.Id = "DorisNewProcessContextMenuMailItem" Then
            visible = DoRISOfficeAddInMain.DoRISSettings.hasWF
        ElseIf control.Id = "DorisNewProcessContextMenuAttachments" Then
            visible = DoRISOfficeAddInMain.DoRISSettings.hasWF
        ElseIf control.Id = "DorisAddProcess" Then
            visible = DoRISOfficeAddInMain.DoRISSettings.hasWF
        ElseIf control.Id = "DorisAddProcessContextMenuMailItem" Then
            visible = DoRISOfficeAddInMain.DoRISSettings.hasWF
        ElseIf control.Id = "DorisAddProcessContextMenuAttachments" Then
            visible = DoRISOfficeAddInMain.DoRISSettings.hasWF
        ElseIf control.Id = "DoRISSettings" Then
            visible = True
        End If

        Return visible

    End Function

    ''' <summary>
    ''' The image is chosen by the control's Tag from the XML, not by its ID, so controls that share
    ''' a Tag get the same picture.
    ''' </summary>
    Public Function getImage(control As Office.IRibbonControl) As System.Drawing.Image

        Return mainModul.getPicture(control.Tag)

    End Function

    ''' <summary>
    ''' The action of every control. Ribbon buttons act on the mail that getMailItem picks, the
    ''' mail context menu on the explorer's selected mail, and the attachment context menu on that
    ''' mail's selected attachment.
    ''' </summary>
    Public Sub onAction(control As Office.IRibbonControl)

        ' The attachment variants pair the attachment with the mail from getMailItem, not with the
        ' context-menu mail lookup. Any of these selection helpers may return Nothing, and that
        ' value is passed on to Connect unchanged.
        If control.Id = "DoRISHome" Then
            Connect.ShowDoRISHome()
        ElseIf control.Id = "DoRISCopyDocumentToClipboard" Then
            Connect.copyDocumentToClipboard(getMailItem())
        ElseIf control.Id = "DoRISCopyDocumentToClipboardContextMenuMailItem" Then
            Connect.copyDocumentToClipboard(getMailItemContextMenuMailItem())
        ElseIf control.Id = "DoRISCopyDocumentToClipboardContextMenuAttachments" Then
            Connect.copyDocumentToClipboard(getMailItem(), getMailItemContextMenuAttachments())
        ElseIf control.Id = "DoRISNewDocument" Then
            Connect.newDocument(getMailItem())
        ElseIf control.Id = "DoRISNewDocumentContextMenuMailItem" Then
            Connect.newDocument(getMailItemContextMenuMailItem())
        ElseIf control.Id = "DoRISNewDocumentContextMenuAttachments" Then
            Connect.newDocument(getMailItem(), getMailItemContextMenuAttachments())
        ElseIf control.Id = "DorisNewProcess" Then
            Connect.newProcessFile(getMailItem())
        ElseIf control.Id = "DorisNewProcessContextMenuMailItem" Then
            Connect.newProcessFile(getMailItemContextMenuMailItem())
        ElseIf control.Id = "DorisNewProcessContextMenuAttachments" Then
            Connect.newProcessFile(getMailItem(), getMailItemContextMenuAttachments())
        ElseIf control.Id = "DorisAddProcess" Then
            Connect.addNewDocumentToProcess(getMailItem())
        ElseIf control.Id = "DorisAddProcessContextMenuMailItem" Then
            Connect.addNewDocumentToProcess(getMailItemContextMenuMailItem())
        ElseIf control.Id = "DorisAddProcessContextMenuAttachments" Then
            Connect.addNewDocumentToProcess(getMailItem(), getMailItemContextMenuAttachments())
        ElseIf control.Id = "DoRISSettings" Then
            Connect.ShowDoRISSettings()
        End If

    End Sub

    ''' <summary>
    ''' The source depends on isActiveExplorerActive. In explorer mode the current folder must have
    ''' mail as its default item type, and exactly one item must be selected, and that item must be
    ''' a MailItem. Selecting two mails, or one non-mail item such as a meeting request, therefore
    ''' yields Nothing. In inspector mode the item open in the active inspector window is used
    ''' instead.
    ''' </summary>
    Private Function getMailItem() As MailItem

        Dim selectedMailItem As MailItem = Nothing

        Try

            ' True after the explorer was activated or switched folders. False after it lost
            ' focus, for example to an opened mail window.
            If isActiveExplorerActive Then

                Dim objOLexplorer As Outlook.Explorer
                objOLexplorer = objOLApplication.ActiveExplorer()

                Dim objOLfolder As Outlook.MAPIFolder = Nothing

                If Not objOLexplorer Is Nothing Then

                    objOLfolder = objOLexplorer.CurrentFolder

                    If Not objOLfolder Is Nothing Then

                        If objOLfolder.DefaultItemType = OlItemType.olMailItem AndAlso Not objOLexplorer.Selection Is Nothing Then

                            ' Outlook collections are 1-based, so Item(1) is the only entry when
                            ' Count is 1.
                            If objOLexplorer.Selection.Count = 1 Then

                                If TypeOf (objOLexplorer.Selection.Item(1)) Is MailItem Then

                                    selectedMailItem = objOLexplorer.Selection.Item(1)

                                End If

                            End If

                        End If

                    End If

                End If

            Else

                If Not objOLApplication.ActiveInspector Is Nothing Then

                    If TypeOf (objOLApplication.ActiveInspector.CurrentItem) Is MailItem Then

                        selectedMailItem = objOLApplication.ActiveInspector.CurrentItem

                    End If

                End If

            End If

        Catch ex As Exception

        End Try

        Return selectedMailItem

    End Function

    ''' <summary>
    ''' Reads only the explorer selection and ignores isActiveExplorerActive. It uses the same
    ''' folder and single-mail checks as getMailItem's explorer branch.
    ''' </summary>
    Private Function getMailItemContextMenuMailItem() As MailItem

        Dim selectedMailItem As MailItem = Nothing

        Try

            Dim objOLexplorer As Outlook.Explorer
            objOLexplorer = objOLApplication.ActiveExplorer()

            Dim objOLfolder As Outlook.MAPIFolder = Nothing

            If Not objOLexplorer Is Nothing Then

                objOLfolder = objOLexplorer.CurrentFolder

                If Not objOLfolder Is Nothing Then

                    If objOLfolder.DefaultItemType = OlItemType.olMailItem AndAlso Not objOLexplorer.Selection Is Nothing Then

                        If objOLexplorer.Selection.Count = 1 Then

                            If TypeOf (objOLexplorer.Selection.Item(1)) Is MailItem Then

                                selectedMailItem = objOLexplorer.Selection.Item(1)

                            End If

                        End If

                    End If

                End If

            End If

        Catch ex As Exception

        End Try

        Return selectedMailItem

    End Function

    ''' <summary>
    ''' Returns the one selected attachment, or Nothing when none or several are selected. The
    ''' explorer branch reads the explorer's AttachmentSelection, and the folder must still default
    ''' to mail items. The inspector branch reads the active inspector's AttachmentSelection, but
    ''' only when that inspector shows a MailItem.
    ''' </summary>
    Private Function getMailItemContextMenuAttachments() As Attachment

        Dim selectedAttachment As Attachment = Nothing

        Try

            If isActiveExplorerActive Then

                Dim objOLexplorer As Outlook.Explorer
                objOLexplorer = objOLApplication.ActiveExplorer()

                Dim objOLfolder As Outlook.MAPIFolder = Nothing

                If Not objOLexplorer Is Nothing Then

                    objOLfolder = objOLexplorer.CurrentFolder

                    If Not objOLfolder Is Nothing Then

                        If objOLfolder.DefaultItemType = OlItemType.olMailItem Then

                            If Not objOLexplorer.AttachmentSelection Is Nothing Then

                                If objOLexplorer.AttachmentSelection.Count = 1 Then

                                    If TypeOf (objOLexplorer.AttachmentSelection.Item(1)) Is Attachment Then

                                        selectedAttachment = objOLexplorer.AttachmentSelection.Item(1)

                                    End If

                                End If

                            End If

                        End If

                    End If

                End If

            Else

                Dim objOLInspector As Outlook.Inspector

                objOLInspector = Nothing

                If Not objOLApplication.ActiveInspector Is Nothing Then

                    If TypeOf (objOLApplication.ActiveInspector.CurrentItem) Is MailItem Then

                        ' ActiveInspector is read again here, so the inner Nothing check guards
                        ' against it changing after the outer check.
                        objOLInspector = objOLApplication.ActiveInspector

                        If Not objOLInspector Is Nothing Then

                            If Not objOLInspector.AttachmentSelection Is Nothing Then

                                If objOLInspector.AttachmentSelection.Count = 1 Then

                                    If TypeOf (objOLInspector.AttachmentSelection.Item(1)) Is Attachment Then

                                        selectedAttachment = objOLInspector.AttachmentSelection.Item(1)

                                    End If

                                End If

                            End If

                        End If

                    End If

                End If

            End If


        Catch ex As Exception

        End Try

        Return selectedAttachment

    End Function

    ''' <summary>
    ''' Compares each embedded resource name with OrdinalIgnoreCase and reads the first match to the
    ''' end as text. The Using block disposes the reader and its stream after the text is returned.
    ''' </summary>
    Private Shared Function GetResourceText(resourceName As String) As String
        Dim asm As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
        Dim resourceNames() As String = asm.GetManifestResourceNames()
        For i As Integer = 0 To resourceNames.Length - 1
            If String.Compare(resourceName, resourceNames(i), StringComparison.OrdinalIgnoreCase) = 0 Then
                Using resourceReader As IO.StreamReader = New IO.StreamReader(asm.GetManifestResourceStream(resourceNames(i)))
                    If resourceReader IsNot Nothing Then
                        Return resourceReader.ReadToEnd()
                    End If
                End Using
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' When the tracked explorer gets focus, later selections are read from it again.
    ''' </summary>
    Private Sub objOLActiveExplorer_Activate() Handles objOLActiveExplorer.Activate
        isActiveExplorerActive = True
    End Sub

    ''' <summary>
    ''' Losing focus, typically to an inspector window, makes getMailItem and
    ''' getMailItemContextMenuAttachments read from ActiveInspector instead.
    ''' </summary>
    Private Sub objOLActiveExplorer_Deactivate() Handles objOLActiveExplorer.Deactivate
        isActiveExplorerActive = False
    End Sub

    ''' <summary>
    ''' Changing folders also marks the explorer as the source.
    ''' </summary>
    Private Sub objOLActiveExplorer_FolderSwitch() Handles objOLActiveExplorer.FolderSwitch
        isActiveExplorerActive = True
    End Sub
End Class
