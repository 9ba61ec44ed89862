' Stand-in for Office's core types (Microsoft.Office.Core) and the VSTO runtime
' (Microsoft.Office.Tools), which cannot be had here. The add-in base class gives the host a
' public way to start the add-in (RaiseStartup) and to get its ribbon (GetRibbonExtensibility).
Namespace Microsoft.Office.Core
    Public Enum MsoTriState
        msoTrue = -1
        msoFalse = 0
    End Enum

    Public Interface IRibbonExtensibility
        Function GetCustomUI(RibbonID As String) As String
    End Interface

    Public Interface IRibbonUI
    End Interface

    Public Interface IRibbonControl
        ReadOnly Property Id As String
        ReadOnly Property Tag As String
    End Interface
End Namespace

Namespace Microsoft.Office.Tools
    Public Class Factory
        Public Function GetRibbonFactory() As Ribbon.RibbonFactory
            Return New Ribbon.RibbonFactory
        End Function
    End Class

    Namespace Ribbon
        Public Class RibbonFactory
        End Class

        Public MustInherit Class RibbonCollectionBase
            Protected Sub New(factory As RibbonFactory)
            End Sub

            ''' <summary>One collection serves every window here.</summary>
            Protected Function GetRibbonContextCollection(Of T)(context As Object) As T
                Return CType(CObj(Me), T)
            End Function
        End Class
    End Namespace

    Namespace Outlook
        Public Class Factory
            Inherits Global.Microsoft.Office.Tools.Factory
        End Class

        Public Interface IFormRegion
        End Interface

        ''' <summary>No form regions exist here.</summary>
        Public MustInherit Class FormRegionCollectionBase
            Protected Sub New(list As IList(Of IFormRegion))
            End Sub
        End Class

        Public MustInherit Class OutlookAddInBase
            Private ReadOnly serviceProvider As IServiceProvider

            Public Event Startup As EventHandler

            ''' <summary>serviceProvider hands out the host items, such as the Outlook Application.</summary>
            Protected Sub New(factory As Factory, serviceProvider As IServiceProvider)
                Me.serviceProvider = serviceProvider
            End Sub

            Protected Overridable Sub Initialize()
            End Sub

            Protected Function GetHostItem(Of T)(type As Type, name As String) As T
                Return CType(serviceProvider.GetService(type), T)
            End Function

            Protected Overridable Function CreateRibbonExtensibilityObject() As Global.Microsoft.Office.Core.IRibbonExtensibility
                Return Nothing
            End Function

            ''' <summary>What the host does when it loads the add-in.</summary>
            Public Sub RaiseStartup()
                Initialize()
                RaiseEvent Startup(Me, EventArgs.Empty)
            End Sub

            Public Function GetRibbonExtensibility() As Global.Microsoft.Office.Core.IRibbonExtensibility
                Return CreateRibbonExtensibilityObject()
            End Function

            Public Function GetFormRegions() As IList(Of IFormRegion)
                Return New List(Of IFormRegion)
            End Function

            Public Function GetFormRegions(context As Object, type As Type) As FormRegionCollectionBase
                Return CType(Activator.CreateInstance(type, GetFormRegions()), FormRegionCollectionBase)
            End Function
        End Class
    End Namespace
End Namespace
