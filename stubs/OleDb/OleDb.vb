' Stand-in for System.Data.OleDb with the Jet 4.0 provider (Microsoft.Jet.OLEDB.4.0), which exists only on
' Windows. It offers the members mdlDataBase calls and does the work in SQLite through Mono.Data.Sqlite: the
' database file named by the Jet connection string is an SQLite file, and the program's Jet SQL is rewritten
' where SQLite reads it differently (see JetSql.Translate). Dates are kept as text 'yyyy/MM/dd HH:mm:ss'.
Imports System.Data.Common
Imports System.Text
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Implements IDisposable

        Friend Sqlite As SqliteConnection

        Public Property ConnectionString As String = ""

        ''' <summary>Opens the file named by Data Source. Like Jet, it throws when the connection is already
        ''' open, when the file is missing and when the file is not a database.</summary>
        Public Sub Open()
            If Sqlite IsNot Nothing Then Throw New InvalidOperationException("The connection is already open.")
            Dim strPath As String = JetSql.DataSource(ConnectionString)
            If Not IO.File.Exists(strPath) Then Throw New IO.FileNotFoundException("Could not find file '" & strPath & "'.", strPath)
            JetSql.RegisterFunctions()
            Dim cn As New SqliteConnection(New SqliteConnectionStringBuilder With {.DataSource = strPath, .FailIfMissing = True}.ConnectionString)
            Try
                cn.Open()
                Using cmd As SqliteCommand = cn.CreateCommand()
                    cmd.CommandText = "SELECT count(*) FROM sqlite_master"
                    cmd.ExecuteScalar()
                End Using
            Catch ex As Exception
                cn.Dispose()
                Throw New InvalidOperationException("Unrecognized database format '" & strPath & "'.", ex)
            End Try
            Sqlite = cn
        End Sub

        Public Sub Close()
            If Sqlite IsNot Nothing Then
                Sqlite.Dispose()
                Sqlite = Nothing
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                Return If(Sqlite Is Nothing, ConnectionState.Closed, ConnectionState.Open)
            End Get
        End Property

        Public Function CreateCommand() As OleDbCommand
            Return New OleDbCommand("", Me, Nothing)
        End Function

        Public Function BeginTransaction() As OleDbTransaction
            Return New OleDbTransaction(RequireOpen().BeginTransaction())
        End Function

        ''' <summary>Only the "Columns" collection restricted by table name (the third value) is asked for.
        ''' A Jet TEXT(n) column holds n UCS-2 characters, so its CHARACTER_OCTET_LENGTH is 2n.</summary>
        Public Function GetSchema(ByVal collectionName As String, ByVal restrictionValues As String()) As DataTable
            Dim dt As New DataTable(collectionName)
            dt.Columns.Add("TABLE_NAME", GetType(String))
            dt.Columns.Add("COLUMN_NAME", GetType(String))
            dt.Columns.Add("ORDINAL_POSITION", GetType(Long))
            dt.Columns.Add("CHARACTER_OCTET_LENGTH", GetType(Long))
            Dim strTable As String = restrictionValues(2)
            Using cmd As SqliteCommand = RequireOpen().CreateCommand()
                cmd.CommandText = "SELECT name, type, cid FROM pragma_table_info(@table)"
                cmd.Parameters.Add(New SqliteParameter("@table", strTable))
                Using rd As SqliteDataReader = cmd.ExecuteReader()
                    Do While rd.Read()
                        Dim m = RegularExpressions.Regex.Match(rd.GetString(1), "^\s*(TEXT|CHAR|VARCHAR)\s*\(\s*(\d+)\s*\)", RegularExpressions.RegexOptions.IgnoreCase)
                        dt.Rows.Add(strTable, rd.GetString(0), rd.GetInt64(2) + 1, If(m.Success, CObj(2 * CLng(m.Groups(2).Value)), DBNull.Value))
                    Loop
                End Using
            End Using
            Return dt
        End Function

        Friend Function RequireOpen() As SqliteConnection
            If Sqlite Is Nothing Then Throw New InvalidOperationException("The connection is not open.")
            Return Sqlite
        End Function

    End Class

    Public Class OleDbTransaction
        Friend ReadOnly Inner As SqliteTransaction

        Friend Sub New(ByVal trn As SqliteTransaction)
            Inner = trn
        End Sub

        Public Sub Commit()
            Inner.Commit()
        End Sub

        Public Sub Rollback()
            Inner.Rollback()
        End Sub
    End Class

    ''' <summary>Values for the "?" markers, bound by position like Jet.</summary>
    Public Class OleDbParameterCollection
        Friend ReadOnly Values As New List(Of Object)

        Public Sub AddWithValue(ByVal parameterName As String, ByVal value As Object)
            Values.Add(value)
        End Sub
    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Private ReadOnly mConnection As OleDbConnection
        Private ReadOnly mTransaction As OleDbTransaction

        Public Property CommandText As String
        Public Property CommandTimeout As Integer = 30
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection, ByVal transaction As OleDbTransaction)
            CommandText = cmdText
            mConnection = connection
            mTransaction = transaction
        End Sub

        Friend Function Prepare() As SqliteCommand
            Dim cmd As SqliteCommand = mConnection.RequireOpen().CreateCommand()
            cmd.CommandText = JetSql.Translate(CommandText)
            cmd.CommandTimeout = CommandTimeout
            If mTransaction IsNot Nothing Then cmd.Transaction = mTransaction.Inner
            For Each value As Object In Parameters.Values
                cmd.Parameters.Add(New SqliteParameter() With {.Value = value})
            Next
            Return cmd
        End Function

        Public Function ExecuteNonQuery() As Integer
            Using cmd As SqliteCommand = Prepare()
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(Prepare())
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>Forward-only rows of one statement; the caller closes it.</summary>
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

        Default Public ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return mReader(name)
            End Get
        End Property

        Public Sub Close()
            mReader.Dispose()
            mCommand.Dispose()
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Implements IDisposable

        Private ReadOnly mCommand As OleDbCommand

        Public Sub New(ByVal selectCommand As OleDbCommand)
            mCommand = selectCommand
        End Sub

        ''' <summary>Runs the statement and adds its rows to the table; a statement without a result (INSERT,
        ''' UPDATE, DELETE) leaves it empty. A column takes the type of its values (String when all are NULL).</summary>
        Public Function Fill(ByVal dataTable As DataTable) As Integer
            Dim rows As New List(Of Object())
            Using cmd As SqliteCommand = mCommand.Prepare(), rd As SqliteDataReader = cmd.ExecuteReader()
                Do While rd.Read()
                    Dim values(rd.FieldCount - 1) As Object
                    rd.GetValues(values)
                    rows.Add(values)
                Loop
                For i As Integer = 0 To rd.FieldCount - 1
                    Dim t As Type = Nothing
                    For Each values As Object() In rows
                        If values(i) Is DBNull.Value Then Continue For
                        t = If(t Is Nothing OrElse t Is values(i).GetType(), values(i).GetType(), GetType(Object))
                    Next
                    Dim strName As String = rd.GetName(i)
                    If dataTable.Columns.Contains(strName) Then strName = "Expr" & (1000 + i)
                    dataTable.Columns.Add(strName, If(t, GetType(String)))
                Next
            End Using
            For Each values As Object() In rows
                dataTable.Rows.Add(values)
            Next
            Return rows.Count
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>Jet's connection strings and SQL, read for SQLite.</summary>
    Friend Module JetSql

        Private mRegistered As Boolean

        ''' <summary>The file of "Data Source", with Windows backslashes turned into slashes (SQLite is native
        ''' code and does not see MONO_IOMAP).</summary>
        Public Function DataSource(ByVal connectionString As String) As String
            Dim csb As New DbConnectionStringBuilder() With {.ConnectionString = connectionString}
            Return CStr(csb("Data Source")).Replace("\"c, "/"c)
        End Function

        Public Sub RegisterFunctions()
            If mRegistered Then Exit Sub
            SqliteFunction.RegisterFunction(GetType(JetFormat))
            mRegistered = True
        End Sub

        ''' <summary>Outside quoted text: #date# and #time# literals become text literals in the stored form, and
        ''' NOW / NOW() the local time in that form. IIF, LIKE '%..%', joins in parentheses and UNION in a derived
        ''' table read the same in SQLite; Format() is a registered function.</summary>
        Public Function Translate(ByVal sql As String) As String
            Dim sb As New StringBuilder()
            Dim i As Integer = 0
            Do While i < sql.Length
                Dim c As Char = sql(i)
                Dim j As Integer = i + 1
                If c = "'"c Then
                    Do While j < sql.Length AndAlso Not (sql(j) = "'"c AndAlso (j + 1 >= sql.Length OrElse sql(j + 1) <> "'"c))
                        j += If(sql(j) = "'"c, 2, 1)
                    Loop
                    j = Math.Min(j + 1, sql.Length)
                    sb.Append(sql, i, j - i)
                ElseIf c = "#"c AndAlso sql.IndexOf("#"c, j) > 0 Then
                    j = sql.IndexOf("#"c, j)
                    Dim strLit As String = sql.Substring(i + 1, j - i - 1)
                    Dim d As Date
                    If Date.TryParse(strLit, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.NoCurrentDateDefault, d) Then
                        strLit = d.ToString(If(strLit.Contains("/") OrElse strLit.Contains("-"), "yyyy/MM/dd HH:mm:ss", "HH:mm:ss"), Globalization.CultureInfo.InvariantCulture)
                    End If
                    sb.Append("'").Append(strLit.Replace("'", "''")).Append("'")
                    j += 1
                ElseIf Char.IsLetter(c) OrElse c = "_"c Then
                    Do While j < sql.Length AndAlso (Char.IsLetterOrDigit(sql(j)) OrElse sql(j) = "_"c)
                        j += 1
                    Loop
                    Dim strWord As String = sql.Substring(i, j - i)
                    If strWord.Equals("NOW", StringComparison.OrdinalIgnoreCase) AndAlso (i = 0 OrElse sql(i - 1) <> "."c) Then
                        Dim m = RegularExpressions.Regex.Match(sql.Substring(j), "^\s*\(\s*\)")
                        j += m.Length
                        strWord = "strftime('%Y/%m/%d %H:%M:%S','now','localtime')"
                    End If
                    sb.Append(strWord)
                Else
                    sb.Append(c)
                End If
                i = j
            Loop
            Return sb.ToString()
        End Function

    End Module

    ''' <summary>Jet's Format(value, format) for dates and times, e.g. Format(REC_DATE, 'HH:mm:ss').</summary>
    <SqliteFunction(Name:="FORMAT", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Friend Class JetFormat
        Inherits SqliteFunction

        Public Overrides Function Invoke(ByVal args() As Object) As Object
            If args(0) Is Nothing OrElse args(0) Is DBNull.Value Then Return DBNull.Value
            Dim d As Date
            If Date.TryParse(CStr(args(0)), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, d) Then
                Return d.ToString(CStr(args(1)), Globalization.CultureInfo.InvariantCulture)
            End If
            Return CStr(args(0))
        End Function
    End Class

End Namespace
