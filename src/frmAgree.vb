' Shows agreement text read from a Shift_JIS file and lets the user accept or decline it.
' Accepting passes ACCSEPT and the machine name to IniFileWrite and sets g_AgreeFlg True, Cancel
' sets it False, and both close the form so the caller can read g_AgreeFlg.
Option Explicit On
Option Strict On

Public Class frmAgree

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    ''*******************************************************************************
    ''機　能:フォームロード
    ''引うん:イベント
    ''返くん:なし
    ''備　考:なし
    ''*******************************************************************************
    Private Sub frmAgree_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles MyBase.Load

        Try

            txtRules.Text = ReadTxt()

            ' OK starts disabled and is enabled only while chkAccept is ticked, through
            ' chkAccept_CheckedChanged.
            btnOK.Enabled = False

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles btnOK.Click

        Try

            IniFileWrite("ACCSEPT", System.Environment.MachineName)

            ' Set only after IniFileWrite returns, so if the write throws, the flag keeps its
            ' previous value.
            g_AgreeFlg = True

            Me.Close()

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles btnCancel.Click

        Try

            g_AgreeFlg = False

            Me.Close()

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    Private Sub chkAccept_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles chkAccept.CheckedChanged

        Try
            If chkAccept.Checked = True Then

                btnOK.Enabled = True
            Else
                btnOK.Enabled = False
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    Private Function ReadTxt() As String

        ' The two globals are joined with no separator, so any separator must already be in one of
        ' them.
        Dim Reader As New System.IO.StreamReader(g_PathName & g_AgreeFileName, System.Text.Encoding.GetEncoding("Shift_Jis"))
        Dim msgtext As String

        ReadTxt = ""

        msgtext = Reader.ReadToEnd

        Reader.Close()

        Return msgtext

    End Function

End Class
