Imports Microsoft.Office.Interop

''' <summary>
''' What the PowerPoint add-in calls: each action works on the active presentation.
''' </summary>
Public Class Connect_PowerPoint
    Inherits Connect
    Implements Connect_Interface

    ''' <summary>
    ''' Returned by getAddInName and built into the header as "DoRIS MS PowerPoint Add-In " plus the
    ''' assembly version.
    ''' </summary>
    Private addInName As String = "MS PowerPoint Add-In"
    ''' <summary>
    ''' Not WithEvents: no PowerPoint events are handled. It is only read for ActivePresentation.
    ''' </summary>
    Private objPowerPointApplication As PowerPoint.Application
    Private webservicePowerPoint As Webservice_PowerPoint

    ''' <summary>
    ''' ActivePresentation is read inside the lambda, so the presentation used is the one active
    ''' when runAction invokes it. Unlike the Outlook actions, no selection check comes first.
    ''' </summary>
    Public Function copyDocumentToClipboard() As Boolean
        Return runAction(False, Function() webservicePowerPoint.copyDocumentToClipboard(objPowerPointApplication.ActivePresentation))
    End Function

    Public Function newDocument() As Boolean
        Return runAction(False, Function() webservicePowerPoint.newDocument(objPowerPointApplication.ActivePresentation))
    End Function

    ''' <summary>
    ''' Passes True as runAction's first argument, as the other newProcessFile methods do; the
    ''' remaining actions pass False.
    ''' </summary>
    Public Function newProcessFile() As Boolean
        Return runAction(True, Function() webservicePowerPoint.createNewProcessWithDocument(objPowerPointApplication.ActivePresentation))
    End Function

    Public Function addNewDocumentToProcess() As Boolean
        ' selectProcess() is called inside the lambda, only when runAction runs it.
        Return runAction(False, Function() webservicePowerPoint.newDocumentToProcessFile(objPowerPointApplication.ActivePresentation, selectProcess()))
    End Function

    ''' <summary>
    ''' Order matters: the service must exist before any action's lambda runs. The Object argument
    ''' is converted to PowerPoint.Application here. Setting header overwrites the shared
    ''' message-box title.
    ''' </summary>
    Public Sub init(ByVal application As Object) Implements Connect_Interface.init
        webservicePowerPoint = New Webservice_PowerPoint
        objPowerPointApplication = application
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
