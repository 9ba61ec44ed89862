Imports Xunit
Imports Res = DoRISOfficeAddInMain.My.Resources.Resource1
Imports DoRISOfficeAddInMain

<Collection("server")>
Public Class ServerCallTests
    ''' <summary>
    ''' Shared fixture of the "server" collection. Its SignIn changes what DoRISSettings holds, and
    ''' each later service() call builds on that.
    ''' </summary>
    Private ReadOnly archive As ServerFixture

    Public Sub New(archive As ServerFixture)
        Me.archive = archive
    End Sub

    ''' <summary>
    ''' Builds a new WebService from whatever user, decoded password and URL DoRISSettings holds at
    ''' the moment of the call, so a service made after a SignIn acts as the newly signed-in user.
    ''' </summary>
    Private Function service() As WebService
        Dim ws As New WebService
        ws.setUser(DoRISSettings.UserName)
        ws.setPass(DoRISSettings.DecPwd)
        ws.RootURL = DoRISSettings.Url
        Return ws
    End Function

    ''' <summary>A process file with its hidden document, made as a process-file action makes it.</summary>
    Private Function newProcessFile(title As String) As String
        ' The hidden document is added first because createNewProcessFile needs its numeric id.
        ' Two separate GUIDs are drawn: one identifies the process, and the other is sent as
        ' FREIDID in both calls. The document content is an empty temp file. The process GUID is
        ' returned because later steps find the DV and DD records by it.
        Dim file As String = IO.Path.GetTempFileName()
        Dim processGuid As String = service().GetGUID
        Dim freidId As String = service().GetGUID
        Dim docId As String = service().addNewDocumentToProcessFileHidden(New Hashtable From {{"DOKINH", title}, {"GUID", processGuid}, {"FREIDID", freidId}}, file)
        ' On success the server answers with a numeric id; anything else is an error text, which
        ' then becomes the assertion message.
        Assert.True(IsNumeric(docId), docId)
        Dim number As String = service().createNewProcessFile(New Hashtable From {{"AKTEINH", title}, {"ERFAM", "15.12.2026"}, {"FREIDID", freidId}}, freidId, processGuid, docId)
        Assert.True(IsNumeric(number), number)
        Return processGuid
    End Function

    <Fact>
    Public Sub ProcessFileIsListedForItsCreatorAndWhoStandsInForThem()
        ' The file is created under the first user, so the loop below shows which other users see
        ' it.
        archive.SignIn("schmidt", "schmidt1")
        Dim title As String = "Bauantrag " & System.Guid.NewGuid.ToString
        Dim processGuid As String = newProcessFile(title)
        Dim fields() As String = {"AKTEINH", "VUSERID", "vustatus", "GUID", "AZ"}

        ' Each tuple holds login, password, the expected own reference id and the expected
        ' deputies in order. The file is owned by U2. The second user stands in for U2 and sees
        ' it; the third stands in only for U1 and must not see it.
        For Each user In {("schmidt", "schmidt1", "U2", {"U2"}), ("mueller", "mueller1", "U1", {"U1", "U2"}), ("weber", "weber1", "U3", {"U3", "U1"})}
            archive.SignIn(user.Item1, user.Item2)
            Dim ws As WebService = service()
            ' The result is one flat array. If() turns Nothing into an empty array, so IndexOf
            ' gives -1 instead of failing.
            Dim rows() As String = If(ws.showCurrentProcessFiles(0, 1000, fields, DoRISSettings.userRefId), {})
            Assert.Equal(user.Item3, DoRISSettings.userRefId)
            ' Sorting by position in the expected list makes the comparison ignore the server's
            ' order. Any unexpected deputy gets index -1, sorts first and fails the assertion.
            Assert.Equal(user.Item4, ws.deputies.Cast(Of String).OrderBy(Function(d) user.Item4.ToList.IndexOf(d)).ToArray)
            ' Values follow the order of fields record by record, so the title's position starts
            ' its record. The next four are AKTEINH, VUSERID, vustatus and GUID; AZ is left out
            ' because its number is not known in advance.
            Dim i As Integer = Array.IndexOf(rows, title)
            Assert.Equal(user.Item1 <> "weber", i >= 0)
            If i >= 0 Then
                Assert.Equal({title, "U2", "AK", processGuid}, rows.Skip(i).Take(4).ToArray)
                Assert.Equal("Petra Schmidt", ws.deputiesNames("U2"))
            End If
        Next

        ' Single fails unless exactly one DV record carries the new process GUID.
        Dim process = archive.Records("DV", "GUID=" & processGuid, "AZ", "AKTEINH", "GUID").Single
        Dim file As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(file, "Nachtrag")
        ' Keys are upper-cased so the process values reach the call under the field names it
        ' reads. An empty string is the success answer.
        Assert.Equal("", service().addNewDocumentToProcessFile(New Hashtable From {{"DOKINH", "Nachtrag"}}, file, New Hashtable(process.ToDictionary(Function(p) p.Key.ToUpper, Function(p) CObj(p.Value)))))
        Dim documents = archive.Records("DD", "GUID=" & processGuid, "DOKINH", "AZ", "AKTEINH")
        ' The hidden document and the added one both sit in DD under the process GUID, in creation
        ' order. The added document takes over AZ and the title from its process file.
        Assert.Equal({title, "Nachtrag"}, documents.Select(Function(d) d("DOKINH")))
        Assert.Equal({process("AZ"), title}, {documents(1)("AZ"), documents(1)("AKTEINH")})
    End Sub

    <Fact>
    Public Sub FindDialogListsTheProcessFilesAndGivesTheChosenRow()
        archive.SignIn("schmidt", "schmidt1")
        Dim theirs As String = "Schmidts Vorgang " & System.Guid.NewGuid.ToString
        newProcessFile(theirs)
        ' Without arguments SignIn switches to the default user, whose file the dialog must
        ' return.
        archive.SignIn()
        Dim mine As String = "Müllers Vorgang " & System.Guid.NewGuid.ToString
        Dim processGuid As String = newProcessFile(mine)

        Dim columns As String = ""
        Dim filtered() As String = Nothing
        ' Builds the handler that selects the row titled mine and confirms the dialog.
        Dim choose = FindDialog.Choose(mine)
        Using dialogs As New Dialogs(Function(f)
                                         Dim grid = Dialogs.Find(Of DataGridView)(f, "dgrfind")
                                         ' A form that is still disabled or has an empty grid is
                                         ' skipped, so layout and filter are read only once rows
                                         ' are there.
                                         If Not f.Enabled OrElse grid.Rows.Count = 0 Then Return False
                                         columns = String.Join("|", grid.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).Select(Function(c) c.HeaderText & ":" & c.Width & ":" & c.ValueType.Name))
                                         Dim filter = Dialogs.Find(Of ComboBox)(f, "cmbFilter")
                                         ' The handler filter narrows the grid to rows of that
                                         ' handler only. Switching back to "Alle anzeigen" before
                                         ' choosing is needed, or the caller's own file would be
                                         ' filtered out.
                                         filter.SelectedItem = "Für Bearbeiter Petra Schmidt"
                                         filtered = grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("VUSERID").Value)).Distinct.ToArray
                                         filter.SelectedItem = "Alle anzeigen"
                                         Return choose(f)
                                     End Function)
            ' The chosen row comes back as a Hashtable. Its VUSERID holds the display name, not
            ' the reference id.
            Dim chosen As Hashtable = New Connect().selectProcess()
            Assert.Empty(dialogs.Messages)
            Assert.Equal({mine, processGuid, "Hans Müller"}, {chosen("AKTEINH"), chosen("GUID"), chosen("VUSERID")})
            ' A file number is four digits, a slash and a running number.
            Assert.Matches("^\d{4}/\d+$", CStr(chosen("AZ")))
        End Using
        Assert.Equal("Betreff:200:String|Erfasst am:100:DateTime|Bearbeiter:150:String", columns)
        Assert.Equal({"Petra Schmidt"}, filtered)
    End Sub

    <Fact>
    Public Sub NextEntryReloadKeepsTheUsersOwnProcessFilesAfterADeputysRow()
        ' Four own files and two of the deputy are made, so the filtered list has more than one
        ' row to move through.
        archive.SignIn()
        Dim mine As String = "Müllers Akte " & System.Guid.NewGuid.ToString
        For i = 1 To 4
            newProcessFile(mine)
        Next
        archive.SignIn("schmidt", "schmidt1")
        newProcessFile("Schmidts Akte " & System.Guid.NewGuid.ToString)
        newProcessFile("Schmidts Akte " & System.Guid.NewGuid.ToString)
        archive.SignIn()

        Dim listed() As String = Nothing
        Dim before As Integer
        Using dialogs As New Dialogs(Function(f)
                                         Dim grid = Dialogs.Find(Of DataGridView)(f, "dgrfind")
                                         If Not f.Enabled OrElse grid.Rows.Count = 0 Then Return False
                                         ' BeginInvoke queues the steps on the dialog's message
                                         ' loop, so they run after the callback returns while the
                                         ' dialog is open.
                                         f.BeginInvoke(Sub()
                                                           before = grid.Rows.Count
                                                           Dim filter = Dialogs.Find(Of ComboBox)(f, "cmbFilter")
                                                           filter.SelectedItem = "Für Bearbeiter Petra Schmidt"
                                                           Dim navigator = Dialogs.Find(Of BindingNavigator)(f, "BindingNavigator1")
                                                           ' Count - 2 followed by MoveNext lands on the last
                                                           ' row of the filtered list.
                                                           navigator.BindingSource.Position = navigator.BindingSource.Count - 2
                                                           navigator.MoveNextItem.PerformClick()
                                                           filter.SelectedItem = "Alle anzeigen"
                                                           ' After the move, the filter is reset and the full
                                                           ' list is captured. It must again hold the user's
                                                           ' own files and as many rows as before.
                                                           listed = grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("AKTEINH").Value)).ToArray
                                                           Dialogs.Find(Of Button)(f, "cmdCancel").PerformClick()
                                                       End Sub)
                                         Return True
                                     End Function)
            ' Cancelling the dialog gives Nothing rather than a row.
            Assert.Null(New Connect().selectProcess())
            Assert.Empty(dialogs.Messages)
        End Using
        Assert.Contains(mine, listed)
        Assert.Equal(before, listed.Length)
        ' Moving through a deputy's rows does not change the signed-in user's reference id.
        Assert.Equal("U1", DoRISSettings.userRefId)
    End Sub

    <Fact>
    Public Sub FindDialogCancelledChoosesNothing()
        archive.SignIn()
        Using dialogs As New Dialogs(Function(f)
                                         f.BeginInvoke(Sub() Dialogs.Find(Of Button)(f, "cmdCancel").PerformClick())
                                         Return True
                                     End Function)
            Assert.Null(New Connect().selectProcess())
        End Using
    End Sub

    <Fact>
    Public Sub UserDataComesFromTheServerOnce()
        ' The password is coded with the same key that DoRISSettings decodes with.
        Store.Reset("UserName", "weber", "Password", crypt.RndCrypt("weber1", "DoRIS/MIRES"), "URL", archive.Server.RootURL)
        ' With both flags set, loading asks the server for the user data, writes it to the store
        ' and sets fetchMyUserData to "ok".
        Assert.True(DoRISSettings.loadSettings(True, True))
        Assert.Equal({"Jürgen Weber", "U3", "DV", "AKTEINH,ERFAM,VUSERID,AZ", "2400,1200,1800,0", "Betreff,Erfasst am,Bearbeiter,Az", "ok"},
                     {"UserLongName", "userRefId", "DocumentTypeDV", "wfRow", "wfSize", "wfCaption", "fetchMyUserData"}.Select(AddressOf Store.Read))
        ' The stored value is changed by hand. The second load keeps it, which shows the server is
        ' not asked again once the marker is "ok".
        SaveSetting(Store.App, "Application", "UserLongName", "geändert")
        Assert.True(DoRISSettings.loadSettings(True, True))
        Assert.Equal("geändert", DoRISSettings.UserLongName)
    End Sub

    <Fact>
    Public Sub WrongPasswordOrNoServerGivesTheConnectionMessage()
        Store.Reset()
        Using dialogs As New Dialogs
            ' A wrong password and an unreachable port (1) each return False and show one message
            ' that starts with the two connection texts. Neither run sets the fetch marker.
            Assert.False(DoRISSettings.loadUserSettingsFromDoRIS("weber", "falsch", archive.Server.RootURL))
            Assert.False(DoRISSettings.loadUserSettingsFromDoRIS("weber", "weber1", "http://localhost:1/webclient"))
            Assert.Equal(2, dialogs.Messages.Length)
            Assert.All(dialogs.Messages, Sub(m) Assert.StartsWith(Res.msgcheckconnection & vbCrLf & vbCrLf & Res.msgcheckconnectionerror, m))
        End Using
        Assert.Equal("", Store.Read("fetchMyUserData"))
    End Sub

    <Fact>
    Public Sub ServerRefusesAnExpiredOrForgedSession()
        ' The SOAP service is called directly, without WebService, so the raw session token can be
        ' varied.
        Dim records As New SOAP1.SOAP1Service With {.Url = archive.Server.RootURL & "/services/SOAP1"}
        Dim ask = Function(session As String) records.getQueryResult(session, "USER", {"USERREFID"}, "LOGIN=weber", 0, 1)
        ' A fresh token for valid credentials is accepted. Tokens dated 10 minutes back or 2
        ' minutes ahead are refused, as are two encrypted parts joined together and plain text.
        Assert.Equal({"U3"}, ask(lifeencode("weber" & vbTab & "weber1")))
        Assert.ThrowsAny(Of Web.Services.Protocols.SoapException)(Function() ask(lifeencode("weber" & vbTab & "weber1", Now.AddMinutes(-10))))
        Assert.ThrowsAny(Of Web.Services.Protocols.SoapException)(Function() ask(lifeencode("weber" & vbTab & "weber1", Now.AddMinutes(2))))
        Assert.ThrowsAny(Of Web.Services.Protocols.SoapException)(Function() ask(Encrypt("1") & Encrypt("weber" & vbTab & "weber1")))
        Assert.ThrowsAny(Of Web.Services.Protocols.SoapException)(Function() ask("kein Token"))
    End Sub

    <Fact>
    Public Sub CallsGoThroughTheProxyWhenItIsOn()
        archive.SignIn("weber", "weber1")
        Dim ws As WebService = service()
        ' A host in the reserved .invalid domain never resolves, so a direct call fails with
        ' WebException.
        ws.RootURL = "http://archiv.invalid/webclient"
        Assert.ThrowsAny(Of Net.WebException)(Function() ws.getUserValues({"USERREFID"}))
        Try
            DoRISSettings.proxyAvailable = "True"
            DoRISSettings.proxyAdress = "localhost"
            ' Pointing the proxy at the fixture's port makes the same call succeed, which shows it
            ' went through the proxy.
            DoRISSettings.proxyPort = archive.Port.ToString
            Assert.Equal({"U3"}, ws.getUserValues({"USERREFID"}))
        Finally
            ' Switched off again even on failure, so other tests do not go through the proxy.
            DoRISSettings.proxyAvailable = "False"
        End Try
    End Sub

    <Fact>
    Public Sub HomeOpensTheStoredUrlInTheBrowser()
        Dim browser As New Browser
        Dim path As String = Environment.GetEnvironmentVariable("PATH")
        Try
            ' The Browser folder is put first on PATH, joined with ':', so opening the home page
            ' finds it and Opened reports the URL.
            Environment.SetEnvironmentVariable("PATH", browser.Folder & ":" & path)
            archive.SignIn()
            Call New Connect().ShowDoRISHome()
            Assert.Equal(archive.Server.RootURL, browser.Opened())

            ' Without a URL in the store, the page is not opened and the missing-information
            ' message is shown instead.
            Store.Reset("UserName", "mueller")
            Using dialogs As New Dialogs
                Call New Connect().ShowDoRISHome()
                Assert.Equal({Res.msgplausimissinginformation}, dialogs.Messages)
            End Using
        Finally
            ' Restored in Finally so the changed PATH does not leak into other tests.
            Environment.SetEnvironmentVariable("PATH", path)
        End Try
    End Sub
End Class
