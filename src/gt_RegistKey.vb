Partial Public Module mdlMain
    Public Structure gt_RegistKey
        Dim KEY_ID As String            'カードＩＤ
        Dim KEY_IDKBN As String          'ID区分
        Dim CTRL_NO As String          '制御コード
        Dim RANK As String            'ランク
        Dim EMP_CD As String            '従業員コード
        Dim USERNM As String            '従業員名称
        Dim USERSEX As String          '性別
        Dim REMARKS As String            '備考
        Dim CRE_USERID As String            '作成者ＩＤ
        Dim CRE_DATE As String            '作成日時
        Dim IMG_FILEPATH As String   '写真ファイルパス
    End Structure
End Module
