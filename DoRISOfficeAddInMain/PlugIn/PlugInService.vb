' Calls a SOAP endpoint that takes a session id, a file name and the file's bytes and answers with
' a Boolean, either blocking or asynchronously. The constructor reads the endpoint address from
' application settings. The shadowed Url and UseDefaultCredentials properties share the
' useDefaultCredentialsSetExplicitly flag. Default credentials switched on automatically for a
' localhost endpoint are switched off again when the address moves to another host, unless the
' caller set them. Asynchronous calls finish in OnuploadFileOperationCompleted, which wraps the
' base results in uploadFileCompletedEventArgs and raises uploadFileCompleted.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace PlugIn
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="PlugInSoapBinding", [Namespace]:="http://services.webclient.doris.qualelio.com")>  _
    Public Class PlugInService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Created on the first asynchronous call and reused afterwards, so every asynchronous call
        ''' shares one completion delegate.
        ''' </summary>
        Private uploadFileOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while default credentials are the constructor's automatic choice for a local
        ''' address; any assignment through UseDefaultCredentials sets it true.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' The address comes from application settings and passes through the shadowed Url
            ' setter; a value that is not an absolute URI makes the Uri parse in
            ' IsLocalFileSystemWebService throw here.
            Me.Url = My.MySettings.Default.MIRESOutlookAddInTEST_localhost_PlugInService
            ' For a localhost address on port 1024 or above, default credentials are turned on but
            ' the flag stays false, so a later Url change may turn them off again.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Credentials are cleared only when all three conditions hold: the current address
                ' is local, the caller never set credentials, and the new address is not local.
                ' Example: moving from localhost on port 8080 to another host clears them, while
                ' moving between two local ports keeps them.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Marks the setting as the caller's choice, so later Url changes leave it alone.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        Public Event uploadFileCompleted As uploadFileCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://services.webclient.doris.qualelio.com", ResponseNamespace:="http://services.webclient.doris.qualelio.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function uploadFile(ByVal soapSessionId As String, ByVal fileName As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal file() As Byte) As <System.Xml.Serialization.XmlElementAttribute("uploadFileReturn")> Boolean
            ' Invoke serializes the three arguments into the wrapped request and returns the
            ' response parts; the first part holds the Boolean answer.
            Dim results() As Object = Me.Invoke("uploadFile", New Object() {soapSessionId, fileName, file})
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub uploadFileAsync(ByVal soapSessionId As String, ByVal fileName As String, ByVal file() As Byte)
            ' This overload carries no user state into the completion event.
            Me.uploadFileAsync(soapSessionId, fileName, file, Nothing)
        End Sub
        
        Public Overloads Sub uploadFileAsync(ByVal soapSessionId As String, ByVal fileName As String, ByVal file() As Byte, ByVal userState As Object)
            If (Me.uploadFileOperationCompleted Is Nothing) Then
                Me.uploadFileOperationCompleted = AddressOf Me.OnuploadFileOperationCompleted
            End If
            ' The user state comes back in the completion event arguments and is the key that
            ' CancelAsync matches on.
            Me.InvokeAsync("uploadFile", New Object() {soapSessionId, fileName, file}, Me.uploadFileOperationCompleted, userState)
        End Sub
        
        Private Sub OnuploadFileOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the outcome is dropped, including any error.
            If (Not (Me.uploadFileCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, error, cancellation flag and user state are copied across from the base
                ' completion arguments.
                RaiseEvent uploadFileCompleted(Me, New uploadFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' The Uri constructor throws for a string that is not an absolute URI.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' The host match ignores case, and only ports 1024 and up count as local, so localhost
            ' on port 80 returns false.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class uploadFileCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                ' Throws if the call failed or was cancelled, before the results array is read.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
End Namespace
