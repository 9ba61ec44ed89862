Imports System.Net
Imports System.Web.Services.Protocols

''' <summary>
''' The calls to the DoRIS web client: files travel through the PlugIn service, records through
''' SOAP1. Every call carries the session id codedecode.lifeencode(user & vbTab & password), and
''' goes through the proxy when DoRISSettings.proxyAvailable is "True".
''' </summary>
Friend Class WebService
    Private user As String = ""
    Private pass As String = ""
    Friend RootURL As String = ""
    ''' <summary>
    ''' Filled by showCurrentProcessFiles: the user's ref id and those the user stands in for, and
    ''' their long names keyed by ref id, in the same order.
    ''' </summary>
    Friend deputies As Collection
    Friend deputiesNames As Collection

    Friend Sub setUser(ByVal userName As String)
        user = userName
    End Sub

    Friend Sub setPass(ByVal password As String)
        pass = password
    End Sub

    Friend Function GetGUID() As String
        Return Guid.NewGuid().ToString()
    End Function

    ''' <summary>
    ''' Opens RootURL in the default browser; on Unix through xdg-open, since Mono's shell cannot
    ''' hand a URL on there.
    ''' </summary>
    Friend Sub showDoRISHome()
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            Process.Start("xdg-open", RootURL)
        Else
            Process.Start(RootURL)
        End If
    End Sub

    Private Function sessionId() As String
        Return lifeencode(user & vbTab & pass)
    End Function

    Private Function connect(Of T As SoapHttpClientProtocol)(ByVal service As T, ByVal path As String) As T
        service.Url = RootURL & path
        If DoRISSettings.proxyAvailable = "True" Then
            Dim proxy As New WebProxy(DoRISSettings.proxyAdress, CInt(DoRISSettings.proxyPort))
            If DoRISSettings.proxyWinAuth = "True" Or DoRISSettings.proxyNetAuth = "True" Then
                proxy.Credentials = CredentialCache.DefaultCredentials
            Else
                proxy.Credentials = New NetworkCredential(DoRISSettings.proxyUsername, crypt.RndCrypt(DoRISSettings.proxyPasswordCod, "DoRIS/MIRES"), DoRISSettings.proxyDomain)
            End If
            service.Proxy = proxy
        End If
        Return service
    End Function

    Private Function records() As SOAP1.SOAP1Service
        Return connect(New SOAP1.SOAP1Service, "/services/SOAP1")
    End Function

    ''' <summary>
    ''' Uploads the file, then stores a record of docType holding it. Returns the new record number
    ''' or the error text.
    ''' </summary>
    Private Function addDocument(ByVal docType As String, ByVal values As Hashtable, ByVal file As String) As String
        Try
            Dim fileName As String = GetGUID() & "_" & IO.Path.GetFileName(file)
            If Not connect(New PlugIn.PlugInService, "/services/PlugIn").uploadFile(sessionId(), fileName, IO.File.ReadAllBytes(file)) Then
                Return "Upload " & IO.Path.GetFileName(file)
            End If
            Return addRecord(docType, values, fileName)
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>Stores a record of docType; with a fileName, one holding the file uploaded under it.</summary>
    Private Function addRecord(ByVal docType As String, ByVal values As Hashtable, ByVal fileName As String) As String
        Dim names() As String = values.Keys.Cast(Of String).ToArray
        Dim texts() As String = values.Values.Cast(Of Object).Select(Function(v) fld2str(v)).ToArray
        If fileName = "" Then Return records().addNew(sessionId(), docType, names, texts)
        Return records().addNewFile(sessionId(), docType, names, texts, fileName)
    End Function

    Private Function errorText(ByVal result As String) As String
        Return If(IsNumeric(result), "", result)
    End Function

    Friend Function addNewDocumentBrowser(ByVal values As Hashtable, ByVal file As String) As String
        Return errorText(addDocument(DoRISSettings.DocumentTypeDD, values, file))
    End Function

    Friend Function addNewDocumentToProcessFileHidden(ByVal values As Hashtable, ByVal file As String) As String
        Return addDocument(DoRISSettings.DocumentTypeDD, values, file)
    End Function

    ''' <summary>
    ''' The document takes the chosen process file's reference fields, and its GUID as the link.
    ''' </summary>
    Friend Function addNewDocumentToProcessFile(ByVal values As Hashtable, ByVal file As String, ByVal WFvalues As Hashtable) As String
        For Each field As String In {"AZ", "GZ1", "GZ2", "GZ3", "GZLFDNR", "GZAKTE", "GZJAHR", "AKTEINH", "GUID"}
            values(field) = WFvalues(field)
        Next
        Return errorText(addDocument(DoRISSettings.DocumentTypeDD, values, file))
    End Function

    ''' <summary>
    ''' Stores a process file linked to the document through DokGUID. Returns the new number or
    ''' the error text.
    ''' </summary>
    Friend Function createNewProcessFile(ByVal values As Hashtable, ByVal FREIDID As String, ByVal DokGUID As String, ByVal docID As String) As String
        Try
            values("FREIDID") = FREIDID
            values("GUID") = DokGUID
            Return addRecord(DoRISSettings.DocumentTypeDV, values, "")
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>The values of fields for the signed-in user; throws with the server's text.</summary>
    Friend Function getUserValues(ByVal fields() As String) As String()
        Return records().getQueryResult(sessionId(), "USER", fields, "LOGIN=" & user, 0, 1)
    End Function

    ''' <summary>
    ''' The process files assigned to userRefId or to a user that userRefId stands in for, as one
    ''' flat array with fields.Length values a record.
    ''' </summary>
    Friend Function showCurrentProcessFiles(ByVal startIndex As Integer, ByVal endIndex As Integer, ByVal fields() As String, ByVal userRefId As String) As String()
        Dim service = records()
        Dim standsInFor() As String = service.getQueryResult(sessionId(), "USER", {"DEPUTYFOR"}, "USERREFID=" & userRefId, 0, 1)
        Dim refIds As String = userRefId
        If standsInFor.Length > 0 AndAlso standsInFor(0) <> "" Then refIds &= "|" & standsInFor(0).Replace(vbLf, "|")
        Dim users() As String = service.getQueryResult(sessionId(), "USER", {"USERREFID", "USERLONGNAME"}, "USERREFID=" & refIds, 0, Integer.MaxValue)
        deputies = New Collection
        deputiesNames = New Collection
        For i = 0 To users.Length - 2 Step 2
            deputies.Add(users(i))
            deputiesNames.Add(users(i + 1), users(i))
        Next
        Return service.getQueryResult(sessionId(), DoRISSettings.DocumentTypeDV, fields, "VUSERID=" & refIds, startIndex, endIndex)
    End Function
End Class
