Partial Public Module mdlMain

#Region "　構造体定義　"

    ''' <summary>
    ''' Same three String fields as gt_Download, in the same order: RANK, CTRL_NO, KEY_ID.
    ''' </summary>
    Public Structure gt_Upload
        Dim RANK As String             '順位
        Dim CTRL_NO As String           '制御コード
        Dim KEY_ID As String            'カードＩＤ
    End Structure

#End Region

End Module
