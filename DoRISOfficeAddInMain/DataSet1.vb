''' <summary>Holds the table frmFind lists the process files in.</summary>
Friend Class DataSet1
    Inherits DataSet

    Friend ReadOnly table As DataTable = Tables.Add("table")
End Class
