Imports System.ComponentModel.Design
Imports System.Globalization
Imports Microsoft.Office.Interop
Imports DoRISOfficeAddInMain

' Stand-in for the Office host programs, which cannot be had here. It plays their part:
'   outlook DIR [ID [MAIL [ATTACHMENT]]]  builds Outlook from the mails (*.eml) in DIR, selects MAIL
'                                         (and its ATTACHMENT), loads the add-in, prints the ribbon's
'                                         controls and calls the action of control ID
'   outlook DIR options                   shows the add-in's page of Outlook's options dialog
'   excel|word|powerpoint FILE ACTION     opens FILE and calls ACTION of the library's Connect_* class
Public Module Host

    <STAThread>
    Public Function Main(ByVal args() As String) As Integer
        If args.Length >= 2 AndAlso args(0) = "outlook" Then
            RunOutlook(args(1), args.ElementAtOrDefault(2), args.ElementAtOrDefault(3), args.ElementAtOrDefault(4), Console.Out)
        ElseIf args.Length = 3 AndAlso {"excel", "word", "powerpoint"}.Contains(args(0)) Then
            RunDocument(args(0), args(1), args(2))
        Else
            Console.Error.WriteLine("outlook DIR [ID [MAIL [ATTACHMENT]]] | outlook DIR options | excel|word|powerpoint FILE ACTION")
            Return 2
        End If
        Return 0
    End Function

    ''' <summary>
    ''' A mail file: Subject, From, Date (yyyy-MM-dd HH:mm) and Attachment (a file beside it)
    ''' headers, a blank line, the body.
    ''' </summary>
    Public Function ReadMail(ByVal path As String) As Outlook.MailItem
        Dim mail As New Outlook.MailItem
        Dim lines() As String = IO.File.ReadAllLines(path)
        Dim i As Integer = 0
        Do While i < lines.Length AndAlso lines(i) <> ""
            Dim value As String = lines(i).Substring(lines(i).IndexOf(":"c) + 1).Trim
            Select Case lines(i).Substring(0, lines(i).IndexOf(":"c)).Trim.ToLowerInvariant
                Case "subject" : mail.Subject = value
                Case "from" : mail.SenderName = value
                Case "date" : mail.ReceivedTime = Date.ParseExact(value, "yyyy-MM-dd HH:mm", CultureInfo.InvariantCulture)
                Case "attachment" : mail.Attachments.Add(New Outlook.Attachment(value, IO.File.ReadAllBytes(IO.Path.Combine(IO.Path.GetDirectoryName(path), value))))
            End Select
            i += 1
        Loop
        mail.Body = String.Join(vbCrLf, lines.Skip(i + 1))
        Return mail
    End Function

    Private Class RibbonUI
        Implements Microsoft.Office.Core.IRibbonUI
    End Class

    Private Class RibbonControl
        Implements Microsoft.Office.Core.IRibbonControl

        Public Sub New(ByVal element As XElement)
            Id = element.@id
            Tag = element.@tag
        End Sub

        Public ReadOnly Property Id As String Implements Microsoft.Office.Core.IRibbonControl.Id
        Public ReadOnly Property Tag As String Implements Microsoft.Office.Core.IRibbonControl.Tag
    End Class

    ''' <summary>What Outlook does with the add-in; the controls' get* values go to output.</summary>
    Public Sub RunOutlook(ByVal dir As String, ByVal id As String, ByVal mailName As String, ByVal attachmentName As String, ByVal output As IO.TextWriter)
        Dim app As New Outlook.Application
        Dim explorer As New Outlook.Explorer With {
            .CurrentFolder = New Outlook.MAPIFolder With {.DefaultItemType = Outlook.OlItemType.olMailItem},
            .Selection = New Outlook.Selection, .AttachmentSelection = New Outlook.AttachmentSelection}
        If mailName <> "" Then
            Dim mail As Outlook.MailItem = ReadMail(IO.Path.Combine(dir, mailName))
            explorer.Selection = New Outlook.Selection(mail)
            If attachmentName <> "" Then explorer.AttachmentSelection = New Outlook.AttachmentSelection(mail.Attachments.First(Function(a) a.FileName = attachmentName))
        End If
        app.Explorer = explorer

        Dim services As New ServiceContainer
        services.AddService(GetType(Outlook.Application), app)
        Dim addIn As New OutlookAddIn1.ThisAddIn(New Microsoft.Office.Tools.Outlook.Factory, services)
        addIn.RaiseStartup()
        Dim ribbon As Object = addIn.GetRibbonExtensibility()

        If id = "options" Then
            ShowOptions(app)
            Return
        End If
        Dim ui As XElement = XElement.Parse(ribbon.GetCustomUI("Microsoft.Outlook.Explorer"))
        CallByName(ribbon, ui.@onLoad, CallType.Method, New RibbonUI)
        For Each element In ui.Descendants.Where(Function(e) e.@onAction IsNot Nothing)
            Dim control As New RibbonControl(element)
            Dim image As Image = CallByName(ribbon, element.@getImage, CallType.Method, control)
            output.WriteLine(control.Id & ": label=" & CallByName(ribbon, element.@getLabel, CallType.Method, control) &
                             " | supertip=" & CallByName(ribbon, element.@getSupertip, CallType.Method, control) &
                             " | enabled=" & CallByName(ribbon, element.@getEnabled, CallType.Method, control) &
                             " | visible=" & CallByName(ribbon, element.@getVisible, CallType.Method, control) &
                             " | image=" & If(image Is Nothing, "none", image.Width & "x" & image.Height))
            If control.Id = id Then CallByName(ribbon, element.@onAction, CallType.Method, control)
        Next
    End Sub

    ''' <summary>Outlook's options dialog: each added page in a dialog whose OK applies it.</summary>
    Private Sub ShowOptions(ByVal app As Outlook.Application)
        Dim pages As New Outlook.PropertyPages
        app.RaiseOptionsPagesAdd(pages)
        For i = 0 To pages.Pages.Count - 1
            Using dialog As New Form With {.Text = pages.Titles(i), .AutoSize = True}
                Dim page As Control = pages.Pages(i)
                Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Top = page.Height}
                dialog.Controls.AddRange({page, ok})
                dialog.AcceptButton = ok
                If dialog.ShowDialog() = DialogResult.OK Then CType(page, Outlook.PropertyPage).Apply()
            End Using
        Next
    End Sub

    ''' <summary>What an Excel, Word or PowerPoint add-in does: init, then the action.</summary>
    Public Sub RunDocument(ByVal kind As String, ByVal file As String, ByVal action As String)
        If IO.File.Exists(file) Then file = IO.Path.GetFullPath(file)
        Dim app As Object
        Dim connect As Object
        Select Case kind
            Case "excel"
                app = New Excel.Application With {.ActiveWorkbook = New Excel.Workbook(file)}
                connect = New Connect_Excel
            Case "word"
                app = New Word.Application With {.ActiveDocument = New Word.Document(file)}
                connect = New Connect_Word
            Case Else
                app = New PowerPoint.Application With {.ActivePresentation = New PowerPoint.Presentation(file)}
                connect = New Connect_PowerPoint
        End Select
        connect.init(app)
        CallByName(connect, action, CallType.Method)
    End Sub
End Module
