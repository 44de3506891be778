' Stand-in for SQL Server's SqlClient access, compiled into the program where the OS is not
' Windows: it opens the same SQLite files as the OLE DB stand-in (OleDb.vb) from the same
' "Data Source" and "Initial Catalog" keys.
Namespace Global.System.Data.SqlClient

    Public Class SqlConnection
        Inherits OleDb.OleDbConnection
    End Class

    Public Class SqlCommand
        Inherits ComponentModel.Component

        Public Property Connection As SqlConnection
    End Class

End Namespace
