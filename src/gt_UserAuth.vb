Partial Public Module mdlMain

#Region "　構造体定義　"

    ''' <summary>
    ''' Element type of g_LoginUserAuth. The five AUTH_ permission fields are Integers, while the
    ''' IDs, name, password and creation date are all Strings.
    ''' </summary>
    Public Structure gt_UserAuth
        Dim USERID As String            'ユーザーＩＤ
        Dim USERNM As String            'ユーザー名称
        Dim USERPASSWORD As String      'パスワード
        Dim AUTH_USER As Integer          '権限：ユーザー
        Dim AUTH_REFER As Integer         '権限：参照系
        Dim AUTH_KEY As Integer           '権限：カード
        Dim AUTH_DATA As Integer          '権限：データ
        Dim AUTH_SETCHG As Integer        '権限：設定変更
        Dim CRE_USERID As String        '作成者ＩＤ
        Dim CRE_DATE As String          '作成日時
    End Structure

#End Region

End Module
