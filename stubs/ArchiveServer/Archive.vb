' Stand-in for the archive server and its web client: the records, the uploaded files, the users and the session check.
Imports System.IO
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text

''' <summary>An error the client gets as a SOAP fault with this text.</summary>
Friend Class ArchiveFault
    Inherits Exception
    Public Sub New(text As String)
        MyBase.New(text)
    End Sub
End Class

''' <summary>A record of a document type, or a user; field names are case-insensitive.</summary>
Friend Class ArchiveRecord
    Public Number As Integer
    Public DocType As String
    Public ReadOnly Fields As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    Public Function Value(field As String) As String
        Dim text As String = Nothing
        Return If(Fields.TryGetValue(field, text), text, "")
    End Function
End Class

''' <summary>Holds the records in memory and the uploaded files in the data folder.</summary>
Friend Class Archive
    Private Const KeyText As String = "<encryption-key>"
    Private Const InitVector As String = "<init-vector>"
    Private Const SessionMinutes As Integer = 5
    Private ReadOnly dataFolder As String
    Private ReadOnly users As New List(Of ArchiveRecord)
    Private ReadOnly passwords As New Dictionary(Of String, String)
    Private ReadOnly records As New List(Of ArchiveRecord)
    Private processFiles As Integer

    ''' <summary>seedFile: login;password;long name;ref id;stands in for (a,b);DocumentTypeDV;wfRow;wfSize;wfCaption.</summary>
    Public Sub New(dataFolder As String, seedFile As String)
        Me.dataFolder = dataFolder
        Directory.CreateDirectory(dataFolder)
        For Each line As String In File.ReadAllLines(seedFile, Encoding.UTF8)
            If line.Trim() = "" OrElse line.StartsWith("#") Then Continue For
            Dim p As String() = line.Split(";"c)
            Dim user As New ArchiveRecord With {.Number = users.Count + 1, .DocType = "USER"}
            user.Fields("LOGIN") = p(0)
            user.Fields("USERLONGNAME") = p(2)
            user.Fields("USERREFID") = p(3)
            user.Fields("DEPUTYFOR") = String.Join(vbLf, p(4).Split(","c).Select(Function(s) s.Trim()).Where(Function(s) s <> ""))
            user.Fields("DOCUMENTTYPEDV") = p(5)
            user.Fields("WFROW") = p(6)
            user.Fields("WFSIZE") = p(7)
            user.Fields("WFCAPTION") = p(8)
            passwords(p(0)) = p(1)
            users.Add(user)
        Next
    End Sub

    ''' <summary>The user the session id names; a fault when it is expired, undecodable or unknown.</summary>
    Public Function SessionUser(sessionId As String) As ArchiveRecord
        Dim parts As String() = lifedecode(If(sessionId, ""), SessionMinutes).Split(vbTab(0))
        Dim password As String = Nothing
        If parts.Length = 2 AndAlso passwords.TryGetValue(parts(0), password) AndAlso password = parts(1) Then
            Return users.First(Function(u) u.Value("LOGIN") = parts(0))
        End If
        Throw New ArchiveFault("Sitzung ungültig oder abgelaufen / session invalid or expired")
    End Function

    ''' <summary>The text after the time part, or "" when the time is in the future, older than minutes, or does not decode.</summary>
    Private Shared Function lifedecode(token As String, minutes As Integer) As String
        Try
            Dim issued As Long = CLng(Decrypt(Left(token, 12)))
            Dim now As Date = Date.Now
            Dim seconds As Long = now.Hour * 3600 + now.Minute * 60 + now.Second
            If issued > seconds OrElse seconds - issued > 60 * minutes Then Return ""
            Return Decrypt(Mid(token, 13))
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>DES-CBC with the client's key and init vector, base64 in.</summary>
    Private Shared Function Decrypt(text As String) As String
        Dim key As Byte() = Encoding.UTF8.GetBytes(Left(KeyText, 8))
        Dim iv As Byte() = Encoding.UTF8.GetBytes(InitVector)
        Dim data As Byte() = Convert.FromBase64String(text)
        Using des As New DESCryptoServiceProvider()
            Return Encoding.UTF8.GetString(des.CreateDecryptor(key, iv).TransformFinalBlock(data, 0, data.Length))
        End Using
    End Function

    ''' <summary>The file name without any folder part.</summary>
    Private Shared Function BareName(fileName As String) As String
        Return fileName.Substring(fileName.LastIndexOfAny({"/"c, "\"c}) + 1)
    End Function

    Public Function Upload(fileName As String, bytes As Byte()) As Boolean
        Dim name As String = BareName(If(fileName, ""))
        If name = "" Then Throw New ArchiveFault("Dateiname fehlt / file name missing")
        File.WriteAllBytes(Path.Combine(dataFolder, name), bytes)
        Return True
    End Function

    ''' <summary>
    ''' Stores a record with names(i) = values(i) and returns its number. With a fileName (not Nothing)
    ''' the record holds that uploaded file. A process type gets VUSTATUS, VUSERID and AZ from here.
    ''' </summary>
    Public Function AddNew(user As ArchiveRecord, docType As String, names As String(), values As String(), fileName As String) As String
        If String.IsNullOrEmpty(docType) OrElse names.Length <> values.Length Then
            Throw New ArchiveFault("Ungültige Anfrage / malformed request")
        End If
        Dim record As New ArchiveRecord With {.DocType = docType}
        For i As Integer = 0 To names.Length - 1
            record.Fields(names(i)) = values(i)
        Next
        If fileName IsNot Nothing Then
            Dim name As String = BareName(fileName)
            If name = "" OrElse Not File.Exists(Path.Combine(dataFolder, name)) Then
                Throw New ArchiveFault("Datei nicht hochgeladen / file not uploaded: " & fileName)
            End If
            record.Fields("FILE") = name
        End If
        SyncLock records
            record.Number = records.Count + 1
            record.Fields("ROWNUMBER") = CStr(record.Number)
            If users.Any(Function(u) u.Value("DOCUMENTTYPEDV") = docType) Then
                processFiles += 1
                record.Fields("VUSTATUS") = "AK"
                record.Fields("VUSERID") = user.Value("USERREFID")
                record.Fields("AZ") = Date.Today.Year & "/" & processFiles.ToString("0000")
            End If
            records.Add(record)
        End SyncLock
        Return CStr(record.Number)
    End Function

    ''' <summary>
    ''' The values of fields for the matching records of docType (USER: the users), from startIndex up
    ''' to, not including, endIndex; condition "FIELD=v1|v2" holds when a line of FIELD is one of the values.
    ''' </summary>
    Public Function Query(docType As String, fields As String(), condition As String, startIndex As Integer, endIndex As Integer) As String()
        Dim source As List(Of ArchiveRecord)
        If docType = "USER" Then
            source = users
        Else
            SyncLock records
                source = records.Where(Function(r) r.DocType = docType).ToList()
            End SyncLock
        End If
        Dim matches As Func(Of ArchiveRecord, Boolean) = Function(r) True
        If Not String.IsNullOrEmpty(condition) Then
            Dim eq As Integer = condition.IndexOf("="c)
            If eq < 1 Then Throw New ArchiveFault("Ungültige Bedingung / invalid condition: " & condition)
            Dim field As String = condition.Substring(0, eq)
            Dim wanted As String() = condition.Substring(eq + 1).Split("|"c)
            matches = Function(r) r.Value(field).Split(vbLf(0)).Any(Function(line) wanted.Contains(line))
        End If
        Return source.Where(matches).Skip(startIndex).Take(endIndex - startIndex) _
            .SelectMany(Function(r) fields.Select(Function(f) r.Value(f))).ToArray()
    End Function

    ''' <summary>A plain page listing the records with their fields and file.</summary>
    Public Function Page() As String
        Dim html As New StringBuilder("<!DOCTYPE html><html><head><meta charset=""utf-8""><title>Archiv</title></head><body>")
        html.Append("<h1>Archiv</h1><table border=""1""><tr><th>Nr.</th><th>Dokumenttyp</th><th>Felder</th><th>Datei</th></tr>")
        SyncLock records
            For Each r As ArchiveRecord In records
                html.Append("<tr><td>").Append(r.Number).Append("</td><td>").Append(WebUtility.HtmlEncode(r.DocType)).Append("</td><td>")
                For Each f As KeyValuePair(Of String, String) In r.Fields
                    html.Append(WebUtility.HtmlEncode(f.Key)).Append(" = ").Append(WebUtility.HtmlEncode(f.Value).Replace(vbLf, "<br>")).Append("<br>")
                Next
                html.Append("</td><td>").Append(WebUtility.HtmlEncode(r.Value("FILE"))).Append("</td></tr>")
            Next
        End SyncLock
        Return html.Append("</table><p>").Append(records.Count).Append(" Datensätze</p></body></html>").ToString()
    End Function
End Class
