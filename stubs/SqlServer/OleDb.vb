' Stand-in for SQL Server's OLE DB access (System.Data.OleDb), compiled into the program where the
' OS is not Windows: Mono's OleDb throws NotImplementedException and no SQL Server runs there. It
' hands the program's SQL to SQLite through Mono.Data.Sqlite. "Data Source" names the folder that
' stands for the server and "Initial Catalog" the file <catalog>.db in it; a missing database fails
' to open. Parameters bind by position to ?, and T-SQL's "SELECT Top n" becomes "LIMIT n".
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Inherits ComponentModel.Component

        Friend Sqlite As SqliteConnection

        Public Property ConnectionString As String

        Public Sub Open()
            Dim builder As New Common.DbConnectionStringBuilder
            builder.ConnectionString = ConnectionString
            Dim file As String = IO.Path.Combine(CStr(builder("Data Source")), CStr(builder("Initial Catalog")) & ".db")
            Sqlite = New SqliteConnection("Data Source=" & file & ";FailIfMissing=True;Default Timeout=30")
            Sqlite.Open()
        End Sub

        Public Sub Close()
            If Sqlite IsNot Nothing Then Sqlite.Close()
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Close()
            MyBase.Dispose(disposing)
        End Sub

    End Class

    Public Class OleDbParameterCollection

        Friend ReadOnly Values As New List(Of Object)

        ''' <summary>
        ''' The name is ignored: OLE DB binds parameters by their position.
        ''' </summary>
        Public Sub AddWithValue(ByVal name As String, ByVal value As Object)
            Values.Add(value)
        End Sub

        Public Sub Clear()
            Values.Clear()
        End Sub

    End Class

    Public Class OleDbCommand
        Inherits ComponentModel.Component

        Public Property Connection As OleDbConnection
        Public Property CommandText As String
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Private Function CreateSqliteCommand() As SqliteCommand
            Dim cmd As SqliteCommand = Connection.Sqlite.CreateCommand()
            cmd.CommandText = Regex.Replace(CommandText, "^\s*SELECT\s+Top\s+(\d+)\s+(.*?);?\s*$", "SELECT $2 LIMIT $1", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            For Each value As Object In Parameters.Values
                cmd.Parameters.Add(New SqliteParameter With {.Value = value})
            Next
            Return cmd
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(CreateSqliteCommand())
        End Function

        Public Function ExecuteScalar() As Object
            Using cmd As SqliteCommand = CreateSqliteCommand()
                Return cmd.ExecuteScalar()
            End Using
        End Function

        Public Function ExecuteNonQuery() As Integer
            Using cmd As SqliteCommand = CreateSqliteCommand()
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

    End Class

    Public Class OleDbDataReader

        Private ReadOnly mCommand As SqliteCommand
        Private ReadOnly mReader As SqliteDataReader

        Friend Sub New(ByVal cmd As SqliteCommand)
            mCommand = cmd
            mReader = cmd.ExecuteReader()
        End Sub

        Public Function Read() As Boolean
            Return mReader.Read()
        End Function

        ''' <summary>
        ''' DBNull for a NULL column and a Byte array for a blob, as OLE DB gives them.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return mReader(name)
            End Get
        End Property

        Public Sub Close()
            mReader.Close()
            mCommand.Dispose()
        End Sub

    End Class

    Public Class OleDbDataAdapter
        Inherits ComponentModel.Component
    End Class

End Namespace
