Imports Xunit
Imports Res = DoRISOfficeAddInMain.My.Resources.Resource1
Imports DoRISOfficeAddInMain

Public Class SettingsTests

    <Fact>
    Public Sub SettingsDialogShowsTheStoreAndStopsAtTheLicence()
        ' The store is seeded with a password coded under the same key the dialog decodes with.
        Store.Reset("UserName", "mueller", "Password", crypt.RndCrypt("geheim", "DoRIS/MIRES"), "URL", "http://localhost:1/webclient", "Licence", "ABC-123")
        Dim shown As String = ""
        Using dialogs As New Dialogs(Function(f)
                                         ' Records what the dialog shows: the decoded password and
                                         ' DD as the default document type.
                                         shown = String.Join("|", {"txtUsername", "txtPassword", "txtURL", "txtLicence", "txtDocumentTypeDD"}.Select(Function(n) Dialogs.Find(Of TextBox)(f, n).Text))
                                         ' The user name is changed, then OK is clicked. The
                                         ' licence check refuses the entry with one message, and
                                         ' Cancel closes the dialog. The stored user name stays
                                         ' the same, so nothing is saved when the licence is
                                         ' refused.
                                         Dialogs.Find(Of TextBox)(f, "txtUsername").Text = "schmidt"
                                         f.BeginInvoke(Sub()
                                                           f.AcceptButton.PerformClick()
                                                           f.CancelButton.PerformClick()
                                                       End Sub)
                                         Return True
                                     End Function)
            Call New Connect().ShowDoRISSettings()
            Assert.Equal({"Lizenz ungültig!"}, dialogs.Messages)
        End Using
        Assert.Equal("mueller|geheim|http://localhost:1/webclient|ABC-123|DD", shown)
        Assert.Equal("mueller", Store.Read("UserName"))
    End Sub

    <Theory>
    <InlineData("txtUsername", "Benutzername fehlt!")>
    <InlineData("txtPassword", "Passwort fehlt!")>
    <InlineData("txtURL", "URL Webclient!")>
    <InlineData("txtLicence", "Lizenz fehlt!")>
    Public Sub OptionPageRefusesAMissingEntry(field As String, message As String)
        Store.Reset()
        Dim page As New optionPage
        For Each name In {"txtUsername", "txtPassword", "txtURL", "txtLicence"}
            ' The field under test gets a single space, which shows that blank-only input counts
            ' as missing. The others get "x", so exactly one message is expected.
            Dialogs.Find(Of TextBox)(page, name).Text = If(name = field, " ", "x")
        Next
        Using dialogs As New Dialogs
            Assert.False(page.StoreSettings())
            Assert.Equal({message}, dialogs.Messages)
        End Using
        ' A refused page writes nothing to the store.
        Assert.Equal("", Store.Read("UserName"))
    End Sub

    <Fact>
    Public Sub ProxyDialogStoresAndShowsItsSettings()
        Store.Reset()
        ' Loads defaults from the empty store before the dialog opens.
        DoRISSettings.loadSettings(False, False)
        Using dialogs As New Dialogs(Function(f)
                                         Dialogs.Find(Of CheckBox)(f, "chkProxyserver").Checked = True
                                         Dialogs.Find(Of TextBox)(f, "txtProxyAdress").Text = "localhost"
                                         Dialogs.Find(Of TextBox)(f, "txtProxyPort").Text = "3128"
                                         Dialogs.Find(Of TextBox)(f, "txtName").Text = "proxyuser"
                                         Dialogs.Find(Of TextBox)(f, "txtPassword").Text = "Pr0xy!"
                                         Dialogs.Find(Of TextBox)(f, "txtProxyDomain").Text = "HAUS"
                                         f.BeginInvoke(Sub() Dialogs.Find(Of Button)(f, "cmdOK").PerformClick())
                                         Return True
                                     End Function)
            Call New frmProxySettings().ShowDialog()
            Assert.Empty(dialogs.Messages)
        End Using
        ' Reloading reads back what the dialog stored. Applying RndCrypt with the same key to the
        ' stored password gives the plain text again. Both sign-in checkboxes were left unchecked
        ' and come back "False".
        DoRISSettings.loadSettings(False, False)
        Assert.Equal({"True", "localhost", "3128", "proxyuser", "Pr0xy!", "HAUS", "False", "False"},
                     {proxyAvailable, proxyAdress, proxyPort, proxyUsername, crypt.RndCrypt(proxyPasswordCod, "DoRIS/MIRES"), proxyDomain, proxyWinAuth, proxyNetAuth})

        Dim shown As String = ""
        ' On a second opening the dialog shows the stored values, including the decoded password
        ' and the checked proxy box. Cancel leaves them unchanged.
        Using dialogs As New Dialogs(Function(f)
                                         shown = String.Join("|", {"txtProxyAdress", "txtProxyPort", "txtName", "txtPassword", "txtProxyDomain"}.Select(Function(n) Dialogs.Find(Of TextBox)(f, n).Text)) &
                                                 "|" & Dialogs.Find(Of CheckBox)(f, "chkProxyserver").Checked
                                         f.BeginInvoke(Sub() Dialogs.Find(Of Button)(f, "cmdCancel").PerformClick())
                                         Return True
                                     End Function)
            Call New frmProxySettings().ShowDialog()
        End Using
        Assert.Equal("localhost|3128|proxyuser|Pr0xy!|HAUS|True", shown)
    End Sub

    <Theory>
    <InlineData("auto", False, False, "Port muss eine Zahlangabe sein")>
    <InlineData("3128", True, True, "Nur Windows- oder Netzwerk Authentication möglich")>
    Public Sub ProxyDialogRefusesABadPortAndTwoSignIns(port As String, windows As Boolean, network As Boolean, message As String)
        Store.Reset()
        Dim form As New frmProxySettings
        ' "auto" is not a number, which gives the port message. A valid port with both sign-in
        ' boxes checked gives the message that only one is allowed.
        Dialogs.Find(Of TextBox)(form, "txtProxyPort").Text = port
        Dialogs.Find(Of CheckBox)(form, "chkProxyWinAuth").Checked = windows
        Dialogs.Find(Of CheckBox)(form, "chkProxyNetAuth").Checked = network
        Using dialogs As New Dialogs
            Assert.False(form.StoreSettings())
            Assert.Equal({message}, dialogs.Messages)
        End Using
        ' Either refusal leaves the stored port empty.
        Assert.Equal("", Store.Read("ProxyPort"))
    End Sub

    <Fact>
    Public Sub LoadSettingsChecksUserNameAndUrlOnlyWhenAsked()
        Using dialogs As New Dialogs
            Store.Reset("URL", "http://localhost:1/webclient")
            ' With true as the second argument, a user name and a URL are both required. Only a
            ' URL fails, no check passes, and only a user name fails, so two messages are
            ' expected.
            Assert.False(DoRISSettings.loadSettings(False, True))
            Assert.True(DoRISSettings.loadSettings(False, False))
            Store.Reset("UserName", "mueller")
            Assert.False(DoRISSettings.loadSettings(False, True))
            Store.Reset("UserName", "mueller", "URL", "http://localhost:1/webclient", "fetchMyUserData", "ok")
            ' The "ok" marker lets the server fetch be skipped. Without it the unreachable port 1
            ' would fail the load.
            Assert.True(DoRISSettings.loadSettings(True, True))
            Assert.Equal({Res.msgplausimissinginformation, Res.msgplausimissinginformation}, dialogs.Messages)
        End Using
        ' Defaults after loading: document type DD, no login screen, settings button shown, proxy
        ' off.
        Assert.Equal({"DD", "False", "True", "False"}, {DocumentTypeDD, showLoginScreen, showSettingsButton, proxyAvailable})
    End Sub

    <Fact>
    Public Sub PasswordTravelsCodedThroughTheStore()
        Dim coded As String = crypt.RndCrypt("Geheim 42!", "DoRIS/MIRES")
        Assert.NotEqual("Geheim 42!", coded)
        ' The coded form differs from the plain text and contains only printable ASCII 32 to 126.
        Assert.All(coded.ToCharArray, Sub(c) Assert.InRange(AscW(c), 32, 126))
        Store.Reset("Password", coded)
        DoRISSettings.loadSettings(False, False)
        Assert.Equal("Geheim 42!", DoRISSettings.DecPwd)
        ' A different key gives a different coded form.
        Assert.NotEqual(coded, crypt.RndCrypt("Geheim 42!", "anderer Schlüssel"))
    End Sub

    <Fact>
    Public Sub ClipboardEntryHoldsTheWholeFileUnderItsName()
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "Prüfbericht 7.msg")
        ' Each pair holds the given name and the expected entry name. An empty name uses the
        ' file's own name, and ".msg" is added unless the name already ends in it, in any case.
        For Each named In {("", "Prüfbericht 7.msg"), ("Re: Angebot", "Re: Angebot.msg"), ("Anhang.MSG", "Anhang.MSG")}
            ' Bytes 250 and 255 check that binary content survives the round trip as text.
            IO.File.WriteAllBytes(file, {0, 1, 2, 250, 255})
            Dim text As String = fileToDoRISFileString(file, named.Item1)
            ' The file is deleted before reading the clipboard, so the data must travel inside the
            ' text itself.
            IO.File.Delete(file)
            copyStringToClipboard(text)
            Dim entry = Clip.Entry()
            Assert.Equal(named.Item2, entry.Name)
            Assert.Equal({CByte(0), CByte(1), CByte(2), CByte(250), CByte(255)}, entry.Data)
        Next
    End Sub

    <Fact>
    Public Sub ToFileNameReplacesWhatAFileNameCannotHold()
        ' The input is trimmed, and each of : < > ? * | / \ and tab becomes an underscore, so "
        ' Re: Angebot <2027>?" turns into "Re_ Angebot _2027__". Blank input or Nothing gives
        ' "(leer)".
        Assert.Equal("Re_ Angebot _2027__ _neu__a_b_c_d", toFileName(" Re: Angebot <2027>? *neu*|a/b\c" & vbTab & "d "))
        Assert.Equal("(leer)", toFileName("   "))
        Assert.Equal("(leer)", toFileName(Nothing))
    End Sub
End Class
