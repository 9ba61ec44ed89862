' Stand-in for the HILicence licence component. No licence key exists for it: every check refuses.
Public Class HILicence
    Public Function CheckLicence(licence As String, product As String, flag As Boolean) As Boolean
        Return False
    End Function

    Public Function Expired() As Boolean
        Return True
    End Function
End Class
