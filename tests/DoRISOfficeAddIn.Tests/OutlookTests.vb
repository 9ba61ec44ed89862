Imports Xunit
Imports Res = DoRISOfficeAddInMain.My.Resources.Resource1
Imports DoRISOfficeAddInMain
Imports Outlook = Microsoft.Office.Interop.Outlook

<Collection("server")>
Public Class OutlookTests
    ''' <summary>
    ''' This is the same server fixture the document tests use, through the "server" collection.
    ''' </summary>
    Private ReadOnly archive As ServerFixture
    ''' <summary>
    ''' The sample mails are found by going five folders up from the test binaries, so this depends
    ''' on how the build output folder sits in the repository.
    ''' </summary>
    Private Shared ReadOnly samples As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/OfficeHost/samples"))

    Public Sub New(archive As ServerFixture)
        Me.archive = archive
    End Sub

    ''' <summary>
    ''' The host's ReadMail parses the headers and loads each named attachment from the same folder,
    ''' so the sample attachments come with the mail.
    ''' </summary>
    Private Shared Function Mail(name As String) As Outlook.MailItem
        Return OfficeHost.Host.ReadMail(IO.Path.Combine(samples, name))
    End Function

    ''' <summary>
    ''' The control carries only an Id; Tag stays Nothing, so actions are chosen by Id alone.
    ''' </summary>
    Private Shared Function Control(id As String) As Microsoft.Office.Core.IRibbonControl
        Return New RibbonControl(id)
    End Function

    ''' <summary>
    ''' The host's RibbonControl is private to its module and needs an XML element, so the tests
    ''' keep their own.
    ''' </summary>
    Private Class RibbonControl
        Implements Microsoft.Office.Core.IRibbonControl
        Public Sub New(id As String)
            Me.Id = id
        End Sub
        Public ReadOnly Property Id As String Implements Microsoft.Office.Core.IRibbonControl.Id
        Public ReadOnly Property Tag As String Implements Microsoft.Office.Core.IRibbonControl.Tag
    End Class

    ''' <summary>Runs the Outlook host as its users start it, with extra places on PATH.</summary>
    Private Shared Function RunHost(path As String, ParamArray args() As String) As String
        ' Runs OfficeHost.exe under mono in outlook mode on the samples folder; the paths are
        ' quoted so spaces survive, while args are joined unquoted.
        Dim start As New ProcessStartInfo("mono", """" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "OfficeHost.exe") & """ outlook """ & samples & """ " & String.Join(" ", args)) With {
            .UseShellExecute = False, .RedirectStandardOutput = True}
        ' The given folder goes ahead of the inherited PATH, so programs placed there are found
        ' before the system's.
        start.EnvironmentVariables("PATH") = path & ":" & Environment.GetEnvironmentVariable("PATH")
        Using host As Process = Process.Start(start)
            ' Reading all output before waiting keeps the child from blocking on a full pipe; the
            ' wait is then capped at 60 seconds.
            Dim output As String = host.StandardOutput.ReadToEnd()
            Assert.True(host.WaitForExit(60000))
            Assert.Equal(0, host.ExitCode)
            Return output
        End Using
    End Function

    <Fact>
    Public Sub RibbonShowsEveryControlWithItsValues()
        ' The store is emptied apart from an empty DocumentTypeDV, so the process controls should
        ' report themselves hidden.
        Store.Reset("DocumentTypeDV", "")
        ' With no further arguments no mail is selected and no id matches, so the host only prints
        ' one line per control.
        Dim withoutProcesses As String() = RunHost("").Split({vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries)
        Store.Reset("DocumentTypeDV", "DV")
        Dim withProcesses As String() = RunHost("").Split({vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries)

        ' The ribbon is expected to have 14 controls that have an onAction; the first and last
        ' lines pin the exact label, supertip, state and image size.
        Assert.Equal(14, withProcesses.Length)
        Assert.Equal("DoRISHome: label=Startseite | supertip=Hier bekommen Sie Informationen zu DoRIS.com | enabled=True | visible=True | image=16x16", withProcesses(0))
        Assert.Equal("DorisAddProcessContextMenuAttachments: label=Anlage zum Prozess hinzufügen | supertip=Wählen Sie zunächst einen Prozess aus, um ein neues Dokument zum Prozess hinzufügen. | enabled=True | visible=True | image=16x16", withProcesses(13))
        Assert.All(withProcesses, Sub(line) Assert.Contains("| visible=True |", line))
        ' Without DocumentTypeDV, exactly these six process controls are hidden, in ribbon order.
        Assert.Equal({"DorisNewProcess", "DorisAddProcess", "DorisNewProcessContextMenuMailItem", "DorisAddProcessContextMenuMailItem", "DorisNewProcessContextMenuAttachments", "DorisAddProcessContextMenuAttachments"},
                     withoutProcesses.Where(Function(l) l.Contains("| visible=False |")).Select(Function(l) l.Split(":"c)(0)))
    End Sub

    <Fact>
    Public Sub HomeFromTheHostOpensTheStoredUrl()
        ' Browser puts a script named xdg-open first on PATH, so the home action's URL is written
        ' to a file that Opened waits for.
        Dim browser As New Browser
        Store.Reset("UserName", "mueller", "URL", "http://archiv.example/webclient")
        RunHost(browser.Folder, "DoRISHome")
        Assert.Equal("http://archiv.example/webclient", browser.Opened())
    End Sub

    ''' <summary>An Outlook whose explorer shows selection in a folder of folderType, and whose inspector shows inspected.</summary>
    Private Shared Function OutlookShowing(folderType As Outlook.OlItemType, selection() As Object, Optional attachments() As Outlook.Attachment = Nothing, Optional inspected As Object = Nothing) As Outlook.Application
        ' The explorer and the inspector share one attachment list, an empty one when none is
        ' given, and there is an inspector only when a mail is being inspected.
        Return New Outlook.Application With {
            .Explorer = New Outlook.Explorer With {.CurrentFolder = New Outlook.MAPIFolder With {.DefaultItemType = folderType},
                                                   .Selection = New Outlook.Selection(selection),
                                                   .AttachmentSelection = New Outlook.AttachmentSelection(If(attachments, {}))},
            .Inspector = If(inspected Is Nothing, Nothing, New Outlook.Inspector With {.CurrentItem = inspected, .AttachmentSelection = New Outlook.AttachmentSelection(If(attachments, {}))})}
    End Function

    ''' <summary>The messages onAction of control id shows in that Outlook.</summary>
    Private Shared Function Act(app As Outlook.Application, id As String, Optional before As Action = Nothing) As String()
        ' The ribbon is built and initialised directly on the given Outlook, without the host or
        ' the add-in's startup.
        Dim ribbon As New OutlookAddIn1.Ribbon1
        ribbon.init(app)
        ' before runs after init, so explorer events it raises act on the Outlook the ribbon
        ' already holds; Messages is read before Dialogs stops its watcher.
        before?.Invoke()
        Using dialogs As New Dialogs
            ribbon.onAction(Control(id))
            Return dialogs.Messages
        End Using
    End Function

    <Fact>
    Public Sub RibbonTakesTheSingleSelectedMailOfAMailFolderOrTheInspector()
        ' With these settings an action that gets past the selection checks ends at the licence
        ' check, so the licence message marks a selection that was accepted.
        Store.Reset("UserName", "mueller", "URL", "http://localhost:1/webclient", "Licence", "ABC-123", "fetchMyUserData", "ok")
        Dim angebot = Mail("angebot.eml")
        Dim rueckfrage = Mail("rueckfrage.eml")
        Dim licence() As String = {Res.msgplausiinvalidlicence}
        Dim notSelected() As String = {Res.msgemailnotselected}

        Assert.Equal(licence, Act(OutlookShowing(Outlook.OlItemType.olMailItem, {angebot}), "DoRISCopyDocumentToClipboard"))
        ' Two selected mails, a non-mail folder and a selected item that is not a mail must each
        ' be refused as no mail selected.
        Assert.Equal(notSelected, Act(OutlookShowing(Outlook.OlItemType.olMailItem, {angebot, rueckfrage}), "DoRISNewDocument"))
        Assert.Equal(notSelected, Act(OutlookShowing(Outlook.OlItemType.olAppointmentItem, {angebot}), "DorisNewProcess"))
        Assert.Equal(notSelected, Act(OutlookShowing(Outlook.OlItemType.olMailItem, {"kein Mail"}), "DorisAddProcess"))

        Dim inspecting = OutlookShowing(Outlook.OlItemType.olMailItem, {}, inspected:=rueckfrage)
        ' The explorer's empty selection counts while the explorer is active, even though the
        ' inspector shows a mail.
        Assert.Equal(notSelected, Act(inspecting, "DoRISNewDocument"))
        ' After the explorer deactivates, the inspector's mail is taken and the action reaches the
        ' licence check.
        Assert.Equal(licence, Act(inspecting, "DoRISNewDocument", AddressOf inspecting.Explorer.RaiseDeactivate))
        ' The mail item context-menu action is still refused after deactivation.
        Assert.Equal(notSelected, Act(inspecting, "DoRISNewDocumentContextMenuMailItem", AddressOf inspecting.Explorer.RaiseDeactivate))
        ' A folder switch after deactivation brings the empty explorer selection back.
        Assert.Equal(notSelected, Act(inspecting, "DoRISNewDocument", Sub()
                                                                          inspecting.Explorer.RaiseDeactivate()
                                                                          inspecting.Explorer.RaiseFolderSwitch()
                                                                      End Sub))
    End Sub

    <Fact>
    Public Sub AttachmentActionsNeedAMailAndOneOfItsAttachments()
        Store.Reset("UserName", "mueller", "URL", "http://localhost:1/webclient", "Licence", "ABC-123", "fetchMyUserData", "ok")
        Dim angebot = Mail("angebot.eml")
        Dim preisliste = angebot.Attachments(0)
        ' One mail with one selected attachment passes to the licence check.
        Assert.Equal({Res.msgplausiinvalidlicence}, Act(OutlookShowing(Outlook.OlItemType.olMailItem, {angebot}, {preisliste}), "DorisNewProcessContextMenuAttachments"))
        Assert.Equal({Res.msgattachmentnotselected}, Act(OutlookShowing(Outlook.OlItemType.olMailItem, {angebot}), "DoRISCopyDocumentToClipboardContextMenuAttachments"))
        ' The same attachment selected twice counts as two, so it is refused as no single
        ' attachment.
        Assert.Equal({Res.msgattachmentnotselected}, Act(OutlookShowing(Outlook.OlItemType.olMailItem, {angebot}, {preisliste, preisliste}), "DoRISNewDocumentContextMenuAttachments"))
        ' An attachment with no mail is refused with the mail message, not the attachment one.
        Assert.Equal({Res.msgemailnotselected}, Act(OutlookShowing(Outlook.OlItemType.olMailItem, {}, {preisliste}), "DorisAddProcessContextMenuAttachments"))
        Dim inspecting = OutlookShowing(Outlook.OlItemType.olMailItem, {}, {preisliste}, angebot)
        Assert.Equal({Res.msgplausiinvalidlicence}, Act(inspecting, "DoRISNewDocumentContextMenuAttachments", AddressOf inspecting.Explorer.RaiseDeactivate))
    End Sub

    <Fact>
    Public Sub MailAndAttachmentGoToTheClipboard()
        Dim angebot = Mail("angebot.eml")
        Dim service As New Webservice_Outlook
        Dim tempFiles = Function() IO.Directory.GetFiles(IO.Path.GetTempPath(), "*.tmp")
        Dim before() As String = tempFiles()
        Using dialogs As New Dialogs
            service.copyDocumentToClipboard(angebot)
            Dim entry = Clip.Entry()
            ' The mail's entry is named after its subject with ".msg", and its data is the mail as
            ' text, starting with its headers and a blank line.
            Assert.Equal("Angebot Büromöbel 2027.msg", entry.Name)
            Assert.StartsWith("Subject: Angebot Büromöbel 2027" & vbCrLf & "From: Jana Becker" & vbCrLf & "Date: 2026-12-14 09:30" & vbCrLf & vbCrLf & "Guten Tag,", Text.Encoding.UTF8.GetString(entry.Data))

            ' Passing an attachment copies that attachment's own name and bytes instead of the
            ' mail.
            service.copyDocumentToClipboard(angebot, angebot.Attachments(0))
            entry = Clip.Entry()
            Assert.Equal("preisliste.csv", entry.Name)
            Assert.Equal(IO.File.ReadAllBytes(IO.Path.Combine(samples, "preisliste.csv")), entry.Data)
            Assert.Empty(dialogs.Messages)
        End Using
        Assert.Empty(tempFiles().Except(before))
    End Sub

    <Fact>
    Public Sub NewDocumentFromAMailOrAnAttachment()
        archive.SignIn()
        Dim angebot = Mail("angebot.eml")
        ' A GUID subject makes the record unique on the shared server.
        angebot.Subject = "Angebot " & Guid.NewGuid.ToString
        ' The sample already has one attachment, so this one becomes Attachments(1).
        angebot.Attachments.Add(New Outlook.Attachment("Lieferschein " & Guid.NewGuid.ToString & ".pdf", {37, 80, 68, 70}))
        Dim blank = Mail("rueckfrage.eml")
        blank.Subject = " "
        Dim service As New Webservice_Outlook
        Using dialogs As New Dialogs
            Assert.True(service.newDocument(angebot))
            Assert.True(service.newDocument(angebot, angebot.Attachments(1)))
            Assert.True(service.newDocument(blank))
            Assert.Empty(dialogs.Messages)
        End Using
        Dim fields() As String = {"URHEBNAM", "URHEBAM", "FREIANID", "FREIANNA", "ACCESS"}
        Dim stored = archive.Records("DD", "DOKINH=" & angebot.Subject, fields).Single
        ' The author and date fields come from the mail's sender and received time, and the
        ' release and access fields come from the signed-in user.
        Assert.Equal({"Jana Becker", "14.12.2026", "mueller", "Hans Müller", "mueller"}, fields.Select(Function(f) stored(f)))
        ' The attachment's title is its file name without the extension.
        Dim title As String = IO.Path.GetFileNameWithoutExtension(angebot.Attachments(1).FileName)
        Dim attachment = archive.Records("DD", "DOKINH=" & title, fields).Single
        Assert.Equal({"Jana Becker", "14.12.2026", "mueller", "Hans Müller", "mueller"}, fields.Select(Function(f) attachment(f)))
        Assert.Equal({CByte(37), CByte(80), CByte(68), CByte(70)}, archive.StoredFile("DD", title))
        Assert.StartsWith("Subject: Angebot ", Text.Encoding.UTF8.GetString(archive.StoredFile("DD", angebot.Subject)))
        Assert.Contains("Tobias Wolf", archive.Records("DD", "DOKINH=(leer)", "URHEBNAM").Select(Function(r) r("URHEBNAM")))
    End Sub

    <Fact>
    Public Sub NewProcessFileWithAMailOrAnAttachment()
        archive.SignIn()
        Dim angebot = Mail("angebot.eml")
        angebot.Subject = "Vorgang " & Guid.NewGuid.ToString
        Dim service As New Webservice_Outlook
        Using dialogs As New Dialogs
            Assert.True(service.createNewProcessWithDocument(angebot))
            Assert.True(service.createNewProcessWithDocument(angebot, angebot.Attachments(0)))
            Assert.Empty(dialogs.Messages)
        End Using
        ' Both processes share the mail's subject as AKTEINH, even the one made from the
        ' attachment.
        Dim processes = archive.Records("DV", "AKTEINH=" & angebot.Subject, "VUSERID", "VUSTATUS", "URHEBNAM", "URHEBAM", "GUID", "FREIDID")
        Assert.Equal(2, processes.Count)
        For Each process In processes
            Assert.Equal({"U1", "AK", "mueller", "14.12.2026"}, {process("VUSERID"), process("VUSTATUS"), process("URHEBNAM"), process("URHEBAM")})
            Dim document = archive.Records("DD", "GUID=" & process("GUID"), "DOKINH", "URHEBNAM", "FREIDID").Single
            Assert.Equal({"Jana Becker", process("FREIDID")}, {document("URHEBNAM"), document("FREIDID")})
        Next
        ' The document titles are the subject and then the attachment's name without extension, in
        ' the order the records are returned.
        Assert.Equal({angebot.Subject, "preisliste"}, processes.Select(Function(p) archive.Records("DD", "GUID=" & p("GUID"), "DOKINH").Single()("DOKINH")))
    End Sub

    <Fact>
    Public Sub MailJoinsTheProcessFileChosenInTheFindDialog()
        archive.SignIn()
        Dim angebot = Mail("angebot.eml")
        angebot.Subject = "Vorgang " & Guid.NewGuid.ToString
        Dim service As New Webservice_Outlook
        Assert.True(service.createNewProcessWithDocument(angebot))
        Dim process = archive.Records("DV", "AKTEINH=" & angebot.Subject, "GUID", "AZ").Single
        Dim rueckfrage = Mail("rueckfrage.eml")
        Using dialogs As New Dialogs(FindDialog.Choose(angebot.Subject))
            ' The find form opened by selectProcess is answered by Choose, and the mail joins the
            ' process chosen there.
            Assert.True(service.newDocumentToProcessFile(rueckfrage, New Connect().selectProcess()))
            Assert.Empty(dialogs.Messages)
        End Using
        Dim document = archive.Records("DD", "GUID=" & process("GUID"), "DOKINH", "AZ", "AKTEINH").Last
        Assert.Equal({"Rückfrage zu Ihrem Antrag", process("AZ"), angebot.Subject}, {document("DOKINH"), document("AZ"), document("AKTEINH")})
    End Sub

    <Fact>
    Public Sub OptionsPageJoinsOutlooksOptionsDialog()
        Store.Reset("UserName", "mueller", "Password", crypt.RndCrypt("mueller1", "DoRIS/MIRES"), "URL", "http://localhost:1/webclient", "Licence", "ABC-123")
        Dim app As New Outlook.Application
        Dim connect As New Connect_Outlook
        ' init has to come before the event is raised, so the add-in can add its page to the
        ' collection.
        connect.init(app)
        Dim pages As New Outlook.PropertyPages
        app.RaiseOptionsPagesAdd(pages)
        Assert.Equal({"DoRIS Add-In Settings"}, pages.Titles)
        Dim page As optionPage = Assert.IsType(Of optionPage)(pages.Pages.Single)
        ' The handler runs on the form's thread after it is shown: it applies the page, which
        ' opens the message box the watcher records, and then closes the form so ShowDialog
        ' returns.
        Using form As New Form, dialogs As New Dialogs(Function(f)
                                                             f.BeginInvoke(Sub()
                                                                               CType(page, Outlook.PropertyPage).Apply()
                                                                               f.Close()
                                                                           End Sub)
                                                             Return True
                                                         End Function)
            form.Controls.Add(page)
            form.ShowDialog()
            ' The page's user name box is filled from the store.
            Assert.Equal("mueller", Dialogs.Find(Of TextBox)(page, "txtUsername").Text)
            Assert.Equal({"Lizenz ungültig!"}, dialogs.Messages)
        End Using
    End Sub
End Class
