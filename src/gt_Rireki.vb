Partial Public Module mdlMain

#Region "　構造体定義　"

    ''' <summary>
    ''' Element type of the shared g_Rireki array. REC_DATE and EVENT_NO are held as Strings rather
    ''' than date or number types, so ordering by them is by text.
    ''' </summary>
    Public Structure gt_Rireki
        Dim REC_DATE As String          '記録日時
        Dim EVENT_NO As String          'イベント番号
        Dim CTRL_NO As String           '制御コード
        Dim KEY_ID As String            'カードＩＤ
        Dim USERNM As String            '従業員名称
        Dim DL_NM As String             'ステータス
    End Structure

#End Region

End Module
