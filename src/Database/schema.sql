-- Schema and first data of the program's database (<exe dir>\Database\, the file named by g_MdbFileName), kept as text.
-- The build makes the database file from this when it is missing (see the vbproj). It is an SQLite file that the
-- Jet stand-in (stubs/OleDb) opens. Dates are text 'yyyy/MM/dd HH:mm:ss'; text compares without case, like Jet.
PRAGMA foreign_keys = OFF;
BEGIN;

CREATE TABLE QTUSER (
    USERID       TEXT(20) COLLATE NOCASE NOT NULL PRIMARY KEY,
    USERNM       TEXT(50) COLLATE NOCASE,
    USERPASSWORD TEXT(20),
    AUTH_USER    INTEGER NOT NULL DEFAULT 0,
    AUTH_REFER   INTEGER NOT NULL DEFAULT 0,
    AUTH_KEY     INTEGER NOT NULL DEFAULT 0,
    AUTH_DATA    INTEGER NOT NULL DEFAULT 0,
    AUTH_SETCHG  INTEGER NOT NULL DEFAULT 0,
    CRE_USERID   TEXT(20) COLLATE NOCASE,
    CRE_DATE     TEXT(19)
);

CREATE TABLE QTDL (
    DL_ID          INTEGER NOT NULL PRIMARY KEY,
    DL_NM          TEXT(50) COLLATE NOCASE,
    LAST_CONN_DATE TEXT(19)
);

CREATE TABLE QTEVENT (
    EVENT_NO INTEGER NOT NULL PRIMARY KEY,
    EVENT_NM TEXT(50) COLLATE NOCASE,
    SORT_NO  INTEGER
);

CREATE TABLE QTEVENTRECORD (
    REC_NO     INTEGER PRIMARY KEY AUTOINCREMENT,
    DL_ID      INTEGER,
    REC_DATE   TEXT(19),
    CTRL_NO    INTEGER,
    EVENT_NO   INTEGER,
    KEY_ID     TEXT(16) COLLATE NOCASE,
    CRE_USERID TEXT(20) COLLATE NOCASE,
    CRE_DATE   TEXT(19),
    USERNM     TEXT(85) COLLATE NOCASE,
    DL_NM      TEXT(50) COLLATE NOCASE
);

CREATE TABLE QTREGISTERKEY (
    KEY_ID       TEXT(16) COLLATE NOCASE NOT NULL PRIMARY KEY,
    KEY_IDKBN    INTEGER,
    CTRL_NO      INTEGER,
    RANK         INTEGER,
    EMP_CD       TEXT(20) COLLATE NOCASE,
    USERNM       TEXT(50) COLLATE NOCASE,
    USERSEX      INTEGER,
    REMARKS      TEXT(255) COLLATE NOCASE,
    CRE_USERID   TEXT(20) COLLATE NOCASE,
    CRE_DATE     TEXT(19),
    IMG_FILEPATH TEXT(255) COLLATE NOCASE
);

CREATE TABLE QTMESSAGE (
    MESSAGE_SEQ  INTEGER NOT NULL PRIMARY KEY,
    MESSAGE_BTN  TEXT(2),
    MESSAGE_ICON TEXT(1),
    MESSAGE      TEXT(255)
);

CREATE TABLE QTKEYIDKBN (
    KEY_IDKBN INTEGER NOT NULL PRIMARY KEY,
    KBNNM     TEXT(50) COLLATE NOCASE
);

CREATE TABLE QTDATAEDIT (
    KEY_ID  TEXT(16) COLLATE NOCASE,
    CTRL_NO INTEGER,
    RANK    INTEGER
);

-- First administrator: user ID 1, password 1, every permission.
INSERT INTO QTUSER VALUES ('1', '管理者', '1', 1, 1, 1, 1, 1, '1', '2000/01/01 00:00:00');

-- The initial door lock 0000 (it cannot be deleted).
INSERT INTO QTDL VALUES (0, '初期ドアロック', NULL);

-- Key kinds; 99 is stored when none is chosen.
INSERT INTO QTKEYIDKBN VALUES (1, 'カードキー');
INSERT INTO QTKEYIDKBN VALUES (2, 'タグキー');
INSERT INTO QTKEYIDKBN VALUES (3, 'リストバンドキー');
INSERT INTO QTKEYIDKBN VALUES (4, 'シールキー');
INSERT INTO QTKEYIDKBN VALUES (99, 'その他');

-- Events as the lock reports them (GetRireki). Codes 145/146, 154/155, 159/160 carry a key; A5 becomes
-- 165/169/170 (mode 1/2/3), A6 becomes 171/166. The history shows row 144's name for code 145 and row 145's
-- for code 144. Rows 144, 154 and 159 carry the old names that UpdateQTEVENT corrects at start.
INSERT INTO QTEVENT VALUES (144, 'マスターカード開錠', 1);
INSERT INTO QTEVENT VALUES (146, 'ユーザーカード開錠', 2);
INSERT INTO QTEVENT VALUES (145, '暗証番号開錠', 3);
INSERT INTO QTEVENT VALUES (147, '施錠', 4);
INSERT INTO QTEVENT VALUES (148, '暗証番号エラー', 5);
INSERT INTO QTEVENT VALUES (149, '電池残量低下', 6);
INSERT INTO QTEVENT VALUES (150, 'カード認証エラー', 7);
INSERT INTO QTEVENT VALUES (154, 'マスターカード登録', 8);
INSERT INTO QTEVENT VALUES (155, 'ユーザーカード登録', 9);
INSERT INTO QTEVENT VALUES (159, 'マスターカード削除', 10);
INSERT INTO QTEVENT VALUES (160, 'ユーザーカード削除', 11);
INSERT INTO QTEVENT VALUES (161, '時刻設定', 12);
INSERT INTO QTEVENT VALUES (162, 'ドアロックID変更', 13);
INSERT INTO QTEVENT VALUES (163, 'ドアロック初期化', 14);
INSERT INTO QTEVENT VALUES (165, 'ユーザーモードに変更', 15);
INSERT INTO QTEVENT VALUES (169, 'マスターモードに変更', 16);
INSERT INTO QTEVENT VALUES (170, 'マネジメントモードに変更', 17);
INSERT INTO QTEVENT VALUES (171, '管理者パスワード変更', 18);
INSERT INTO QTEVENT VALUES (166, '使用者パスワード変更', 19);

-- Messages (OutputMESSAGE / GetMESSAGE). MESSAGE_BTN: OK or YN (the caller compares the answer with Yes/No).
-- MESSAGE_ICON: I information, W warning (OK); Q question (YN). %s1, %s2, ... are the caller's values.
INSERT INTO QTMESSAGE VALUES (1, 'OK', 'W', '%s1が入力されていません。');
INSERT INTO QTMESSAGE VALUES (2, 'OK', 'W', '%s1は登録できません。');
INSERT INTO QTMESSAGE VALUES (3, 'OK', 'I', '%s1が完了しました。');
INSERT INTO QTMESSAGE VALUES (4, 'YN', 'Q', '%s1は既に登録されています。上書きしますか？');
INSERT INTO QTMESSAGE VALUES (5, 'YN', 'Q', 'プログラムを終了しますか？');
INSERT INTO QTMESSAGE VALUES (6, 'OK', 'W', '%s1は削除できません。');
INSERT INTO QTMESSAGE VALUES (7, 'OK', 'W', '既に起動されています。');
INSERT INTO QTMESSAGE VALUES (8, 'YN', 'Q', '%s1を削除します。よろしいですか？');
INSERT INTO QTMESSAGE VALUES (9, 'OK', 'W', '入力内容に誤りがあります。');
INSERT INTO QTMESSAGE VALUES (10, 'OK', 'W', '%s1を変更できませんでした。');
INSERT INTO QTMESSAGE VALUES (11, 'YN', 'Q', '%s1を変更します。よろしいですか？');
INSERT INTO QTMESSAGE VALUES (12, 'OK', 'W', '%s1の値が正しくありません。');
INSERT INTO QTMESSAGE VALUES (13, 'OK', 'W', '%s1が現在の値と同じです。');
INSERT INTO QTMESSAGE VALUES (14, 'OK', 'W', '%s1は%s2で入力してください。');
INSERT INTO QTMESSAGE VALUES (15, 'YN', 'Q', 'モードを変更すると、ドアロックの設定とカギ情報は初期化されます。よろしいですか？');
INSERT INTO QTMESSAGE VALUES (16, 'YN', 'Q', 'ドアロックの設定とカギ情報を初期化します。よろしいですか？');
INSERT INTO QTMESSAGE VALUES (17, 'OK', 'W', '%s1の初期化ができませんでした。');
INSERT INTO QTMESSAGE VALUES (18, 'OK', 'I', '%s1がありません。');
INSERT INTO QTMESSAGE VALUES (19, 'OK', 'I', 'ドアロックから履歴を取得しました。');
INSERT INTO QTMESSAGE VALUES (20, 'OK', 'W', '%s1には%s2より%s3の値を入力してください。');
INSERT INTO QTMESSAGE VALUES (21, 'OK', 'I', '%s1件のデータがありました。表示されているデータを確認してください。');
INSERT INTO QTMESSAGE VALUES (22, 'YN', 'Q', '一覧をクリアします。よろしいですか？');
INSERT INTO QTMESSAGE VALUES (23, 'OK', 'W', '%s1するデータがありません。');
INSERT INTO QTMESSAGE VALUES (24, 'OK', 'W', 'チェックされた行がありません。');
INSERT INTO QTMESSAGE VALUES (25, 'YN', 'Q', 'チェックされた行を%s1します。よろしいですか？');
INSERT INTO QTMESSAGE VALUES (26, 'OK', 'I', '削除が完了しました。');
INSERT INTO QTMESSAGE VALUES (27, 'OK', 'I', '%s1を印刷しました。');
INSERT INTO QTMESSAGE VALUES (28, 'OK', 'W', '%s1をドアロックに登録できませんでした。');
INSERT INTO QTMESSAGE VALUES (29, 'OK', 'W', '%s1と確認用の%s1が一致しません。');
INSERT INTO QTMESSAGE VALUES (30, 'OK', 'W', '%s1の管理番号が重複しています。');
INSERT INTO QTMESSAGE VALUES (31, 'OK', 'W', '%s1が指定されていません。%s2を選択してください。');
INSERT INTO QTMESSAGE VALUES (32, 'YN', 'Q', '%s1を実行します。よろしいですか？');
INSERT INTO QTMESSAGE VALUES (33, 'YN', 'Q', '%s1を実行します。現在のデータは置き換えられます。よろしいですか？');
INSERT INTO QTMESSAGE VALUES (34, 'OK', 'W', '%s1が正しくありません。');
INSERT INTO QTMESSAGE VALUES (35, 'OK', 'W', '%s1が登録されていません。');
INSERT INTO QTMESSAGE VALUES (36, 'OK', 'W', '%s1は%s2入力してください。');
INSERT INTO QTMESSAGE VALUES (37, 'YN', 'Q', '新規に登録します。よろしいですか？');
INSERT INTO QTMESSAGE VALUES (38, 'OK', 'W', '%s1が選択されていません。');
INSERT INTO QTMESSAGE VALUES (39, 'OK', 'W', '%s1は%s2以上%s3以下で入力してください。');
INSERT INTO QTMESSAGE VALUES (40, 'OK', 'I', '※モードを変更すると、ドアロックに登録されているカギ情報はすべて消去されます。');
INSERT INTO QTMESSAGE VALUES (41, 'OK', 'I', '※初期化すると、ドアロックの設定と登録されているカギ情報はすべて消去されます。');
INSERT INTO QTMESSAGE VALUES (42, 'OK', 'W', 'ドアロックとの通信に失敗しました。');
INSERT INTO QTMESSAGE VALUES (43, 'OK', 'W', 'ファイルの入出力でエラーが発生しました。');
INSERT INTO QTMESSAGE VALUES (44, 'OK', 'W', 'ファイルを開けません。ファイルが使用中でないか確認してください。');
INSERT INTO QTMESSAGE VALUES (45, 'OK', 'I', '「読込」を押してカードをかざしてください。');
INSERT INTO QTMESSAGE VALUES (46, 'YN', 'Q', 'チェックされた行を削除します。よろしいですか？');
INSERT INTO QTMESSAGE VALUES (47, 'OK', 'W', '%s1に%s2は使用できません。');

COMMIT;
