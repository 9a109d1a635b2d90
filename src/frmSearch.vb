Imports InterLock.mdlMain

''' <summary>
''' Gathers search conditions from the form's inputs, builds a WHERE clause on QTREGISTERKEY from
''' them, and passes the result back through the shared fields g_SearchSpdDbWhere and g_SearchFlg
''' before closing itself.
''' </summary>
Public Class frmSearch

   '********************************************************************************
   'フォームロード処理
   '
   '　機能：フォーム表示時の初期処理
   '　引数：sender イベントの発生源であるオブジェクト
   '        e      イベントを表すオブジェクト
   '　戻値：なし
   '
   '********************************************************************************
   Private Sub frmSearch_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
      ' Each load runs InitDisp, so the form opens with empty text boxes, cleared check boxes and
      ' the blank rank entry selected.
      Try
         '初期処理
         Call InitDisp()

      Catch ex As Exception
         Throw ex
      End Try
   End Sub
   '********************************************************************************
   '初期処理
   '
   '　機能：画面を初期表示する処理
   '　引数：なし
   '　戻値：なし
   '
   '********************************************************************************
   Private Sub InitDisp()
      Me.txtName.Text = ""
      Me.txtKey.Text = ""
      'ランク
      Me.cmbRank.Items.Clear()
      ' The blank entry with key "0" means no rank filter; the search only adds a rank condition
      ' for indexes 1 and 2, so this entry must stay first.
      Me.cmbRank.Items.Add(New gs_Item("0", ""))
      ' The item order fixes the index-to-key mapping the search relies on: index 1 gives RANK = 4
      ' and index 2 gives RANK = 2.
      Me.cmbRank.Items.Add(New gs_Item("4", STR_RANKNAME_USER))
      Me.cmbRank.Items.Add(New gs_Item("2", STR_RANKNAME_MST))
      Me.cmbRank.SelectedIndex = 0
      Me.txtCtrlNo.Text = ""
      Me.chkMan.Checked = False
      Me.chkWoMan.Checked = False
      Me.txtEmpCdJkn.Text = ""
      Me.txtRemarks.Text = ""
   End Sub
   '********************************************************************************
   '閉じるボタン押下処理
   '
   '　機能：閉じるボタンを押下した時の処理
   '　引数：sender イベントの発生源であるオブジェクト
   '        e      イベントを表すオブジェクト
   '　戻値：なし
   '
   '********************************************************************************
   Private Sub btnPro_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPro_0.Click
      Try
         ' Clearing the flag before closing records in shared state that the form was left without
         ' choosing conditions; g_SearchSpdDbWhere is left untouched here.
         g_SearchFlg = False
         Me.Close()
      Catch ex As Exception
         Throw ex
      End Try
   End Sub

   '********************************************************************************
   '検索ボタン押下処理
   '
   '　機能：検索ボタンを押下した時の処理
   '　引数：sender イベントの発生源であるオブジェクト
   '        e      イベントを表すオブジェクト
   '　戻値：なし
   '
   '********************************************************************************
   Private Sub btnPro_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPro_1.Click
      ' bWhereFlg records whether sWhere already holds a WHERE, so the first chosen condition
      ' opens with WHERE and every later one is joined with AND.
      Dim bWhereFlg As Boolean = False
      Dim sWhere As String = ""
      
      ' Before any clause is built, the four free-text fields are checked in order; the first one
      ' holding a single quote raises a message with that field's label and the quote mark, gets
      ' focus, and the handler returns without changing the shared fields.
      Try
         '******************************************************
         '入力項目にシングルコーテーションが含まれていた場合
         '******************************************************
         If Me.txtName.Text.IndexOf("'") >= 0 Then
            Call OutputMESSAGE(INT_MESSAGE_SEQ_47, {"名前", "「'」"})
            Call Me.txtName.Focus()
            Exit Sub
         End If

         If Me.txtKey.Text.IndexOf("'") >= 0 Then
            Call OutputMESSAGE(INT_MESSAGE_SEQ_47, {"カギ情報", "「'」"})
            Call Me.txtKey.Focus()
            Exit Sub
         End If

         If Me.txtEmpCdJkn.Text.IndexOf("'") >= 0 Then
            Call OutputMESSAGE(INT_MESSAGE_SEQ_47, {"従業員コード", "「'」"})
            Call Me.txtEmpCdJkn.Focus()
            Exit Sub
         End If

         If Me.txtRemarks.Text.IndexOf("'") >= 0 Then
            Call OutputMESSAGE(INT_MESSAGE_SEQ_47, {"備考", "「'」"})
            Call Me.txtRemarks.Focus()
            Exit Sub
         End If

         '******************************************************
         '名前
         '******************************************************
         If Me.txtName.Text.Trim.Length <> 0 Then
            If bWhereFlg Then
               sWhere = sWhere & " AND QTREGISTERKEY.USERNM LIKE '%" & Me.txtName.Text & "%'"
            Else
               ' Plain assignment here is equivalent to concatenation, because sWhere is still
               ' empty whenever bWhereFlg is False.
               sWhere = " WHERE QTREGISTERKEY.USERNM LIKE '%" & Me.txtName.Text & "%'"
               bWhereFlg = True
            End If
         End If

         '******************************************************
         '鍵情報
         '******************************************************
         If Me.txtKey.Text.Trim.Length <> 0 Then
            If bWhereFlg Then
               ' Text conditions are partial matches: entering "AB" adds KEY_ID LIKE '%AB%'; the
               ' untrimmed text is used, so surrounding spaces remain part of the pattern.
               sWhere = sWhere & " AND QTREGISTERKEY.KEY_ID LIKE '%" & Me.txtKey.Text & "%'"
            Else
               sWhere = " WHERE QTREGISTERKEY.KEY_ID LIKE '%" & Me.txtKey.Text & "%'"
               bWhereFlg = True
            End If
         End If

         '******************************************************
         'ランク
         '******************************************************
         If Me.cmbRank.SelectedIndex = 1 OrElse Me.cmbRank.SelectedIndex = 2 Then
            If bWhereFlg Then
               ' The value comes from the selected item's Key, not its display text, and is
               ' inserted unquoted; for example, index 2 adds RANK = 2.
               sWhere = sWhere & " AND QTREGISTERKEY.RANK = " & CType(Me.cmbRank.SelectedItem, gs_Item).Key
            Else
               sWhere = sWhere & " WHERE QTREGISTERKEY.RANK = " & CType(Me.cmbRank.SelectedItem, gs_Item).Key
               bWhereFlg = True
            End If
         End If

         '******************************************************
         '管理番号
         '******************************************************
         If Me.txtCtrlNo.Text.Trim.Length <> 0 AndAlso Me.txtCtrlNo.Text <> "0" Then
            If bWhereFlg Then
               ' A blank entry or exactly "0" means no filter; otherwise the text is inserted
               ' unquoted as a numeric comparison, so "12" yields CTRL_NO = 12.
               sWhere = sWhere & " AND QTREGISTERKEY.CTRL_NO = " & Me.txtCtrlNo.Text
            Else
               sWhere = sWhere & " WHERE QTREGISTERKEY.CTRL_NO = " & Me.txtCtrlNo.Text
               bWhereFlg = True
            End If
         End If

         '******************************************************
         '性別
         '******************************************************
         If Me.chkMan.Checked OrElse Me.chkWoMan.Checked Then
            Dim UserSex As String = ""

            ' The two check boxes map to a single IN list: only Man gives IN (1), both give IN
            ' (1,2), and only WoMan gives IN (2); the outer If guarantees at least one is checked.
            If Me.chkMan.Checked Then
               UserSex = "IN (1)"
               If Me.chkWoMan.Checked Then
                  UserSex = "IN (1,2)"
               End If
            Else
               UserSex = "IN (2)"
            End If

            If bWhereFlg Then
               sWhere = sWhere & " AND QTREGISTERKEY.USERSEX " & UserSex
            Else
               sWhere = sWhere & " WHERE QTREGISTERKEY.USERSEX " & UserSex
               bWhereFlg = True
            End If
         End If

         '******************************************************
         '従業員コード
         '******************************************************
         If Me.txtEmpCdJkn.Text.Trim.Length <> 0 Then
            If bWhereFlg Then
               sWhere = sWhere & " AND QTREGISTERKEY.EMP_CD LIKE '%" & Me.txtEmpCdJkn.Text & "%'"
            Else
               sWhere = " WHERE QTREGISTERKEY.EMP_CD LIKE '%" & Me.txtEmpCdJkn.Text & "%'"
               bWhereFlg = True
            End If
         End If

         '******************************************************
         '備考
         '******************************************************
         If Me.txtRemarks.Text.Trim.Length <> 0 Then
            If bWhereFlg Then
               sWhere = sWhere & " AND QTREGISTERKEY.REMARKS LIKE '%" & Me.txtRemarks.Text & "%'"
            Else
               sWhere = " WHERE QTREGISTERKEY.REMARKS LIKE '%" & Me.txtRemarks.Text & "%'"
               bWhereFlg = True
            End If
         End If

         ' For example, name "Sato" with rank index 1 gives " WHERE QTREGISTERKEY.USERNM LIKE
         ' '%Sato%' AND QTREGISTERKEY.RANK = 4"; with nothing entered the clause is empty, yet the
         ' flag is still set True.
         g_SearchSpdDbWhere = sWhere
         g_SearchFlg = True
         Me.Close()

      Catch ex As Exception
         Throw ex
      End Try
   End Sub
End Class
