Partial Public Module mdlMain

#Region "　定数宣言　"

    '** INIファイル関連 **
    Public Const g_IniFileName As String = "quameNia_ACS.INI"  '** INIファイル名
    ''' <summary>
    ''' Unlike g_IniFileName, this begins with a backslash and names a Database subfolder, so it is
    ''' a relative path to append to a directory rather than a bare file name.
    ''' </summary>
    Public Const g_MdbFileName As String = "\Database\quameNia_ACS.Database" ' ** データベース名

    ''' <summary>
    ''' A bare file name like g_IniFileName; nothing in this module joins it to a folder.
    ''' </summary>
    Public Const g_AgreeFileName As String = "agree.txt"

    '運用モード名称
    Public Const STR_MODNAME_USER As String = "1:ユーザーモード"       '運用モード名（ユーザーモード）
    ''' <summary>
    ''' Each mode name starts with its mode number and a colon. Sorting the three strings as text
    ''' therefore keeps them in mode order 1, 2, 3.
    ''' </summary>
    Public Const STR_MODNAME_MST As String = "2:マスターモード"       '運用モード名（マスターモード）
    Public Const STR_MODNAME_MNG As String = "3:マネジメントモード"   '運用モード名（マネジメントモード）

    'カード名称
    Public Const STR_RANKNAME_USER As String = "ユーザーカード"            'ランク名（ユーザー）
    ''' <summary>
    ''' The master and manager ranks share the same display text, so a label alone cannot tell those
    ''' two card ranks apart.
    ''' </summary>
    Public Const STR_RANKNAME_MST As String = "Ｍカード"            'ランク名（マスター）
    Public Const STR_RANKNAME_MGR As String = "Ｍカード"            'ランク名（マネージャー）

    'メッセージシーケンス
    Public Const INT_MESSAGE_SEQ_1 As Integer = 1           'アプリケーションの開始に失敗しました。
    ''' <summary>
    ''' Each INT_MESSAGE_SEQ_n constant equals n, and its trailing comment gives the message kept
    ''' under that number. A %s marks a slot for inserted text; sequence 5 has three such slots.
    ''' </summary>
    Public Const INT_MESSAGE_SEQ_2 As Integer = 2           'データベースへの接続に失敗しました。管理者へご連絡ください。
    Public Const INT_MESSAGE_SEQ_3 As Integer = 3           'レジストリへの書き込みに失敗しました。
    Public Const INT_MESSAGE_SEQ_4 As Integer = 4           'INIファイル[%s] を読み込む事が出来ません
    Public Const INT_MESSAGE_SEQ_5 As Integer = 5           '%sの設定が行われていません。INIファイル「%s」に%sを設定してください。
    Public Const INT_MESSAGE_SEQ_6 As Integer = 6           'アプリケーションの初期化に失敗しました
    Public Const INT_MESSAGE_SEQ_7 As Integer = 7           'アプリケーションが既に起動しているため、起動できませんでした。
    Public Const INT_MESSAGE_SEQ_8 As Integer = 8           '入力エラー
    Public Const INT_MESSAGE_SEQ_9 As Integer = 9           'パスワードの入力エラー
    Public Const INT_MESSAGE_SEQ_10 As Integer = 10           'パスワード文字数不足。 4桁以上で10桁以下の文字数で入力してください。
    Public Const INT_MESSAGE_SEQ_11 As Integer = 11           '運用コードとは異なるパスワードで入力してください。
    Public Const INT_MESSAGE_SEQ_12 As Integer = 12           '点検ファイルの出力に失敗しました。
    Public Const INT_MESSAGE_SEQ_13 As Integer = 13           '対象カードが選択されていません。
    Public Const INT_MESSAGE_SEQ_14 As Integer = 14
    Public Const INT_MESSAGE_SEQ_15 As Integer = 15           'マスタパスワード削除のエラー
    Public Const INT_MESSAGE_SEQ_16 As Integer = 16           'マスターコード・ユーザーコード・入室管理カードの全データを消去してもよろしいですか？
    Public Const INT_MESSAGE_SEQ_17 As Integer = 17           'カードからの履歴データの収集時エラー
    Public Const INT_MESSAGE_SEQ_18 As Integer = 18           'カードからの履歴データの収集にタイムアウトが発生しました。
    Public Const INT_MESSAGE_SEQ_19 As Integer = 19           '処理を中止します。
    Public Const INT_MESSAGE_SEQ_20 As Integer = 20           '請求キーの初期化を実行しますか？
    Public Const INT_MESSAGE_SEQ_21 As Integer = 21           'マスターパスワードを初期化します。よろしいですか？
    Public Const INT_MESSAGE_SEQ_22 As Integer = 22           'ユーザーパスワードを初期化します。よろしいですか？
    Public Const INT_MESSAGE_SEQ_23 As Integer = 23           '選択されているカードは登録されていません。新たに登録しますか？
    Public Const INT_MESSAGE_SEQ_24 As Integer = 24           '対象カードの請求キーの選択されたフィールドの内容を初期化するのですか？
    Public Const INT_MESSAGE_SEQ_25 As Integer = 25           'ディスク容量不足
    Public Const INT_MESSAGE_SEQ_26 As Integer = 26           'デフォルトプリンタを設定後ご使用ください。
    Public Const INT_MESSAGE_SEQ_27 As Integer = 27           '管理台帳を印刷しました
    Public Const INT_MESSAGE_SEQ_28 As Integer = 28           '履歴データを印刷しました
    Public Const INT_MESSAGE_SEQ_29 As Integer = 29           '滅失処理後、カード使用者情報は消去されます。滅失処理を行ないますか？
    Public Const INT_MESSAGE_SEQ_30 As Integer = 30           '該当しないレコードが指定されました。
    Public Const INT_MESSAGE_SEQ_31 As Integer = 31           'カード使用者情報を消去します、よろしいですか？
    Public Const INT_MESSAGE_SEQ_32 As Integer = 32           '管理台帳が空です。
    Public Const INT_MESSAGE_SEQ_33 As Integer = 33           '指定した条件に該当するカードが見つかりませんでした。
    Public Const INT_MESSAGE_SEQ_34 As Integer = 34           '請求キーの検索 終了
    Public Const INT_MESSAGE_SEQ_35 As Integer = 35           '履歴データの検索 終了
    Public Const INT_MESSAGE_SEQ_36 As Integer = 36           'レコードが選択されていません。
    Public Const INT_MESSAGE_SEQ_37 As Integer = 37           '入室カードから請求キーを読込中です
    ''' <summary>
    ''' Carries the same trailing text as sequence 37 while keeping its own number, 38.
    ''' </summary>
    Public Const INT_MESSAGE_SEQ_38 As Integer = 38           '入室カードから請求キーを読込中です
    Public Const INT_MESSAGE_SEQ_39 As Integer = 39           'バージョンの取得
    Public Const INT_MESSAGE_SEQ_40 As Integer = 40           '動作モードの取得
    Public Const INT_MESSAGE_SEQ_41 As Integer = 41           '請求キーの取得
    Public Const INT_MESSAGE_SEQ_42 As Integer = 42           '動作モードの更新
    Public Const INT_MESSAGE_SEQ_43 As Integer = 43           '請求キーの更新
    Public Const INT_MESSAGE_SEQ_44 As Integer = 44           '印刷中
    Public Const INT_MESSAGE_SEQ_45 As Integer = 45           '作成ファイル名「%s」
    Public Const INT_MESSAGE_SEQ_46 As Integer = 46           'ＯＫ
    Public Const INT_MESSAGE_SEQ_47 As Integer = 47           'キャンセル


    'その他
    Public Const INT_DLMAXUSER_VER10 As Integer = 250       'DL最大ユーザー数（ファームウェア１．０対応）
    ''' <summary>
    ''' The firmware 1.1 limit of 1000 users is four times the 1.0 limit of 250. g_MaxUser below
    ''' starts at 0 and is tied to neither limit in this module.
    ''' </summary>
    Public Const INT_DLMAXUSER_VER11 As Integer = 1000      'DL最大ユーザー数（ファームウェア１．１対応）
    Public Const INT_RIREKI_KIJYUN As Integer = 200         'シリアルI/F受信基準時間
#End Region

#Region "　変数宣言　"
    ''' <summary>
    ''' Has no initializer, so it holds Nothing until some code assigns a form to it.
    ''' </summary>
    Public g_frmMain As frmMain

    '** 操作系 **
    Public g_PathName As String = My.Application.Info.DirectoryPath & "\"       '** INIファイルパス
    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so a length check, not an IsNothing check,
    ''' tells whether it has been set.
    ''' </summary>
    Public g_MdbPath As String = ""                                             '** データベースパス
    ''' <summary>
    ''' These flags all start False, so until code sets them the database counts as not connected
    ''' and nothing counts as edited.
    ''' </summary>
    Public g_blnConnectFlg As Boolean = False                   'データベース接続可否
    Public g_DlEditFlg As Boolean = False                       'DL編集有無
    Public g_UserEditFlg As Boolean = False                     '従業員情報編集有無

    Public g_SearchFlg As Boolean = False                       '검색 초기화

    ''' <summary>
    ''' Declared without bounds, so it is Nothing until ReDim or an assignment gives it elements.
    ''' Indexing it before then throws a NullReferenceException.
    ''' </summary>
    Public g_LoginUserAuth() As gt_UserAuth                     'ログインユーザー情報

    ''' <summary>
    ''' Holds a search condition as plain text and starts empty.
    ''' </summary>
    Public g_SearchSpdDbWhere As String = ""                    '検索条件
    Public g_AgreeFlg As Boolean = False

    ''' <summary>
    ''' Starts at 0, which matches neither INT_DLMAXUSER_VER10 (250) nor INT_DLMAXUSER_VER11 (1000),
    ''' until code assigns it.
    ''' </summary>
    Public g_MaxUser As Integer = 0

    ''' <summary>
    ''' Like g_LoginUserAuth, this array and g_Rireki are Nothing until sized. UBound on either
    ''' throws until then, and For Each over them throws a NullReferenceException.
    ''' </summary>
    Public g_Download() As gt_Download
    Public g_Rireki() As gt_Rireki


#End Region

End Module
