''' <summary>
''' Contract each add-in module implements: host setup, pre-action hook, identity strings.
''' </summary>
Interface Connect_Interface
    Sub init(ByVal application As Object)
    Sub initBeforeAction()
    Function getHeader() As String
    Function getAddInName() As String
    Function getAddInVersion() As String
End Interface
