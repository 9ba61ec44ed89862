Imports System.Reflection
Imports System.Threading
Imports Xunit
Imports DoRISOfficeAddInMain

' The jobs share the settings store, the clipboard and the open dialogs: one test at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Watches for the modal dialogs a job opens, from a background thread: records the text of each
''' message box and closes it. Any other dialog goes to onForm on its own thread; onForm answers
''' True once it has dealt with the dialog (it posts clicks with BeginInvoke, as a click may open a
''' message box). Without onForm such dialogs are closed.
''' </summary>
Public NotInheritable Class Dialogs
    Implements IDisposable

    Private ReadOnly texts As New List(Of String)
    Private ReadOnly onForm As Func(Of Form, Boolean)
    Private ReadOnly watcher As Thread
    Private running As Boolean = True

    Public Sub New(Optional onForm As Func(Of Form, Boolean) = Nothing)
        Me.onForm = If(onForm, Function(f)
                                   f.BeginInvoke(New MethodInvoker(AddressOf f.Close))
                                   Return True
                               End Function)
        watcher = New Thread(AddressOf Watch) With {.IsBackground = True}
        watcher.Start()
    End Sub

    Public ReadOnly Property Messages As String()
        Get
            SyncLock texts
                Return texts.ToArray
            End SyncLock
        End Get
    End Property

    Private Sub Watch()
        Dim done As New HashSet(Of Form)
        Do While running
            Thread.Sleep(50)
            Dim forms() As Form
            Try
                forms = Application.OpenForms.Cast(Of Form).ToArray
            Catch ex As InvalidOperationException
                Continue Do
            End Try
            For Each form In forms.Where(Function(f) Not done.Contains(f) AndAlso f.IsHandleCreated)
                Try
                    If form.GetType.Name = "MessageBoxForm" Then
                        SyncLock texts
                            texts.Add(CStr(form.GetType.GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(form)))
                        End SyncLock
                        done.Add(form)
                        form.BeginInvoke(New MethodInvoker(AddressOf form.Close))
                    ElseIf CBool(form.Invoke(New Func(Of Boolean)(Function() form.Visible AndAlso onForm(form)))) Then
                        done.Add(form)
                    End If
                Catch ex As Exception When TypeOf ex Is ObjectDisposedException OrElse TypeOf ex Is InvalidOperationException
                End Try
            Next
        Loop
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        running = False
        watcher.Join()
    End Sub

    ''' <summary>The control of that name on the form, however deep.</summary>
    Public Shared Function Find(Of T As Control)(form As Control, name As String) As T
        Return CType(form.Controls.Find(name, True).Single, T)
    End Function
End Class

''' <summary>The settings store the forms write to, emptied and filled for a test.</summary>
Public Module Store
    Public Const App As String = "MIRES Outlook AddIn"

    Public Sub Reset(ParamArray pairs() As String)
        Try
            DeleteSetting(App)
        Catch ex As ArgumentException
        End Try
        For i = 0 To pairs.Length - 2 Step 2
            SaveSetting(App, "Application", pairs(i), pairs(i + 1))
        Next
    End Sub

    Public Function Read(key As String) As String
        Return GetSetting(App, "Application", key, "")
    End Function
End Module

Public Module Clip
    ''' <summary>The name and bytes of the clipboard's file entry.</summary>
    Public Function Entry() As (Name As String, Data As Byte())
        Dim text As String = Clipboard.GetText()
        Dim m = System.Text.RegularExpressions.Regex.Match(text, "^data:application/octet-stream;name=([^;]*);base64,(.*)$")
        Assert.True(m.Success, text)
        Return (Uri.UnescapeDataString(m.Groups(1).Value), Convert.FromBase64String(m.Groups(2).Value))
    End Function
End Module

''' <summary>The archive server stand-in, started once on a free loopback port.</summary>
Public NotInheritable Class ServerFixture
    Implements IDisposable

    Public ReadOnly DataFolder As String = IO.Path.Combine(IO.Path.GetTempPath(), "archive-" & Guid.NewGuid.ToString("N"))
    Public ReadOnly Server As ArchiveServer.Server
    Public ReadOnly Port As Integer

    Public Sub New()
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Port = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        Server = New ArchiveServer.Server(Port, DataFolder, IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "users.txt"))
        Server.Start()
    End Sub

    ''' <summary>
    ''' Leaves the store as the settings dialog does for this user, then loads it as a job does:
    ''' the user data comes from the server.
    ''' </summary>
    Public Sub SignIn(Optional user As String = "mueller", Optional password As String = "mueller1")
        Store.Reset("UserName", user, "Password", crypt.RndCrypt(password, "DoRIS/MIRES"), "URL", Server.RootURL, "DocumentType", "DD", "Licence", "ABC-123")
        Assert.True(DoRISSettings.loadSettings(True, True))
    End Sub

    ''' <summary>What the server holds: the records of docType that meet condition, field by field.</summary>
    Public Function Records(docType As String, condition As String, ParamArray fields() As String) As List(Of Dictionary(Of String, String))
        Dim service As New DoRISOfficeAddInMain.SOAP1.SOAP1Service With {.Url = Server.RootURL & "/services/SOAP1"}
        Dim values() As String = service.getQueryResult(lifeencode("weber" & vbTab & "weber1"), docType, fields, condition, 0, Integer.MaxValue)
        Dim result As New List(Of Dictionary(Of String, String))
        For start = 0 To values.Length - 1 Step fields.Length
            Dim record As Integer = start
            result.Add(fields.Select(Function(f, j) (f, values(record + j))).ToDictionary(Function(p) p.f, Function(p) p.Item2))
        Next
        Return result
    End Function

    ''' <summary>The bytes of the file the record of that title holds.</summary>
    Public Function StoredFile(docType As String, title As String) As Byte()
        Return IO.File.ReadAllBytes(IO.Path.Combine(DataFolder, Records(docType, "DOKINH=" & title, "FILE").Single()("FILE")))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Stop()
    End Sub
End Class

<CollectionDefinition("server")>
Public Class ServerCollection
    Implements ICollectionFixture(Of ServerFixture)
End Class

''' <summary>Opens the process file of that title in frmFind, as the user would choose it.</summary>
Public Module FindDialog
    Public Function Choose(title As String) As Func(Of Form, Boolean)
        Return Function(f)
                   Dim grid = Dialogs.Find(Of DataGridView)(f, "dgrfind")
                   If Not f.Enabled OrElse grid.Rows.Count = 0 Then Return False
                   Dim row = grid.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("AKTEINH").Value) = title)
                   grid.ClearSelection()
                   row.Selected = True
                   f.BeginInvoke(Sub() Dialogs.Find(Of Button)(f, "cmdOk").PerformClick())
                   Return True
               End Function
    End Function
End Module

''' <summary>A folder holding an xdg-open that notes the URL it is asked to open.</summary>
Public NotInheritable Class Browser
    Public ReadOnly Folder As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "bin-" & Guid.NewGuid.ToString("N"))).FullName

    Public Sub New()
        IO.File.WriteAllText(IO.Path.Combine(Folder, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" > """ & Folder & "/opened""" & vbLf)
        Process.Start("chmod", "+x " & Folder & "/xdg-open").WaitForExit()
    End Sub

    ''' <summary>The URL opened, once xdg-open has run.</summary>
    Public Function Opened() As String
        For i = 1 To 100
            If IO.File.Exists(Folder & "/opened") Then Exit For
            Threading.Thread.Sleep(50)
        Next
        Return IO.File.ReadAllText(Folder & "/opened").Trim
    End Function
End Class
