' Stand-in for JRO (Jet Replication Objects 2.6, a COM library): JetEngine.CompactDatabase, which the backup and
' restore use to write a compacted copy of a database. Here the databases are SQLite files (see stubs/OleDb),
' copied with VACUUM INTO.
Imports Mono.Data.Sqlite

Namespace Global.JRO

    Public Interface IJetEngine
        Sub CompactDatabase(ByVal SourceConnection As String, ByVal Destconnection As String)
    End Interface

    Public Class JetEngine
        Implements IJetEngine

        ''' <summary>Both arguments are Jet connection strings. Like Jet, it fails when the destination exists.</summary>
        Public Sub CompactDatabase(ByVal SourceConnection As String, ByVal Destconnection As String) Implements IJetEngine.CompactDatabase
            Dim strDest As String = Global.System.Data.OleDb.JetSql.DataSource(Destconnection)
            If IO.File.Exists(strDest) Then Throw New IO.IOException("Database '" & strDest & "' already exists.")
            Using cn As New Global.System.Data.OleDb.OleDbConnection With {.ConnectionString = SourceConnection}
                cn.Open()
                Using cmd As SqliteCommand = cn.Sqlite.CreateCommand()
                    cmd.CommandText = "VACUUM INTO @dest"
                    cmd.Parameters.Add(New SqliteParameter("@dest", strDest))
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

    End Class

End Namespace
