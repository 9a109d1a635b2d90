Partial Public Module mdlMain
    ''' <summary>
    ''' Ties a card ID to a door-lock ID along with rank, control code, registration state and date.
    ''' Every field, REG_DATE included, is a String, so the code that fills it must do any date
    ''' parsing.
    ''' </summary>
    Public Structure gt_KeyDlInfo
        Dim KEY_ID As String            'カードＩＤ
        Dim DL_ID As String            'ドアロックＩＤ
        Dim CTRL_NO As String            '制御コード
        Dim RANK As String            'ランク
        Dim REG_STS As String            '従業員登録状態
        Dim REG_DATE As String            '構成（＝登録）日時

    End Structure
End Module
