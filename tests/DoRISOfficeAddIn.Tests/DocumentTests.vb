Imports Xunit
Imports Res = DoRISOfficeAddInMain.My.Resources.Resource1
Imports DoRISOfficeAddInMain
Imports Microsoft.Office.Interop

''' <summary>What the Excel, Word and PowerPoint add-ins do through the library, for each of them.</summary>
<Collection("server")>
Public Class DocumentTests
    ''' <summary>
    ''' xUnit builds one ServerFixture for the whole "server" collection and hands it to every class
    ''' in it, so all these tests and the Outlook tests share one archive server and its records.
    ''' </summary>
    Private ReadOnly archive As ServerFixture

    Public Sub New(archive As ServerFixture)
        Me.archive = archive
    End Sub

    ''' <summary>A saved document of that kind, a file in a folder of its own.</summary>
    Private Shared Function Open(kind As String, name As String, content As Byte()) As Object
        ' Each document gets its own folder named by a fresh GUID, so tests can reuse a file name
        ' such as "Quartal 4.dat" without clashing, and the name stays exactly as given for the
        ' clipboard checks.
        Dim file As String = IO.Path.Combine(IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid.ToString("N"))).FullName, name)
        IO.File.WriteAllBytes(file, content)
        Return OpenAs(kind, file)
    End Function

    ''' <summary>
    ''' Builds a document object for a path or bare name without writing any file, which is how the
    ''' tests get documents that were never saved; any kind other than "excel" or "word" falls to
    ''' PowerPoint.
    ''' </summary>
    Private Shared Function OpenAs(kind As String, fullName As String) As Object
        Select Case kind
            Case "excel" : Return New Excel.Workbook(fullName)
            Case "word" : Return New Word.Document(fullName)
            Case Else : Return New PowerPoint.Presentation(fullName)
        End Select
    End Function

    ''' <summary>Calls that method of the library's class the Connect_* class of that kind hands the document to.</summary>
    Private Shared Function Run(kind As String, method As String, ParamArray args() As Object) As Boolean
        ' Picks the Webservice_* class that matches the kind; as in OpenAs, every kind other than
        ' "excel" or "word" is treated as PowerPoint.
        Dim service As Object
        Select Case kind
            Case "excel" : service = New Webservice_Excel
            Case "word" : service = New Webservice_Word
            Case Else : service = New Webservice_PowerPoint
        End Select
        ' The binding flags find only non-public instance methods, and args become the method's
        ' parameters in order. CBool turns a Nothing result into False, so a method that returns
        ' nothing reads as failure.
        Return CBool(service.GetType.GetMethod(method, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(service, args))
    End Function

    <Theory, InlineData("excel"), InlineData("word"), InlineData("powerpoint")>
    Public Sub CopiesTheDocumentToTheClipboardSavedFirst(kind As String)
        ' Writes three bytes, so the first clipboard entry must carry this name and "AQID", the
        ' Base64 form of 1, 2, 3.
        Dim document = Open(kind, "Quartal 4.dat", {1, 2, 3})
        Using dialogs As New Dialogs
            Run(kind, "copyDocumentToClipboard", document)
            Assert.Equal({"Quartal 4.dat", "AQID"}, {Clip.Entry().Name, Convert.ToBase64String(Clip.Entry().Data)})
            document.Content = New Byte() {4, 5}
            document.Saved = False
            Run(kind, "copyDocumentToClipboard", document)
            Assert.Equal({"Quartal 4.dat", "BAU="}, {Clip.Entry().Name, Convert.ToBase64String(Clip.Entry().Data)})
            Assert.Empty(dialogs.Messages)
            Assert.Equal({CByte(4), CByte(5)}, IO.File.ReadAllBytes(document.FullName))
            document.Content = New Byte() {6}
            document.Saved = False
            ' The open handle shares the file for reading only, so saving the dirty content fails;
            ' inside it the copy is expected to show the not-saved message rather than throw.
            Using IO.File.Open(document.FullName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
                Run(kind, "copyDocumentToClipboard", document)
            End Using
            Assert.Equal({Res.msgfilenotsaved}, dialogs.Messages)
        End Using
    End Sub

    <Theory, InlineData("excel"), InlineData("word"), InlineData("powerpoint")>
    Public Sub RefusesNoDocumentAnUnsavedOneAndOneFromTheWeb(kind As String)
        Clipboard.SetText("vorher")
        Using dialogs As New Dialogs
            ' Wrapping Nothing in an array passes one null argument; a bare Nothing would become
            ' the ParamArray itself, and Invoke would receive no arguments.
            Run(kind, "copyDocumentToClipboard", New Object() {Nothing})
            ' A bare name with no folder stands for a document that was never saved.
            Run(kind, "newDocument", OpenAs(kind, "Mappe1"))
            ' A document whose full name is a web address is refused with the same not-saved
            ' message as an unsaved one.
            Run(kind, "createNewProcessWithDocument", OpenAs(kind, "http://intranet/ablage/Plan.dat"))
            Assert.Equal({Res.msgfileisnothing, Res.msgfilenotsaved, Res.msgfilenotsaved}, dialogs.Messages)
        End Using
        Assert.Equal("vorher", Clipboard.GetText())
    End Sub

    <Theory, InlineData("excel"), InlineData("word"), InlineData("powerpoint")>
    Public Sub NewDocumentReachesTheServer(kind As String)
        ' SignIn fills the settings store and loads the user data from the fixture's server, which
        ' every call that reaches the archive needs.
        archive.SignIn()
        Dim title As String = "Bericht " & Guid.NewGuid.ToString
        Using dialogs As New Dialogs
            Assert.True(Run(kind, "newDocument", Open(kind, title & ".dat", {7, 8, 9})))
            Assert.Empty(dialogs.Messages)
        End Using
        Dim stored = archive.Records("DD", "DOKINH=" & title, "URHEBNAM", "FREIANID", "FREIDNAM", "ACCESS").Single
        Assert.Equal({"Hans Müller", "mueller", "Hans Müller", "mueller"}, stored.Values)
        ' The archive must hold exactly the bytes written to the document's file.
        Assert.Equal({CByte(7), CByte(8), CByte(9)}, archive.StoredFile("DD", title))
    End Sub

    <Theory, InlineData("excel"), InlineData("word"), InlineData("powerpoint")>
    Public Sub NewProcessFileHoldsTheDocument(kind As String)
        archive.SignIn()
        Dim title As String = "Planung " & Guid.NewGuid.ToString
        Using dialogs As New Dialogs
            Assert.True(Run(kind, "createNewProcessWithDocument", Open(kind, title & ".dat", {1})))
            Assert.Empty(dialogs.Messages)
        End Using
        ' The process record is found by its AKTEINH, which is expected to be the document's
        ' title.
        Dim process = archive.Records("DV", "AKTEINH=" & title, "VUSERID", "VUSTATUS", "ERFAM", "GUID", "FREIDID").Single
        ' ERFAM is expected to be today's date in dd.MM.yyyy.
        Assert.Equal({"U1", "AK", Now.ToString("dd.MM.yyyy")}, {process("VUSERID"), process("VUSTATUS"), process("ERFAM")})
        ' The document is tied to the process by the same GUID, and its FREIDID must equal the
        ' process's.
        Dim document = archive.Records("DD", "GUID=" & process("GUID"), "DOKINH", "FREIDID", "FREIDNAM").Single
        Assert.Equal({title, process("FREIDID"), "Vorgang"}, document.Values)
    End Sub

    <Theory, InlineData("excel"), InlineData("word"), InlineData("powerpoint")>
    Public Sub DocumentJoinsTheProcessFileChosenInTheFindDialog(kind As String)
        archive.SignIn()
        Dim title As String = "Projekt " & Guid.NewGuid.ToString
        Assert.True(Run(kind, "createNewProcessWithDocument", Open(kind, title & ".dat", {1})))
        Dim process = archive.Records("DV", "AKTEINH=" & title, "GUID", "AZ").Single
        ' While the find form is open, Choose selects the row whose AKTEINH is this title and
        ' clicks OK.
        Using dialogs As New Dialogs(FindDialog.Choose(title))
            ' selectProcess runs before Run, because arguments are evaluated first; the watcher
            ' answers its find form, and the chosen process becomes the method's second argument.
            Assert.True(Run(kind, "newDocumentToProcessFile", Open(kind, "Nachtrag.dat", {2}), New Connect().selectProcess()))
            Assert.Empty(dialogs.Messages)
        End Using
        Dim document = archive.Records("DD", "GUID=" & process("GUID"), "DOKINH", "AZ", "AKTEINH", "URHEBNAM").Last
        ' The new record's title is the file name without its extension.
        Assert.Equal({"Nachtrag", process("AZ"), title, "Hans Müller"}, document.Values)
    End Sub

    <Theory, InlineData("excel"), InlineData("word"), InlineData("powerpoint")>
    Public Sub ServerErrorIsShownWithTheConnectionMessage(kind As String)
        archive.SignIn()
        ' The address points to a port where nothing listens, so any request fails with a refused
        ' connection.
        DoRISSettings.Url = "http://localhost:1/webclient"
        Using dialogs As New Dialogs
            Assert.False(Run(kind, "newDocument", Open(kind, "Brief.dat", {1})))
            Dim message As String = dialogs.Messages.Single
            Assert.StartsWith(Res.msgcheckconnection & vbNewLine & vbNewLine & Res.msgcheckconnectionerror & vbNewLine, message)
            Assert.Contains("refused", message)
        End Using
    End Sub

    <Theory, InlineData("excel"), InlineData("word"), InlineData("powerpoint")>
    Public Sub ActionsFromTheAddInEndAtTheLicence(kind As String)
        ' These settings are written straight into the store without signing in; with them every
        ' action is expected to stop at the licence check.
        Store.Reset("UserName", "mueller", "URL", "http://localhost:1/webclient", "Licence", "ABC-123", "fetchMyUserData", "ok", "DocumentTypeDV", "DV")
        ' Only the path is kept, because RunDocument opens its own document from it, as the host's
        ' command line does.
        Dim file As String = Open(kind, "Angebot.dat", {1}).FullName
        Using dialogs As New Dialogs
            For Each action In {"copyDocumentToClipboard", "newDocument", "newProcessFile", "addNewDocumentToProcess"}
                OfficeHost.Host.RunDocument(kind, file, action)
            Next
            ' Four actions must yield four messages, each one the invalid-licence text.
            Assert.Equal(Enumerable.Repeat(Res.msgplausiinvalidlicence, 4), dialogs.Messages)
        End Using
    End Sub
End Class
