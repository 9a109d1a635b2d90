' Opens one shared OleDb connection to an Access (Jet) database and runs all reads and writes for
' QTUSER, QTDL, QTEVENT, QTEVENTRECORD, QTREGISTERKEY, QTMESSAGE, QTKEYIDKBN and QTDATAEDIT over
' it. MDB_Connect must open Db_cn before any other call. BeginTransaction stores Db_trn, and
' ExecuteSql and ExecuteSqlWithNumbers attach it to each command until CommitTransaction or
' RollbackTransaction clears it. The table methods join a fixed column list with WHERE and ORDER
' BY text. They double single quotes in text values and send numeric values as positional ?
' parameters through ExecuteSqlWithNumbers, so the argument order must follow the order of the ?
' marks. When a statement fails, both DataTable runners roll back any open transaction, show the
' error and end the application.
Imports System.Data.OleDb

Module mdlDataBase

    ''' <summary>
    ''' The single connection shared by every method here. It is created when the module is first
    ''' used, opened by MDB_Connect, and closed and disposed by MDB_Disconnect.
    ''' </summary>
    Public Db_cn As New OleDbConnection
    ''' <summary>
    ''' A module-level slot that ExecuteReader_SQL and ExecuteNonQuery_SQL overwrite with a new
    ''' command on each call. It does not hold the commands built by ExecuteSql or
    ''' ExecuteSqlWithNumbers.
    ''' </summary>
    Public Db_command As OleDbCommand
    ''' <summary>
    ''' Holds Nothing while no transaction is open. BeginTransaction sets it, and commit or rollback
    ''' resets it to Nothing. The two DataTable runners pass it to every command they create.
    ''' </summary>
    Public Db_trn As OleDbTransaction

#Region "共通SQL文"

#Region "SQL文-QTUSER-SELECT"
    ''' <summary>
    ''' Ends with a trailing space, so callers can append "WHERE ..." directly, as GetQTUSER does.
    ''' </summary>
    Private Const SQL_SELECT_QTUSER As String = "SELECT " & _
        "USERID, " & _
        "USERNM, " & _
        "USERPASSWORD, " & _
        "AUTH_USER, " & _
        "AUTH_REFER, " & _
        "AUTH_KEY, " & _
        "AUTH_DATA, " & _
        "AUTH_SETCHG, " & _
        "CRE_USERID, " & _
        "CRE_DATE " & _
        "FROM QTUSER "
#End Region

#Region "SQL文-QTUSER-INSERT"

    ''' <summary>
    ''' Ends with "VALUES ( ". InsertQTUSER appends ten values in this column order and the closing
    ''' parenthesis.
    ''' </summary>
    Private Const SQL_INSERT_QTUSER As String = "INSERT INTO QTUSER ( " & _
        "USERID, " & _
        "USERNM, " & _
        "USERPASSWORD, " & _
        "AUTH_USER, " & _
        "AUTH_REFER, " & _
        "AUTH_KEY, " & _
        "AUTH_DATA, " & _
        "AUTH_SETCHG, " & _
        "CRE_USERID, " & _
        "CRE_DATE " & _
        ") VALUES ( "

#End Region

#Region "SQL文-QTDL-SELECT"
    ''' <summary>
    ''' Has no trailing space. GetQTDL therefore starts its appended ORDER BY with a space.
    ''' </summary>
    Private Const SQL_SELECT_QTDL As String = "SELECT " & _
        "DL_ID, " & _
        "DL_NM, " & _
        "LAST_CONN_DATE " & _
        "FROM QTDL"

#End Region

#Region "SQL文-QTEVENT-SELECT"

    ''' <summary>
    ''' Has no trailing space. Both GetQTEVENT overloads start their appended clause with a space.
    ''' </summary>
    Private Const SQL_SELECT_QTEVENT As String = "SELECT " & _
        "EVENT_NO, " & _
        "EVENT_NM " & _
        "FROM QTEVENT"

#End Region

#Region "SQL文-QTEVENTRECORD-INSERT"

    ''' <summary>
    ''' InsertQTEVENTRECORD appends nine values in this column order and then the closing
    ''' parenthesis.
    ''' </summary>
    Private Const SQL_INSERT_QTEVENTRECORD As String = "INSERT INTO QTEVENTRECORD ( " & _
        "DL_ID, " & _
        "REC_DATE, " & _
        "CTRL_NO, " & _
        "EVENT_NO, " & _
        "KEY_ID, " & _
        "CRE_USERID, " & _
        "CRE_DATE, " & _
        "USERNM, " & _
        "DL_NM " & _
        ") VALUES ( "

#End Region

#Region "SQL文-QTEVENTRECORD-SELECT"

    ''' <summary>
    ''' GetRirekiChk and GetQTEVENTRECORD append a clause that starts with " WHERE".
    ''' </summary>
    Private Const SQL_SELECT_QTEVENTRECORD As String = "SELECT " & _
        "DL_ID, " & _
        "REC_NO, " & _
        "REC_DATE, " & _
        "CTRL_NO, " & _
        "EVENT_NO, " & _
        "KEY_ID, " & _
        "CRE_USERID, " & _
        "CRE_DATE " & _
        "FROM QTEVENTRECORD "

#End Region

#Region "SQL文-QTEVENTRECORD-SELECT(履歴照会用)"

    ''' <summary>
    ''' The join swaps event numbers 144 and 145 and matches every other number directly. A record
    ''' with EVENT_NO 144 gets the EVENT_NM of QTEVENT row 145, and the reverse.
    ''' GetQTEVENT(intEventNo) applies the same swap, so both lookups give the same name. LEFT JOIN
    ''' keeps records that have no matching event, with EVENT_NM null.
    ''' </summary>
    Private Const SQL_SELECT_QTEVENTRECORD_RIREKI As String = "SELECT " & _
        "QTEVENTRECORD.DL_ID, " & _
        "QTEVENTRECORD.DL_NM, " & _
        "QTEVENTRECORD.REC_NO, " & _
        "QTEVENTRECORD.REC_DATE, " & _
        "QTEVENTRECORD.CTRL_NO, " & _
        "QTEVENTRECORD.EVENT_NO, " & _
        "QTEVENTRECORD.KEY_ID, " & _
        "QTEVENTRECORD.CRE_USERID, " & _
        "QTEVENTRECORD.CRE_DATE, " & _
        "QTEVENTRECORD.USERNM, " & _
        "QTEVENT.EVENT_NM " & _
        "FROM QTEVENTRECORD LEFT JOIN QTEVENT ON QTEVENTRECORD.EVENT_NO = IIF(QTEVENT.EVENT_NO = 144, 145, IIF(QTEVENT.EVENT_NO = 145, 144, QTEVENT.EVENT_NO)) "

#End Region

#Region "SQL文-QTREGISTERKEY-SELECT"

    ''' <summary>
    ''' Ends with a trailing space so a WHERE clause can follow directly, as in GetQTREGISTERKEY.
    ''' </summary>
    Private Const SQL_SELECT_QTREGISTERKEY As String = "SELECT " & _
        "KEY_ID, " & _
        "KEY_IDKBN, " & _
        "CTRL_NO, " & _
        "RANK, " & _
        "EMP_CD, " & _
        "USERNM, " & _
        "USERSEX, " & _
        "REMARKS, " & _
        "CRE_USERID, " & _
        "CRE_DATE, " & _
        "IMG_FILEPATH " & _
        "FROM QTREGISTERKEY "

    ''' <summary>
    ''' LEFT JOIN keeps keys whose KEY_IDKBN has no QTKEYIDKBN row. For those keys KBNNM is null.
    ''' </summary>
    Private Const SQL_SELECT_QTREGISTERKEY_LIST As String = "SELECT " & _
        "QTREGISTERKEY.KEY_ID, " & _
        "QTREGISTERKEY.KEY_IDKBN, " & _
        "QTKEYIDKBN.KBNNM, " & _
        "QTREGISTERKEY.CTRL_NO, " & _
        "QTREGISTERKEY.RANK, " & _
        "QTREGISTERKEY.EMP_CD, " & _
        "QTREGISTERKEY.USERNM, " & _
        "QTREGISTERKEY.USERSEX, " & _
        "QTREGISTERKEY.REMARKS, " & _
        "QTREGISTERKEY.CRE_USERID, " & _
        "QTREGISTERKEY.CRE_DATE, " & _
        "QTREGISTERKEY.IMG_FILEPATH " & _
        "FROM QTREGISTERKEY LEFT JOIN QTKEYIDKBN ON QTREGISTERKEY.KEY_IDKBN = QTKEYIDKBN.KEY_IDKBN "

#End Region

#Region "SQL文-QTREGISTERKEY-INSERT"

    ''' <summary>
    ''' InsertQTREGISTERKEY appends eleven values in this column order and then the closing
    ''' parenthesis.
    ''' </summary>
    Private Const SQL_INSERT_QTREGISTERKEY As String = "INSERT INTO QTREGISTERKEY ( " & _
        "KEY_ID, " & _
        "KEY_IDKBN, " & _
        "CTRL_NO, " & _
        "RANK, " & _
        "EMP_CD, " & _
        "USERNM, " & _
        "USERSEX, " & _
        "REMARKS, " & _
        "CRE_USERID, " & _
        "CRE_DATE, " & _
        "IMG_FILEPATH " & _
        ") VALUES ( "

#End Region

#Region "SQL文-QTMESSAGE-SELECT"

    ''' <summary>
    ''' GetQTMESSAGE appends its WHERE clause directly after the trailing space.
    ''' </summary>
    Private Const SQL_SELECT_QTMESSAGE As String = "SELECT " & _
        "MESSAGE_SEQ, " & _
        "MESSAGE_BTN, " & _
        "MESSAGE_ICON, " & _
        "MESSAGE " & _
        "FROM QTMESSAGE "

#End Region

#Region "SQL文-QTKEYIDKBN-SELECT"

    ''' <summary>
    ''' Has no ORDER BY, so GetQTKEYIDKBNList returns rows in the order the database supplies them.
    ''' </summary>
    Private Const SQL_SELECT_QTKEYIDKBN As String = "SELECT " & _
        "KEY_IDKBN, " & _
        "KBNNM " & _
        "FROM QTKEYIDKBN "

#End Region

#Region "SQL文-QTDATAEDIT-SELECT"

    ''' <summary>
    ''' GetNextCtrlNo appends " WHERE RANK = ?" and an ORDER BY to this text.
    ''' </summary>
    Private Const SQL_SELECT_QTDATAEDIT As String = "SELECT " & _
        "KEY_ID, " & _
        "CTRL_NO, " & _
        "RANK " & _
        "FROM QTDATAEDIT "

#End Region

#Region "SQL文-QTDATAEDIT-SELECT(編集対象キー一覧取得)"

    ''' <summary>
    ''' Access needs parentheses around the first join before a second join can follow. QTDATAEDIT
    ''' rows with no matching QTREGISTERKEY row keep USERNM and KBNNM null.
    ''' </summary>
    Private Const SQL_SELECT_QTDATAEDIT_LIST As String = "SELECT " & _
        "QTDATAEDIT.KEY_ID, " & _
        "QTDATAEDIT.CTRL_NO, " & _
        "QTDATAEDIT.RANK, " & _
        "QTREGISTERKEY.USERNM, " & _
        "QTKEYIDKBN.KBNNM " & _
        "FROM (QTDATAEDIT LEFT JOIN QTREGISTERKEY ON QTDATAEDIT.KEY_ID = QTREGISTERKEY.KEY_ID) LEFT JOIN QTKEYIDKBN ON QTREGISTERKEY.KEY_IDKBN = QTKEYIDKBN.KEY_IDKBN "

#End Region

#End Region

#Region "データベース制御"

    ''' -------------------------------------------------------------------------
    ''' <summary>
    ''' Accessデータベースへ接続をする
    ''' </summary>
    ''' <param name="strMdbPath">データベースのパス</param>
    ''' <returns>成否(True:成功、False:失敗)</returns>
    ''' -------------------------------------------------------------------------
    Public Function MDB_Connect(ByVal strMdbPath As String) As Boolean

        ' Returns True once the connection opens. Any failure is rethrown to the caller rather
        ' than turned into False.
        Try

            Dim Str_User As String
            Dim Str_Pwd As String
            Dim Str_Cn As String

            Str_User = ""
            Str_Pwd = ""

            ' Builds a Jet 4.0 connection string. The data source path is wrapped in double
            ' quotes, and the user ID and database password are empty.
            Str_Cn = "Provider=""Microsoft.Jet.OLEDB.4.0"";"
            Str_Cn &= ("Data Source=""" + strMdbPath + """;")
            Str_Cn &= "User ID=" & Str_User & ";"
            Str_Cn &= "Jet OLEDB:Database Password=" & Str_Pwd

            Db_cn.ConnectionString = Str_Cn
            ' Opening Db_cn here is the precondition for every other method in the module.
            Db_cn.Open()

            Return True

        Catch ex As Exception

            Throw ex

        End Try

    End Function

    ''' -------------------------------------------------------------------------
    ''' <summary>
    ''' データベース接続を解除する
    ''' </summary>
    ''' <returns>成否(True:成功、False:失敗)</returns>
    ''' -------------------------------------------------------------------------
    Public Function MDB_Disconnect() As Boolean

        Try

            ' Closes and disposes the shared connection.
            If Db_cn IsNot Nothing Then
                Db_cn.Close()
                Db_cn.Dispose()
            End If

            Return True

        Catch ex As Exception

            Throw ex

        End Try

    End Function

    ''' -------------------------------------------------------------------------
    ''' <summary>
    ''' SQLを実行する(Select)
    ''' </summary>
    ''' <param name="sqlstr">SQL文</param>
    ''' <param name="Db_reader">データリーダー出力用</param>
    ''' <returns>成否(True:成功、False:失敗)</returns>
    ''' -------------------------------------------------------------------------
    Public Function ExecuteReader_SQL(ByVal sqlstr As String, ByRef Db_reader As OleDbDataReader) As Boolean

        ' Sets the return value to True up front, so the function returns True whenever no
        ' exception escapes.
        ExecuteReader_SQL = True

        Try

            ' The command is not bound to Db_trn. OleDb refuses to run such a command while the
            ' connection has a pending transaction, so call this only outside BeginTransaction and
            ' Commit/Rollback.
            Db_command = Db_cn.CreateCommand()
            Db_command.CommandText = sqlstr
            ' The reader goes back to the caller through the ByRef argument. The caller must close
            ' it before running another reader on Db_cn.
            Db_reader = Db_command.ExecuteReader()

            Db_command.Dispose()

        Catch ex As Exception

            Throw ex

        End Try

    End Function

    ''' -------------------------------------------------------------------------
    ''' <summary>
    ''' SQLを実行する(Insert、Update、Delete)
    ''' </summary>
    ''' <param name="sqlstr">SQL文</param>
    ''' <returns>成否(True:成功、False:失敗)</returns>
    ''' -------------------------------------------------------------------------
    Public Function ExecuteNonQuery_SQL(ByVal sqlstr As String) As Boolean

        Try

            ' The command is not bound to Db_trn either, so this method is for statements run
            ' while no transaction is pending.
            Db_command = Db_cn.CreateCommand()
            Db_command.CommandText = sqlstr
            Db_command.ExecuteNonQuery()

            Db_command.Dispose()

            Return True

        Catch ex As Exception

            Throw ex

        End Try

    End Function

    ''' -------------------------------------------------------------------------
    ''' <summary>
    ''' SQL実行
    ''' </summary>
    ''' <param name="sql">実行するSQL文</param>
    ''' <returns>Data.DataTable(実行結果)</returns>
    ''' <remarks>トランザクション管理、エラーメッセージ表示を行う</remarks>
    ''' -------------------------------------------------------------------------
    Public Function ExecuteSql(ByVal sql As String, Optional ByVal intTimeout As Integer = -1) As DataTable

        ' Runs any statement and returns its rows as a DataTable. For INSERT, UPDATE, DELETE or
        ' ALTER the table comes back empty but not Nothing, and callers read that as success.
        Dim dt As New DataTable

        Try

            ' The command is bound to both the shared connection and the current transaction.
            ' Db_trn is Nothing when no transaction is open.
            Dim dcd As New OleDbCommand(sql, Db_cn, Db_trn)
            ' A negative intTimeout keeps the provider's default timeout. Zero or more replaces it.
            If intTimeout > -1 Then
                dcd.CommandTimeout = intTimeout
            End If
            Dim da As New OleDbDataAdapter(dcd)
            ' Fill reads every row into dt. The adapter leaves the connection open or closed as it
            ' found it.
            da.Fill(dt)

            da.Dispose()
            dcd.Dispose()

        Catch ex As Exception

            ' On any failure, rolls back and clears the open transaction, shows the message and
            ' the full exception text, then stops the whole application with End.
            If Db_trn IsNot Nothing Then
                RollbackTransaction()
            End If

            dt = Nothing

            'エラーメッセージを表示する
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString, "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End

        End Try

        Return dt

    End Function

    ''' -------------------------------------------------------------------------
    ''' <summary>
    ''' 数値パラメータ付きSQL実行
    ''' </summary>
    ''' <param name="sql">実行するSQL文(数値は?で指定)</param>
    ''' <param name="numbers">?に順に割り当てる数値</param>
    ''' <returns>Data.DataTable(実行結果)</returns>
    ''' -------------------------------------------------------------------------
    Private Function ExecuteSqlWithNumbers(ByVal sql As String, ByVal ParamArray numbers() As Object) As DataTable

        ' Works like ExecuteSql but binds values to the ? marks in sql. Text values and fixed SQL
        ' stay in the statement string.
        Dim dt As New DataTable

        Try

            Dim dcd As New OleDbCommand(sql, Db_cn, Db_trn)
            For Each number As Object In numbers
                ' OleDb binds parameters by position, so the "?" name is ignored and the k-th
                ' value fills the k-th ?. Every value goes through CDbl. "12" becomes 12.0 and
                ' Nothing becomes 0, while non-numeric text raises InvalidCastException, which
                ' reaches the Catch below.
                dcd.Parameters.AddWithValue("?", CDbl(number))
            Next
            Dim da As New OleDbDataAdapter(dcd)
            da.Fill(dt)

            da.Dispose()
            dcd.Dispose()

        Catch ex As Exception

            If Db_trn IsNot Nothing Then
                RollbackTransaction()
            End If

            dt = Nothing

            'エラーメッセージを表示する
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString, "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End

        End Try

        Return dt

    End Function

    ''' -------------------------------------------------------------------------
    ''' <summary>
    ''' トランザクション開始
    ''' </summary>
    ''' -------------------------------------------------------------------------
    Public Sub BeginTransaction()

        Try

            ' Needs Db_cn to be open. The new transaction is held in Db_trn until
            ' CommitTransaction or RollbackTransaction.
            Db_trn = Db_cn.BeginTransaction

        Catch ex As Exception


            Throw ex

        End Try

    End Sub

    ''' -------------------------------------------------------------------------
    ''' <summary>
    ''' コミット
    ''' </summary>
    ''' -------------------------------------------------------------------------
    Public Sub CommitTransaction()

        Try

            ' When no transaction is open this does nothing.
            If Db_trn IsNot Nothing Then
                Db_trn.Commit()
            End If

        Catch ex As Exception

            Throw ex

        Finally
            ' Clears the transaction even when Commit throws, so later commands run outside any
            ' transaction.
            Db_trn = Nothing
        End Try

    End Sub

    ''' -------------------------------------------------------------------------
    ''' <summary>
    ''' ロールバック
    ''' </summary>
    ''' -------------------------------------------------------------------------
    Public Sub RollbackTransaction()

        Try

            ' When no transaction is open this does nothing. ExecuteSql and ExecuteSqlWithNumbers
            ' call it on failure.
            If Db_trn IsNot Nothing Then
                Db_trn.Rollback()
            End If

        Catch ex As Exception

            Throw ex

        Finally
            ' Clears the transaction even when Rollback throws, which lets BeginTransaction start
            ' a new one.
            Db_trn = Nothing
        End Try

    End Sub

#End Region

#Region "QTEVENT"
    ''' <summary>
    ''' QTEVENTを検索します
    ''' </summary>
    Public Function GetQTEVENT() As DataTable

        Dim dt As New DataTable

        Dim strQuery As String = ""

        strQuery = SQL_SELECT_QTEVENT

        ' Sorts by SORT_NO, a QTEVENT column that is not in the select list.
        strQuery &= " ORDER BY SORT_NO"

        '問合せ実行
        dt = ExecuteSql(strQuery)

        Return dt

    End Function

    ''' <summary>
    ''' QTEVENTを検索します
    ''' </summary>
    ''' <param name="intEventNo">イベント番号</param>
    Public Function GetQTEVENT(ByVal intEventNo As Integer) As DataTable

        Dim dt As New DataTable

        Dim strQuery As String = ""

        ' Mirrors the 144/145 swap in SQL_SELECT_QTEVENTRECORD_RIREKI. A request for event 144
        ' reads the row stored under 145, and the reverse.
        If intEventNo = 144 Then
            intEventNo = 145
        ElseIf intEventNo = 145 Then
            intEventNo = 144
        End If

        strQuery = SQL_SELECT_QTEVENT

        ' The integer is concatenated directly into the SQL text, which is possible only because
        ' the parameter type is Integer.
        strQuery &= " WHERE EVENT_NO = " & intEventNo

        '問合せ実行
        dt = ExecuteSql(strQuery)

        Return dt

    End Function

    ''' <summary>
    ''' QTEVENTからイベント名を取得します
    ''' </summary>
    Public Function GetQTEventNm(ByVal intEventNo As Integer) As String

        Dim dt As New DataTable

        Dim strEventNm As String = ""

        dt = GetQTEVENT(intEventNo)

        ' Returns "" when no QTEVENT row matches the number after the swap.
        If dt.Rows.Count > 0 Then

            strEventNm = dt.Rows(0).Item("EVENT_NM")

        End If

        Return strEventNm

    End Function

#End Region

#Region "QTDL"

    ''' <summary>
    ''' QTDLを検索します
    ''' </summary>
    Public Function GetQTDL() As DataTable

        Dim dt As New DataTable

        Dim strQuery As String = ""

        strQuery = SQL_SELECT_QTDL

        ' Orders the rows by DL_ID.
        strQuery &= " ORDER BY DL_ID"

        '問合せ実行
        dt = ExecuteSql(strQuery)

        Return dt

    End Function

    ''' <summary>
    ''' QTDLのレコードを削除します
    ''' </summary>
    ''' <param name="strDlId">端末ID</param>
    Public Function DeleteQTDL(ByVal strDlId As String) As Boolean

        Dim blnRet As Boolean = False

        Dim strQuery As String = ""

        ' The ? receives strDlId converted with CDbl, so DL_ID must be numeric text.
        strQuery = "DELETE FROM QTDL WHERE DL_ID = ?"

        ' Returns True once the delete has run. It does not report whether any row matched.
        If ExecuteSqlWithNumbers(strQuery, strDlId) Is Nothing Then
            blnRet = False
        Else
            blnRet = True
        End If

        Return blnRet

    End Function

    ''' <summary>
    ''' QTDLのレコードを追加します
    ''' </summary>
    ''' <param name="strDlId">端末ID</param>
    ''' <param name="strDlNm">端末名</param>
    ''' <param name="strDate">最終接続日時</param>
    Public Function InsertQTDL(ByVal strDlId As String, ByVal strDlNm As String, ByVal strDate As String) As Boolean

        Dim blnRet As Boolean = False

        Dim strQuery As String = ""

        ' Only DL_ID travels as a parameter. The name and the date go into the SQL text.
        strQuery = "INSERT INTO QTDL ( DL_ID, DL_NM, LAST_CONN_DATE ) VALUES ("

        strQuery &= "?,"
        ' Single quotes are doubled before quoting, so the name it's becomes 'it''s' in the SQL.
        strQuery &= "'" & Replace(strDlNm, "'", "''") & "',"

        ' An empty date stores NULL. Any other value is parsed with CDate and written as a #...#
        ' Jet date literal with seconds. Text that CDate cannot parse throws here, before any SQL
        ' runs.
        If strDate = "" Then
            strQuery &= "NULL)"
        Else
            strQuery &= "#" & CDate(strDate).ToString("yyyy/MM/dd HH:mm:ss") & "#)"
        End If

        If ExecuteSqlWithNumbers(strQuery, strDlId) Is Nothing Then
            blnRet = False
        Else
            blnRet = True
        End If

        Return blnRet

    End Function

    ''' <summary>
    ''' QTDLのレコードを更新します
    ''' </summary>
    ''' <param name="strOldDlId">端末ID</param>
    ''' <param name="strNewDlId">端末ID</param>
    ''' <param name="strDlNm">端末名</param>
    ''' <param name="strDate">最終接続日時</param>
    Public Function UpdateQTDL(ByVal strOldDlId As String, ByVal strNewDlId As String, ByVal strDlNm As String, ByVal strDate As String) As Boolean

        Dim blnRet As Boolean = False

        Dim strQuery As String = ""

        ' This statement has two ? marks: the first sets the new DL_ID and the second selects the
        ' row by the old one. That is why strNewDlId is passed before strOldDlId below.
        strQuery = "UPDATE QTDL SET DL_ID = ?, "

        strQuery &= "DL_NM = " & "'" & Replace(strDlNm, "'", "''") & "'"


        ' In VB, Nothing = "" is True, so Nothing must be tested first. Nothing leaves
        ' LAST_CONN_DATE untouched, "" sets it to NULL, and any other value sets the parsed date.
        If Not strDate Is Nothing Then

            If strDate = "" Then
                strQuery &= ", LAST_CONN_DATE = NULL"
            Else
                strQuery &= ", LAST_CONN_DATE = " & "#" & CDate(strDate).ToString("yyyy/MM/dd HH:mm:ss") & "#"
            End If

        End If


        strQuery &= " WHERE DL_ID = ?"

        If ExecuteSqlWithNumbers(strQuery, strNewDlId, strOldDlId) Is Nothing Then
            blnRet = False
        Else
            blnRet = True
        End If

        Return blnRet

    End Function

    ''' <summary>
    ''' QTDLの最終接続日時を更新します
    ''' </summary>
    ''' <param name="strDlId">端末ID</param>
    ''' <param name="strDate">最終接続日時</param>
    Public Function UpdateQTDLLastConnDate(ByVal strDlId As String, ByVal strDate As String) As Boolean

        Dim blnRet As Boolean = False

        Dim strQuery As String = ""

        ' An empty strDate clears LAST_CONN_DATE. Any other value is parsed with CDate and stored
        ' as a Jet date literal.
        If strDate = "" Then
            strQuery = "UPDATE QTDL SET LAST_CONN_DATE = NULL "
        Else
            strQuery = "UPDATE QTDL SET LAST_CONN_DATE = " & "#" & CDate(strDate).ToString("yyyy/MM/dd HH:mm:ss") & "# "
        End If

        strQuery &= "WHERE DL_ID = ?"

        If ExecuteSqlWithNumbers(strQuery, strDlId) Is Nothing Then
            blnRet = False
        Else
            blnRet = True
        End If

        Return blnRet

    End Function

    ''' <summary>
    ''' QTDLから端末名を取得します
    ''' </summary>
    ''' <param name="pstrDlId">端末ID</param>
    Public Function GetDlNm(ByVal pstrDlId As String) As String

        Dim dt As New DataTable

        Dim strQuery As String = ""
        Dim strDlNm As String = ""

        ' DL_ID is bound as a number through ExecuteSqlWithNumbers.
        strQuery = "SELECT DL_NM FROM QTDL WHERE DL_ID = ?"

        dt = ExecuteSqlWithNumbers(strQuery, pstrDlId)

        ' Returns "" when no row matches. The value is also passed through nvl with "".
        If dt.Rows.Count > 0 Then
            strDlNm = nvl(dt.Rows(0)("DL_NM"), "")
        End If

        Return strDlNm

    End Function

#End Region

#Region "QTUSER"

    ''' <summary>
    ''' QTUSERを検索します
    ''' </summary>
    Public Function GetQTUSER(ByVal pstrUserId As String) As DataTable

        Dim dt As New DataTable

        Dim strQuery As String = ""

        strQuery = SQL_SELECT_QTUSER
        ' Appends the clause straight after the constant's trailing space. The user ID is quoted
        ' with single quotes doubled.
        strQuery &= "WHERE USERID = '" & Replace(pstrUserId, "'", "''") & "'"

        dt = ExecuteSql(strQuery)

        Return dt

    End Function

    ''' <summary>
    ''' QTUSERを検索します
    ''' </summary>
    Public Function GetQTUSERList() As DataTable

        Dim dt As New DataTable

        Dim strQuery As String = ""

        strQuery = SQL_SELECT_QTUSER
        ' Orders all users by USERID.
        strQuery &= " ORDER BY USERID"

        dt = ExecuteSql(strQuery)

        Return dt

    End Function

    ''' <summary>
    ''' QTUSERからユーザーを削除します
    ''' </summary>
    ''' <param name="pstrUserId">ユーザーID</param>
    Public Function DeleteQTUSER(ByVal pstrUserId As String) As Boolean

        Dim strQuery As String = ""
        Dim blnRet As Boolean = False

        ' Returns True once the delete has run, even if no user matched.
        strQuery = "DELETE FROM QTUSER WHERE USERID = '" & Replace(pstrUserId, "'", "''") & "'"

        If ExecuteSql(strQuery) Is Nothing Then
            blnRet = False
        Else
            blnRet = True
        End If

        Return blnRet

    End Function

    ''' <summary>
    ''' QTUSERのレコードを追加します
    ''' </summary>
    ''' <param name="pUser">ユーザー情報</param>
    Public Function InsertQTUSER(ByVal pUser As gt_UserAuth) As Boolean

        Dim strQuery As String = ""
        Dim blnRet As Boolean = False

        strQuery = SQL_INSERT_QTUSER

        ' The text values are inlined in column order: USERID, USERNM and USERPASSWORD, each
        ' quoted with single quotes doubled.
        strQuery &= "'" & Replace(pUser.USERID, "'", "''") & "',"
        strQuery &= "'" & Replace(pUser.USERNM, "'", "''") & "',"
        strQuery &= "'" & Replace(pUser.USERPASSWORD, "'", "''") & "',"
        ' These five ? marks take AUTH_USER, AUTH_REFER, AUTH_KEY, AUTH_DATA and AUTH_SETCHG, in
        ' the order they are passed to ExecuteSqlWithNumbers below.
        strQuery &= "?,"
        strQuery &= "?,"
        strQuery &= "?,"
        strQuery &= "?,"
        strQuery &= "?,"
        strQuery &= "'" & Replace(pUser.CRE_USERID, "'", "''") & "',"
        ' CRE_DATE gets Jet's NOW, the database clock at insert time.
        strQuery &= "NOW)"

        If ExecuteSqlWithNumbers(strQuery, pUser.AUTH_USER, pUser.AUTH_REFER, pUser.AUTH_KEY, pUser.AUTH_DATA, pUser.AUTH_SETCHG) Is Nothing Then
            blnRet = False
        Else
            blnRet = True
        End If

        Return blnRet

    End Function

#End Region

#Region "登録キー"

#Region "QTREGISTERKEY処理"

    ''' <summary>
    ''' QTREGISTERKEYを検索します
    ''' </summary>
    ''' <param name="pstrKeyId">キーID</param>
    Public Function GetQTREGISTERKEY(ByVal pstrKeyId As String) As DataTable

        Dim dt As New DataTable

        Dim strQuery As String = ""

        strQuery = SQL_SELECT_QTREGISTERKEY
        ' KEY_ID is text, so it is quoted inline rather than bound as a number.
        strQuery &= "WHERE KEY_ID = '" & Replace(pstrKeyId, "'", "''") & "'"

        dt = ExecuteSql(strQuery)

        Return dt

    End Function

    ''' <summary>
    ''' QTREGISTERKEYとQTKEYIDKBNを検索します
    ''' </summary>
    ''' <param name="pstrWhere">Where制御</param>
    Public Function GetQTREGISTERKEY_LIST(ByVal pstrWhere As String) As DataTable

        ' Returns named keys first, then keys with USERNM = ''. Within each group rows are sorted
        ' by user name, then key ID. pstrWhere is inserted into both halves of a UNION.
        Dim dt As New DataTable

        Dim strQuery As String = ""

        strQuery = ""

        strQuery &= "SELECT "
        strQuery &= "A.KEY_ID, "
        strQuery &= "A.KEY_IDKBN, "
        strQuery &= "A.KBNNM, "
        strQuery &= "A.CTRL_NO, "
        strQuery &= "A.RANK, "
        strQuery &= "A.EMP_CD, "
        strQuery &= "A.USERNM, "
        strQuery &= "A.USERSEX, "
        strQuery &= "A.REMARKS, "
        strQuery &= "A.CRE_USERID, "
        strQuery &= "A.CRE_DATE ,"
        strQuery &= "A.IMG_FILEPATH "
        strQuery &= "FROM "
        strQuery &= "( "

        strQuery &= "SELECT "
        strQuery &= "1 AS SORTKEY, "
        strQuery &= "QTREGISTERKEY.KEY_ID, "
        strQuery &= "QTREGISTERKEY.KEY_IDKBN, "
        strQuery &= "QTKEYIDKBN.KBNNM, "
        strQuery &= "QTREGISTERKEY.CTRL_NO, "
        strQuery &= "QTREGISTERKEY.RANK, "
        strQuery &= "QTREGISTERKEY.EMP_CD, "
        strQuery &= "QTREGISTERKEY.USERNM, "
        strQuery &= "QTREGISTERKEY.USERSEX, "
        strQuery &= "QTREGISTERKEY.REMARKS, "
        strQuery &= "QTREGISTERKEY.CRE_USERID, "
        strQuery &= "QTREGISTERKEY.CRE_DATE, "
        strQuery &= "QTREGISTERKEY.IMG_FILEPATH "
        strQuery &= "FROM "
        strQuery &= "QTREGISTERKEY LEFT JOIN QTKEYIDKBN ON QTREGISTERKEY.KEY_IDKBN = QTKEYIDKBN.KEY_IDKBN "

        ' A non-empty pstrWhere must start with WHERE, because " AND ..." is appended after it.
        ' Its columns must be written as QTREGISTERKEY.x or QTKEYIDKBN.x. A NULL USERNM satisfies
        ' neither <> '' nor = '', so such rows appear in neither half.
        If pstrWhere = "" Then
            strQuery &= "WHERE "
            strQuery &= "QTREGISTERKEY.USERNM <> '' "
        Else
            strQuery &= pstrWhere & " AND QTREGISTERKEY.USERNM <> '' "
        End If

        ' Each half tags its rows with a constant SORTKEY, 1 for named keys and 2 for unnamed
        ' ones. The outer ORDER BY uses it to put the named keys first.
        strQuery &= "UNION "

        strQuery &= "SELECT "
        strQuery &= "2 AS SORTKEY, "
        strQuery &= "QTREGISTERKEY.KEY_ID, "
        strQuery &= "QTREGISTERKEY.KEY_IDKBN, "
        strQuery &= "QTKEYIDKBN.KBNNM, "
        strQuery &= "QTREGISTERKEY.CTRL_NO, "
        strQuery &= "QTREGISTERKEY.RANK, "
        strQuery &= "QTREGISTERKEY.EMP_CD, "
        strQuery &= "QTREGISTERKEY.USERNM, "
        strQuery &= "QTREGISTERKEY.USERSEX, "
        strQuery &= "QTREGISTERKEY.REMARKS, "
        strQuery &= "QTREGISTERKEY.CRE_USERID, "
        strQuery &= "QTREGISTERKEY.CRE_DATE, "
        strQuery &= "QTREGISTERKEY.IMG_FILEPATH "
        strQuery &= "FROM "
        strQuery &= "QTREGISTERKEY LEFT JOIN QTKEYIDKBN ON QTREGISTERKEY.KEY_IDKBN = QTKEYIDKBN.KEY_IDKBN "

        If pstrWhere = "" Then
            strQuery &= "WHERE "
            strQuery &= "QTREGISTERKEY.USERNM = '' "
        Else
            strQuery &= pstrWhere & " AND QTREGISTERKEY.USERNM = '' "
        End If

        ' The outer select lists A's columns without SORTKEY, so the result has the same column
        ' set as SQL_SELECT_QTREGISTERKEY_LIST.
        strQuery &= ") AS A "

        strQuery &= "ORDER BY "
        strQuery &= "SORTKEY , A.USERNM , A.KEY_ID"

        dt = ExecuteSql(strQuery)

        Return dt

    End Function

    ''' <summary>
    ''' QTREGISTERKEYから利用者名を取得します
    ''' </summary>
    ''' <param name="pstrKeyId">キーID</param>
    Public Function GetUserNm(ByVal pstrKeyId As String) As String

        Dim dt As New DataTable

        Dim strUserNm As String = ""

        ' Returns "" when the key is not registered.
        dt = GetQTREGISTERKEY(pstrKeyId)

        If dt.Rows.Count > 0 Then
            strUserNm = nvl(dt.Rows(0)("USERNM"), "")
        End If

        Return strUserNm

    End Function

    ''' <summary>
    ''' QTREGISTERKEYから利用者名とKEYIDKBN名を取得します
    ''' </summary>
    ''' <param name="pstrKeyId">キーID</param>
    Public Function GetUserNmKeyKbnNm(ByVal pstrKeyId As String) As String

        Dim dt As New DataTable

        Dim strQuery As String = ""
        Dim strUserNm As String = ""

        ' LEFT JOIN keeps keys whose category has no QTKEYIDKBN row.
        strQuery = " SELECT QTREGISTERKEY.USERNM, QTKEYIDKBN.KBNNM FROM QTREGISTERKEY LEFT JOIN QTKEYIDKBN ON QTREGISTERKEY.KEY_IDKBN = QTKEYIDKBN.KEY_IDKBN "
        strQuery &= " WHERE QTREGISTERKEY.KEY_ID = '" & Replace(pstrKeyId, "'", "''") & "'"

        dt = ExecuteSql(strQuery)

        ' A missing row or an empty name gives the fixed placeholder text. Otherwise the result is
        ' "name [category]": USERNM A with KBNNM B gives "A [B]", and a null KBNNM gives "A []".
        If dt.Rows.Count > 0 Then
            If nvl(dt.Rows(0)("USERNM"), "") = "" Then
                strUserNm = "未登録"
            Else
                strUserNm = nvl(dt.Rows(0)("USERNM"), "") & " [" & nvl(dt.Rows(0)("KBNNM"), "") & "]"
            End If
        Else
            strUserNm = "未登録"
        End If


        Return strUserNm

    End Function

    ''' <summary>
    ''' QTREGISTERKEYのレコードを追加します
    ''' </summary>
    ''' <param name="pRegistKey">登録キー情報</param>
    Public Function InsertQTREGISTERKEY(ByVal pRegistKey As gt_RegistKey) As Boolean

        Dim strQuery As String = ""
        Dim blnRet As Boolean = False


        strQuery = SQL_INSERT_QTREGISTERKEY

        ' KEY_ID, EMP_CD, USERNM, REMARKS, CRE_USERID and IMG_FILEPATH are inlined as quoted text
        ' with single quotes doubled.
        strQuery &= "'" & Replace(pRegistKey.KEY_ID, "'", "''") & "',"
        ' The four ? marks are KEY_IDKBN, CTRL_NO, RANK and USERSEX in that order, matching the
        ' argument order in the ExecuteSqlWithNumbers call below.
        strQuery &= "?,"
        strQuery &= "?,"

        strQuery &= "?,"

        strQuery &= "'" & Replace(pRegistKey.EMP_CD, "'", "''") & "',"
        strQuery &= "'" & Replace(pRegistKey.USERNM, "'", "''") & "',"
        strQuery &= "?,"
        strQuery &= "'" & Replace(pRegistKey.REMARKS, "'", "''") & "',"
        strQuery &= "'" & Replace(pRegistKey.CRE_USERID, "'", "''") & "',"
        ' CRE_DATE is filled by Jet's NOW at insert time.
        strQuery &= "NOW,"
        strQuery &= "'" & Replace(pRegistKey.IMG_FILEPATH, "'", "''") & "')"

        If ExecuteSqlWithNumbers(strQuery, pRegistKey.KEY_IDKBN, pRegistKey.CTRL_NO, pRegistKey.RANK, pRegistKey.USERSEX) Is Nothing Then
            blnRet = False
        Else
            blnRet = True
        End If

        Return blnRet

    End Function

    ''' <summary>
    ''' QTREGISTERKEYからキーを削除します
    ''' </summary>
    ''' <param name="pstrKeyId">キーID</param>
    Public Function DeleteQTREGISTERKEY(ByVal pstrKeyId As String) As Boolean

        Dim strQuery As String = ""
        Dim blnRet As Boolean = False

        ' Returns True once the delete has run, even if no key matched.
        strQuery = "DELETE FROM QTREGISTERKEY WHERE KEY_ID = '" & Replace(pstrKeyId, "'", "''") & "'"

        If ExecuteSql(strQuery) Is Nothing Then
            blnRet = False
        Else
            blnRet = True
        End If

        Return blnRet

    End Function

    ''' <summary>
    ''' QTREGISTERKEYに登録されたキーか調べます
    ''' </summary>
    ''' <param name="pstrKeyId">キーID</param>
    Public Function ChkQTREGISTERKEY(ByVal pstrKeyId As String) As Boolean

        Dim dt As New DataTable

        Dim blnRet As Boolean = False

        ' Returns True when at least one QTREGISTERKEY row has this KEY_ID.
        dt = GetQTREGISTERKEY(pstrKeyId)

        If dt.Rows.Count > 0 Then
            blnRet = True
        Else
            blnRet = False
        End If

        Return blnRet

    End Function

    ''' <summary>
    ''' QTREGISTERKEYからCTRL_Noを取得します
    ''' </summary>
    ''' <param name="pstrKeyId">キーID</param>
    Public Function GetCtrlNo(ByVal pstrKeyId As String) As String

        Dim dt As New DataTable

        Dim strCtrlNo As String = ""

        ' Returns the CTRL_NO of the first matching row, or "0" when the key is not registered.
        dt = GetQTREGISTERKEY(pstrKeyId)

        If dt.Rows.Count > 0 Then
            strCtrlNo = dt.Rows(0)("CTRL_NO")
        Else
            strCtrlNo = "0"
        End If


        Return strCtrlNo

    End Function

    ''' <summary>
    ''' QTREGISTERKEYから次のCTRL_Noを取得します
    ''' </summary>
    ''' <param name="pstrRank">所属ID</param>
    Public Function GetNextCtrlNo(ByVal pstrRank As String) As String

        Dim intCnt As Integer
        Dim intCtrlNo As Integer
        Dim intNowNo As Integer

        Dim dt As New DataTable

        Dim strQuery As String = ""

        intCnt = 0
        intCtrlNo = 0
        intNowNo = 0

        ' Despite the name, this reads QTDATAEDIT rows for the given RANK in ascending CTRL_NO
        ' order. pstrRank must be numeric text for the CDbl binding.
        strQuery = SQL_SELECT_QTDATAEDIT
        strQuery &= " WHERE RANK = ?"
        strQuery &= " ORDER BY CTRL_NO"

        dt = ExecuteSqlWithNumbers(strQuery, pstrRank)

        ' Zero CTRL_NOs are skipped. intNowNo advances while numbers run 1, 2, 3 and so on, and
        ' repeats are allowed. For 0, 1, 2, 2, 4 the 4 is neither 3 nor 2, so 3 is returned. If
        ' the first nonzero number is 3, the result is 1.
        For intCnt = 0 To dt.Rows.Count - 1

            intCtrlNo = dt.Rows(intCnt)("CTRL_NO")

            If intCtrlNo <> 0 Then

                If intCtrlNo = intNowNo + 1 OrElse intCtrlNo = intNowNo Then
                    intNowNo = intCtrlNo
                Else
                    ' Returns the first unused number in the run. The Integer is converted to the
                    ' String return type.
                    Return intNowNo + 1
                End If

            End If

        Next

        ' With no gap, the result is one past the last CTRL_NO read: 1, 2, 3 gives 4. No rows, or
        ' only zeros, gives 1.
        intCtrlNo = intCtrlNo + 1

        Return intCtrlNo

    End Function

#End Region

#Region "QTEVENTRECORD処理"

    ''' <summary>
    ''' QTEVENTRECORDのレコードを追加します
    ''' </summary>
    ''' <param name="pstrDlid">端末ID</param>
    ''' <param name="pstrCreUserId">操作者ID</param>
    ''' <param name="pRireki">履歴情報</param>
    Public Function InsertQTEVENTRECORD(ByVal pstrDlid As String, ByVal pstrCreUserId As String, ByVal pRireki As gt_Rireki) As Boolean

        Dim strQuery As String = ""
        Dim blnRet As Boolean = False


        strQuery = SQL_INSERT_QTEVENTRECORD

        ' The three ? marks are DL_ID, CTRL_NO and EVENT_NO, in the order passed below. A CTRL_NO
        ' that nvl maps to 0 is stored as 0.
        strQuery &= "?,"
        ' REC_DATE must be text that CDate can parse. It is written as a Jet date literal with
        ' seconds.
        strQuery &= "#" & CDate(pRireki.REC_DATE).ToString("yyyy/MM/dd HH:mm:ss") & "#,"
        strQuery = strQuery & "?,"
        strQuery &= "?,"
        strQuery &= "'" & Replace(pRireki.KEY_ID, "'", "''") & "',"
        strQuery &= "'" & Replace(pstrCreUserId, "'", "''") & "',"
        strQuery &= "NOW,"
        strQuery &= "'" & Replace(pRireki.USERNM, "'", "''") & "',"
        strQuery &= "'" & Replace(pRireki.DL_NM, "'", "''") & "')"

        If ExecuteSqlWithNumbers(strQuery, pstrDlid, nvl(pRireki.CTRL_NO, 0), pRireki.EVENT_NO) Is Nothing Then
            blnRet = False
        Else
            blnRet = True
        End If

        Return blnRet

    End Function

    ''' <summary>
    ''' QTEVENTRECORDから履歴情報を取得します
    ''' </summary>
    ''' <param name="pstrWhere">Where制御</param>
    Public Function GetRirekiInfo(ByVal pstrWhere As String) As DataTable

        Dim dt As New DataTable

        Dim strQuery As String = ""

        ' pstrWhere must be empty or start with WHERE. Both joined tables have an EVENT_NO column,
        ' so a condition on it must be written as QTEVENTRECORD.EVENT_NO or QTEVENT.EVENT_NO.
        strQuery = SQL_SELECT_QTEVENTRECORD_RIREKI
        strQuery &= pstrWhere

        ' Results come back in recording time order.
        strQuery &= " ORDER BY REC_DATE"

        dt = ExecuteSql(strQuery)

        Return dt

    End Function

    ''' <summary>
    ''' QTEVENTRECORDから履歴情報を取得します
    ''' </summary>
    ''' <param name="pstrDlId">端末ID</param>
    ''' <param name="pstrDate">日時</param>
    ''' <param name="pstrEventNo">イベント番号</param>
    ''' <param name="pstrKeyId">キーID</param>
    Public Function GetRirekiChk(ByVal pstrDlId As String, ByVal pstrDate As String, ByVal pstrEventNo As String, ByVal pstrKeyId As String) As Boolean

        Dim dt As New DataTable

        Dim strQuery As String = ""
        Dim blnRet As Boolean = False

        ' Returns True when a record already exists for the same DL_ID, the exact time to the
        ' second, EVENT_NO and key. Callers can use it to skip duplicate inserts.
        strQuery = SQL_SELECT_QTEVENTRECORD
        strQuery &= " WHERE DL_ID = ?"
        strQuery &= " AND REC_DATE = " & "#" & CDate(pstrDate).ToString("yyyy/MM/dd HH:mm:ss") & "#"
        strQuery &= " AND EVENT_NO = ?"

        ' An empty key ID matches records whose KEY_ID is either NULL or an empty string.
        If pstrKeyId = "" Then
            strQuery &= " AND (KEY_ID IS NULL OR KEY_ID = '')"
        Else
            strQuery &= " AND KEY_ID = '" & Replace(pstrKeyId, "'", "''") & "'"
        End If

        ' Bound in order: DL_ID first, then EVENT_NO. Both must be numeric text.
        dt = ExecuteSqlWithNumbers(strQuery, pstrDlId, pstrEventNo)

        If dt.Rows.Count > 0 Then
            blnRet = True
        Else
            blnRet = False
        End If


        Return blnRet

    End Function

    ''' <summary>
    ''' QTEVENTRECORDから履歴情報を取得します
    ''' </summary>
    ''' <param name="pstrDlId">端末ID</param>
    Public Function GetQTEVENTRECORD(ByVal pstrDlId As String) As DataTable

        Dim dt As New DataTable

        Dim strQuery As String = ""

        ' Returns every record for the given DL_ID, with no ordering.
        strQuery = SQL_SELECT_QTEVENTRECORD
        strQuery &= " WHERE DL_ID = ?"

        dt = ExecuteSqlWithNumbers(strQuery, pstrDlId)

        Return dt

    End Function

    ''' <summary>
    ''' QTEVENTRECORD.USERNMの列長(Byte値)を調べ、170でない場合変更します
    ''' </summary>
    Public Function UpdateUserNmSize() As Boolean

        Dim dt2 As New DataTable

        Dim strOctetLength As String
        Dim strQuery As String = ""
        Dim blnRet As Boolean = False

        blnRet = False
        ' The restriction array is catalog, schema, table. Passing Nothing for the first two
        ' returns the column rows of QTEVENTRECORD.
        dt2 = Db_cn.GetSchema("Columns", {Nothing, Nothing, "QTEVENTRECORD"}) 'テーブル"QTEVENTRECORD"のカラム情報

        strOctetLength = ""
        For n As Integer = 0 To dt2.Rows.Count - 1
            ' Takes the CHARACTER_OCTET_LENGTH reported for USERNM. If no USERNM column is found,
            ' strOctetLength stays "" and the ALTER below runs.
            If dt2.Rows(n).Item("COLUMN_NAME").ToString() = "USERNM" Then
                strOctetLength = dt2.Rows(n).Item("CHARACTER_OCTET_LENGTH").ToString()
                Exit For
            End If
        Next


        ' When the column already reports 170, nothing is changed and the function returns True.
        If strOctetLength = "170" Then
            Return True
        End If

        ' Widens USERNM to TEXT(85). This is a schema change, so it runs through ExecuteSql like
        ' any other statement.
        strQuery = "Alter Table QTEVENTRECORD Alter Column USERNM TEXT(85)"

        If ExecuteSql(strQuery) Is Nothing Then
            blnRet = False
        Else
            blnRet = True
        End If

        Return blnRet

    End Function

    ''' <summary>
    ''' QTEVENTの中身を間違っていた場合変更します
    ''' </summary>
    Public Function UpdateQTEVENT() As Boolean

        Dim blnRet As Boolean = False

        Dim strQuery As String = ""

        ' Each of the three updates matches only rows that still hold the older name. Running the
        ' function again changes nothing, and rows already renamed are left alone.
        strQuery = "UPDATE QTEVENT SET EVENT_NM = 'マネージャーカード開錠' "
        strQuery &= " WHERE EVENT_NO = 144 AND EVENT_NM = 'マスターカード開錠' "

        If ExecuteSql(strQuery) Is Nothing Then
            blnRet = False
        Else
            blnRet = True
        End If


        strQuery = "UPDATE QTEVENT SET EVENT_NM = 'マネージャーカード登録' "
        strQuery &= " WHERE EVENT_NO = 154 AND EVENT_NM = 'マスターカード登録' "

        If ExecuteSql(strQuery) Is Nothing Then
            blnRet = False
        Else
            blnRet = True
        End If


        strQuery = "UPDATE QTEVENT SET EVENT_NM = 'マネージャーカード削除' "
        strQuery &= " WHERE EVENT_NO = 159 AND EVENT_NM = 'マスターカード削除' "

        If ExecuteSql(strQuery) Is Nothing Then
            blnRet = False
        Else
            blnRet = True
        End If

        Return blnRet

    End Function

#End Region

#Region "QTMESSAGE処理"
    ''' <summary>
    ''' 表示メッセージの設定を取得します
    ''' </summary>
    ''' <param name="pintMsgSeq">メッセージ番号</param>
    Public Function GetQTMESSAGE(ByVal pintMsgSeq As Integer) As DataTable

        Dim dt As New DataTable

        Dim strQuery As String = ""

        strQuery = SQL_SELECT_QTMESSAGE
        ' The integer message number is concatenated directly into the WHERE clause.
        strQuery &= "WHERE MESSAGE_SEQ = " & pintMsgSeq

        dt = ExecuteSql(strQuery)

        Return dt

    End Function

#End Region

#Region "KEYIDKBN処理"
    ''' <summary>
    ''' QTKEYIDKBNのリストを取得します。
    ''' </summary>
    Public Function GetQTKEYIDKBNList() As DataTable

        Dim dt As New DataTable

        Dim strQuery As String = ""

        ' Returns every category row without filtering.
        strQuery = SQL_SELECT_QTKEYIDKBN

        dt = ExecuteSql(strQuery)

        Return dt

    End Function

#End Region

#Region "データ編集処理"

#Region "QTDATAEDIT処理"

    ''' <summary>
    ''' QTDATAEDITからレコードを取得します
    ''' </summary>
    ''' <param name="strWhere">Where制御</param>
    ''' <param name="intSort">並び順(0:所属・CTRL_NO・キーID、1:所属・キーID)</param>
    Public Function GetQTDATAEDITList(ByVal strWhere As String, Optional ByVal intSort As Integer = 0) As DataTable

        Dim dt As New DataTable

        Dim strQuery As String = ""

        ' strWhere is added after a space. It must be empty or start with WHERE and use qualified
        ' column names.
        strQuery = SQL_SELECT_QTDATAEDIT_LIST
        strQuery &= " " & strWhere

        ' intSort 0 orders by RANK, CTRL_NO, KEY_ID, and 1 orders by RANK, KEY_ID. Any other value
        ' adds no ORDER BY.
        If intSort = 0 Then
            strQuery &= " ORDER BY QTDATAEDIT.RANK, QTDATAEDIT.CTRL_NO, QTDATAEDIT.KEY_ID"
        ElseIf intSort = 1 Then
            strQuery &= " ORDER BY QTDATAEDIT.RANK, QTDATAEDIT.KEY_ID"
        End If

        dt = ExecuteSql(strQuery)

        Return dt

    End Function

    ''' <summary>
    ''' QTDATAEDITのレコードを全件削除します
    ''' </summary>
    Public Function DeleteQTDATAEDIT() As Boolean

        Dim strQuery As String = ""
        Dim blnRet As Boolean = False

        ' Without a WHERE clause, this removes every QTDATAEDIT row.
        strQuery = "DELETE FROM QTDATAEDIT "

        If ExecuteSql(strQuery) Is Nothing Then
            blnRet = False
        Else
            blnRet = True
        End If

        Return blnRet

    End Function

    ''' <summary>
    ''' QTDATAEDITからキーを削除します
    ''' </summary>
    ''' <param name="strKeyId">キーID</param>
    Public Function DeleteQTDATAEDIT(ByVal strKeyId As String) As Boolean

        Dim strQuery As String = ""
        Dim blnRet As Boolean = False

        ' Deletes only the rows whose KEY_ID matches. The key is quoted with single quotes
        ' doubled.
        strQuery = "DELETE FROM QTDATAEDIT WHERE KEY_ID = '" & Replace(strKeyId, "'", "''") & "'"

        If ExecuteSql(strQuery) Is Nothing Then
            blnRet = False
        Else
            blnRet = True
        End If

        Return blnRet

    End Function

    ''' <summary>
    ''' QTDATAEDITのレコードを追加します
    ''' </summary>
    ''' <param name="strKeyId">キーID</param>
    ''' <param name="strRank">所属ID</param>
    ''' <param name="strCtrlNo">CTRL_No</param>
    Public Function InsertQTDATAEDIT(ByVal strKeyId As String, ByVal strRank As String, ByVal strCtrlNo As String) As Boolean

        Dim strQuery As String = ""
        Dim blnRet As Boolean = False

        strQuery = "INSERT INTO QTDATAEDIT ( KEY_ID, CTRL_NO, RANK ) VALUES ("

        strQuery &= "'" & Replace(strKeyId, "'", "''") & "',"
        ' The first ? is CTRL_NO and the second is RANK. The signature takes strRank before
        ' strCtrlNo, but the call below passes strCtrlNo first to match the marks.
        strQuery &= "?,"
        strQuery &= "?)"

        If ExecuteSqlWithNumbers(strQuery, strCtrlNo, strRank) Is Nothing Then
            blnRet = False
        Else
            blnRet = True
        End If

        Return blnRet

    End Function

    ''' <summary>
    ''' QTDATAEDITに登録されたキーか調べます
    ''' </summary>
    ''' <param name="pstrKeyId">キーID</param>
    Public Function ChkQTDATAEDIT(ByVal pstrKeyId As String) As Boolean

        Dim dt As New DataTable

        Dim strWhere As String = ""
        Dim blnRet As Boolean = False


        blnRet = False
        ' Builds a qualified WHERE clause and reuses GetQTDATAEDITList, so the check runs through
        ' the same three-table join.
        strWhere = " WHERE QTDATAEDIT.KEY_ID = '" & Replace(pstrKeyId, "'", "''") & "' "
        dt = GetQTDATAEDITList(strWhere)

        If dt.Rows.Count > 0 Then
            blnRet = True
        Else
            blnRet = False
        End If


        Return blnRet

    End Function

#End Region

#End Region

#End Region

End Module
