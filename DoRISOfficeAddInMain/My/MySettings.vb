Namespace My
    ''' <summary>The add-in's application settings.</summary>
    Friend NotInheritable Class MySettings
        Public Shared ReadOnly [Default] As New MySettings

        ''' <summary>
        ''' Fixed default address of the PlugIn service on the local host. WebService.connect
        ''' instead sets each proxy's Url from RootURL.
        ''' </summary>
        Public ReadOnly Property MIRESOutlookAddInTEST_localhost_PlugInService As String = "http://localhost:8080/webclient/services/PlugIn"
    End Class
End Namespace
