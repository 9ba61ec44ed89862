Imports Outlook = Microsoft.Office.Interop.Outlook

''' <summary>
''' The add-in the host loads: it receives the Outlook Application and hands Outlook its ribbon.
''' </summary>
Public Class ThisAddIn
    Inherits Microsoft.Office.Tools.Outlook.OutlookAddInBase

    ''' <summary>
    ''' Set only in Initialize, so it is Nothing until the host has initialized the add-in.
    ''' </summary>
    Friend Application As Outlook.Application

    Public Sub New(ByVal factory As Microsoft.Office.Tools.Outlook.Factory, ByVal serviceProvider As IServiceProvider)
        MyBase.New(factory, serviceProvider)
        Globals.Factory = factory
    End Sub

    Protected Overrides Sub Initialize()
        MyBase.Initialize()
        ' Application is filled before Globals.ThisAddIn is set, so the add-in is published
        ' through Globals only once it holds its Application.
        Application = GetHostItem(Of Outlook.Application)(GetType(Outlook.Application), "Application")
        Globals.ThisAddIn = Me
    End Sub

    Protected Overrides Function CreateRibbonExtensibilityObject() As Microsoft.Office.Core.IRibbonExtensibility
        Dim ribbon As New Ribbon1
        ' The ribbon gets the Application field as it stands now, so Initialize must have run
        ' first, or init receives Nothing.
        ribbon.init(Application)
        Return ribbon
    End Function
End Class
