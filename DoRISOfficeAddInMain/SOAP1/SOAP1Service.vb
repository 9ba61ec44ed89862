Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace SOAP1

    ''' <summary>
    ''' Binds the proxy to the SOAP1SoapBinding of the given namespace. DebuggerStepThrough makes
    ''' the debugger step over its members.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="SOAP1SoapBinding", [Namespace]:="http://services.webclient.doris.qualelio.com")>  _
    Public Class SOAP1Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' No Url is set here. WebService.connect assigns RootURL &amp; "/services/SOAP1" and the
        ''' proxy, if any, before any call is made.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' Stores a new record of docType with the fields names(i) = values(i). Returns the new
        ''' record number, or the error text.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://services.webclient.doris.qualelio.com", ResponseNamespace:="http://services.webclient.doris.qualelio.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function addNew(ByVal soapSessionId As String, ByVal docType As String, <System.Xml.Serialization.XmlElementAttribute("names")> ByVal names() As String, <System.Xml.Serialization.XmlElementAttribute("values")> ByVal values() As String) As <System.Xml.Serialization.XmlElementAttribute("addNewReturn")> String
            ' Invoke finds this method by name and maps the array to its parameters by position,
            ' so the array order must match the signature. It sends a wrapped, literal SOAP
            ' request.
            Dim results() As Object = Me.Invoke("addNew", New Object() {soapSessionId, docType, names, values})
            ' The response's single addNewReturn element. WebService.errorText treats a numeric
            ' value as success and anything else as the error text.
            Return CType(results(0),String)
        End Function

        ''' <summary>
        ''' As addNew, the record holding the file uploaded before under fileName.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://services.webclient.doris.qualelio.com", ResponseNamespace:="http://services.webclient.doris.qualelio.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function addNewFile(ByVal soapSessionId As String, ByVal docType As String, <System.Xml.Serialization.XmlElementAttribute("names")> ByVal names() As String, <System.Xml.Serialization.XmlElementAttribute("values")> ByVal values() As String, ByVal fileName As String) As <System.Xml.Serialization.XmlElementAttribute("addNewFileReturn")> String
            ' Same as addNew, with fileName added as the fifth parameter. WebService.addDocument
            ' builds it as a new GUID, "_", and the local file name, e.g. "3f2…_report.docx".
            Dim results() As Object = Me.Invoke("addNewFile", New Object() {soapSessionId, docType, names, values, fileName})
            ' The addNewFileReturn value: the new record number or the error text.
            Return CType(results(0),String)
        End Function

        ''' <summary>
        ''' The values of fields for the records of docType from startIndex up to, not including,
        ''' endIndex that meet condition ("FIELD=v1|v2": a line of FIELD is one of the values), one
        ''' flat array with fields.Length values a record. docType "USER" reads the users.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://services.webclient.doris.qualelio.com", ResponseNamespace:="http://services.webclient.doris.qualelio.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getQueryResult(ByVal soapSessionId As String, ByVal docType As String, <System.Xml.Serialization.XmlElementAttribute("fields")> ByVal fields() As String, ByVal condition As String, ByVal startIndex As Integer, ByVal endIndex As Integer) As <System.Xml.Serialization.XmlElementAttribute("getQueryResultReturn")> String()
            ' WebService passes 0 and 1 to read one user record, and 0 and Integer.MaxValue to
            ' read all matching records. With fields {"USERREFID","USERLONGNAME"}, two records
            ' come back as four values: id, name, id, name.
            Dim results() As Object = Me.Invoke("getQueryResult", New Object() {soapSessionId, docType, fields, condition, startIndex, endIndex})
            ' The getQueryResultReturn elements as a flat string array; the caller splits it into
            ' records of fields.Length values.
            Return CType(results(0),String())
        End Function
    End Class

    ''' <summary>
    ''' Shared base for the per-operation completion arguments. It keeps the raw result array and
    ''' exposes its first element typed as T.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CompletedEventArgs(Of T)
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' The operation's raw return values. Only index 0 is ever read.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Passes the error, cancel flag and user state to AsyncCompletedEventArgs, which governs
        ''' what happens when Result is read.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As T
            Get
                ' Throws before the results are touched: a TargetInvocationException wrapping the
                ' error if the operation failed, or an InvalidOperationException if it was
                ' cancelled.
                Me.RaiseExceptionIfNecessary
                ' Converts the first value to T. For the Byte() subclasses this is the returned
                ' content; for the String() subclasses, a flat list of values.
                Return CType(Me.results(0),T)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Each subclass below only fixes T to its operation's return type (String, String() or Byte())
    ''' and forwards its constructor arguments unchanged.
    ''' </summary>
    Public Class modifyCompletedEventArgs
        Inherits CompletedEventArgs(Of String)
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class addNewCompletedEventArgs
        Inherits CompletedEventArgs(Of String)
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class addNewFileCompletedEventArgs
        Inherits CompletedEventArgs(Of String)
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class emailSendDocumentLinkCompletedEventArgs
        Inherits CompletedEventArgs(Of String)
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    ''' <summary>
    ''' T is String(), so Result yields the returned values as one array.
    ''' </summary>
    Public Class getDocumentCompletedEventArgs
        Inherits CompletedEventArgs(Of String())
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class getDokumentCompletedEventArgs
        Inherits CompletedEventArgs(Of String())
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    ''' <summary>
    ''' T is Byte(), so Result yields the returned bytes.
    ''' </summary>
    Public Class getFileCompletedEventArgs
        Inherits CompletedEventArgs(Of Byte())
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class getJDBCQueryResultCompletedEventArgs
        Inherits CompletedEventArgs(Of String())
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class getPDFCompletedEventArgs
        Inherits CompletedEventArgs(Of Byte())
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    ''' <summary>
    ''' Result is the same flat array that the synchronous getQueryResult returns.
    ''' </summary>
    Public Class getQueryResultCompletedEventArgs
        Inherits CompletedEventArgs(Of String())
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class

    Public Class modifyFileCompletedEventArgs
        Inherits CompletedEventArgs(Of String)
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
End Namespace
