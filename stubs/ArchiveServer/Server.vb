' Stand-in for the archive server and its web client: the HTTP listener, the SOAP services and the record page.
Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Text
Imports System.Xml

''' <summary>
''' Serves RootURL/services/PlugIn (uploadFile), RootURL/services/SOAP1 (addNew, addNewFile,
''' getQueryResult) and a page listing the records at RootURL/, on loopback, on background threads.
''' </summary>
Public Class Server
    Private Const NS As String = "http://services.webclient.doris.qualelio.com"
    Private Const SoapNS As String = "http://schemas.xmlsoap.org/soap/envelope/"
    Private ReadOnly port As Integer
    Private ReadOnly archive As Archive
    Private listener As HttpListener
    Private anyHost As Object()

    Public Sub New(port As Integer, dataFolder As String, seedFile As String)
        Me.port = port
        archive = New Archive(dataFolder, seedFile)
    End Sub

    Public ReadOnly Property RootURL As String
        Get
            Return "http://localhost:" & port & "/webclient"
        End Get
    End Property

    Public Sub Start()
        listener = New HttpListener
        listener.Prefixes.Add("http://localhost:" & port & "/")
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        AcceptAnyHost("AddPrefix")
        listener.BeginGetContext(AddressOf Accept, listener)
    End Sub

    Public Sub [Stop]()
        If listener Is Nothing Then Return
        AcceptAnyHost("RemovePrefix")
        anyHost = Nothing
        listener.Close()
        listener = Nothing
    End Sub

    ''' <summary>
    ''' A proxy request names its target host in the URI, and Mono's HttpListener serves it only when
    ''' a prefix names that host, while a "http://*:port/" prefix would listen on every address. So the
    ''' "*" prefix is added to (removed from) Mono's internal listener of the loopback socket itself.
    ''' Elsewhere (no such internals) only localhost and 127.0.0.1 are served.
    ''' </summary>
    Private Sub AcceptAnyHost(method As String)
        Dim flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static
        Dim runtime As Assembly = GetType(HttpListener).Assembly
        Dim manager As Type = runtime.GetType("System.Net.EndPointManager")
        If manager Is Nothing Then Return
        If anyHost Is Nothing Then
            Dim ports As Hashtable = DirectCast(manager.GetField("ip_to_endpoints", flags).GetValue(Nothing), Hashtable)(IPAddress.Loopback)
            Dim prefix As Object = Activator.CreateInstance(runtime.GetType("System.Net.ListenerPrefix"), flags, Nothing, New Object() {"http://*:" & port & "/"}, Nothing)
            anyHost = {ports(port), prefix}
        End If
        anyHost(0).GetType().GetMethod(method, flags).Invoke(anyHost(0), New Object() {anyHost(1), listener})
    End Sub

    ''' <summary>Takes one request on a pool thread and waits for the next; after Stop, EndGetContext throws.</summary>
    Private Sub Accept(result As IAsyncResult)
        Dim l As HttpListener = DirectCast(result.AsyncState, HttpListener)
        Dim context As HttpListenerContext
        Try
            context = l.EndGetContext(result)
            l.BeginGetContext(AddressOf Accept, l)
        Catch ex As Exception
            Return
        End Try
        Serve(context)
    End Sub

    ''' <summary>Answers one request by its path alone (a proxy request names some other host).</summary>
    Private Sub Serve(context As HttpListenerContext)
        Dim path As String = context.Request.Url.AbsolutePath.TrimEnd("/"c)
        Dim method As String = context.Request.HttpMethod
        Try
            If method = "GET" AndAlso path = "/webclient" Then
                Reply(context, 200, "text/html; charset=utf-8", archive.Page())
            ElseIf method = "POST" AndAlso (path = "/webclient/services/PlugIn" OrElse path = "/webclient/services/SOAP1") Then
                Reply(context, 200, "text/xml; charset=utf-8", Answer(path.Substring(path.LastIndexOf("/"c) + 1), context.Request.InputStream))
            Else
                Reply(context, 404, "text/plain; charset=utf-8", "Nicht gefunden / not found: " & path)
            End If
        Catch ex As ArchiveFault
            Reply(context, 500, "text/xml; charset=utf-8", Fault(ex.Message))
        Catch ex As Exception
            Reply(context, 500, "text/xml; charset=utf-8", Fault("Ungültige Anfrage / malformed request"))
        End Try
    End Sub

    ''' <summary>Runs the operation named by the body's first element; its children are the parameters.</summary>
    Private Function Answer(service As String, body As Stream) As String
        Dim doc As New XmlDocument
        doc.Load(body)
        Dim op As XmlElement = doc.GetElementsByTagName("Body", SoapNS)(0).ChildNodes.OfType(Of XmlElement)().First()
        Dim params As New Dictionary(Of String, List(Of String))
        For Each child As XmlElement In op.ChildNodes.OfType(Of XmlElement)()
            If Not params.ContainsKey(child.LocalName) Then params(child.LocalName) = New List(Of String)
            params(child.LocalName).Add(child.InnerText)
        Next
        Dim one = Function(name As String) If(params.ContainsKey(name), params(name)(0), Nothing)
        Dim many = Function(name As String) If(params.ContainsKey(name), params(name).ToArray(), New String() {})

        Dim user As ArchiveRecord = archive.SessionUser(one("soapSessionId"))
        Dim result As Object
        Select Case service & "." & op.LocalName
            Case "PlugIn.uploadFile"
                result = archive.Upload(one("fileName"), Convert.FromBase64String(one("file")))
            Case "SOAP1.addNew"
                result = archive.AddNew(user, one("docType"), many("names"), many("values"), Nothing)
            Case "SOAP1.addNewFile"
                result = archive.AddNew(user, one("docType"), many("names"), many("values"), If(one("fileName"), ""))
            Case "SOAP1.getQueryResult"
                result = archive.Query(one("docType"), many("fields"), one("condition"), CInt(one("startIndex")), CInt(one("endIndex")))
            Case Else
                Throw New ArchiveFault("Unbekannte Operation / unknown operation: " & op.LocalName)
        End Select

        Dim values As Object() = If(TypeOf result Is String(), DirectCast(result, Object()), New Object() {result})
        Return Envelope(Sub(w)
                            w.WriteStartElement(op.LocalName & "Response", NS)
                            For Each value As Object In values
                                w.WriteElementString(op.LocalName & "Return", NS, If(TypeOf value Is Boolean, If(CBool(value), "true", "false"), CStr(value)))
                            Next
                        End Sub)
    End Function

    Private Function Fault(text As String) As String
        Return Envelope(Sub(w)
                            w.WriteStartElement("soap", "Fault", SoapNS)
                            w.WriteElementString("faultcode", "soap:Server")
                            w.WriteElementString("faultstring", text)
                            ' With a detail the client throws SoapException, without it SoapHeaderException.
                            w.WriteElementString("detail", "")
                        End Sub)
    End Function

    ''' <summary>soap:Envelope/soap:Body around what writeBody writes; a CR in a value stays as &#xD;.</summary>
    Private Function Envelope(writeBody As Action(Of XmlWriter)) As String
        Dim text As New StringBuilder
        Using w As XmlWriter = XmlWriter.Create(text, New XmlWriterSettings With {.OmitXmlDeclaration = True, .NewLineHandling = NewLineHandling.Entitize})
            w.WriteStartElement("soap", "Envelope", SoapNS)
            w.WriteStartElement("soap", "Body", SoapNS)
            writeBody(w)
            w.WriteEndDocument()
        End Using
        Return text.ToString()
    End Function

    Private Sub Reply(context As HttpListenerContext, status As Integer, contentType As String, text As String)
        Dim bytes As Byte() = Encoding.UTF8.GetBytes(text)
        context.Response.StatusCode = status
        context.Response.ContentType = contentType
        context.Response.ContentLength64 = bytes.Length
        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
        context.Response.Close()
    End Sub
End Class
