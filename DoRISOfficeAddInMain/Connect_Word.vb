Imports Microsoft.Office.Interop

''' <summary>
''' What the Word add-in calls: each action works on the active document.
''' </summary>
Public Class Connect_Word
    Inherits Connect
    Implements Connect_Interface

    ''' <summary>
    ''' Returned by getAddInName and built into the header as "DoRIS MS Word Add-In " plus the
    ''' assembly version.
    ''' </summary>
    Private addInName As String = "MS Word Add-In"
    Private objWordApplication As Word.Application
    Private webserviceWord As Webservice_Word

    ''' <summary>
    ''' ActiveDocument is read inside the lambda, so the document used is the one active at the
    ''' moment runAction invokes it. No selection check is made beforehand.
    ''' </summary>
    Public Function copyDocumentToClipboard() As Boolean
        Return runAction(False, Function() webserviceWord.copyDocumentToClipboard(objWordApplication.ActiveDocument))
    End Function

    Public Function newDocument() As Boolean
        Return runAction(False, Function() webserviceWord.newDocument(objWordApplication.ActiveDocument))
    End Function

    ''' <summary>
    ''' True as runAction's first argument, matching newProcessFile in the other add-ins; the other
    ''' actions pass False.
    ''' </summary>
    Public Function newProcessFile() As Boolean
        Return runAction(True, Function() webserviceWord.createNewProcessWithDocument(objWordApplication.ActiveDocument))
    End Function

    Public Function addNewDocumentToProcess() As Boolean
        ' selectProcess() runs only when runAction invokes the lambda.
        Return runAction(False, Function() webserviceWord.newDocumentToProcessFile(objWordApplication.ActiveDocument, selectProcess()))
    End Function

    ''' <summary>
    ''' The web service is created before the application is stored. The Object argument is
    ''' converted to Word.Application on assignment, and header, shared by all add-ins, is
    ''' overwritten last.
    ''' </summary>
    Public Sub init(ByVal application As Object) Implements Connect_Interface.init
        webserviceWord = New Webservice_Word
        objWordApplication = application
        header = getHeader()
    End Sub

    Public Sub initBeforeAction() Implements Connect_Interface.initBeforeAction

    End Sub

    Public Function getAddInName() As String Implements Connect_Interface.getAddInName
        Return addInName
    End Function

    Public Function getAddInVersion() As String Implements Connect_Interface.getAddInVersion
        Return My.Application.Info.Version.ToString
    End Function

    Public Function getHeader() As String Implements Connect_Interface.getHeader
        Return "DoRIS " & getAddInName() & " " & getAddInVersion()
    End Function
End Class
