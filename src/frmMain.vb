Imports infragistics.Win.UltraWinTabControl
Imports GrapeCity.Win.Input

#Region "---------------< frmMain >---------------"
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form
    ' =================
    ' メイン画面
    ' =================

    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Each field is declared WithEvents, so Visual Basic re-attaches any handler with a Handles
    ''' clause whenever the field is assigned a new instance. A SheetView is one sheet inside an
    ''' FpSpread grid.
    ''' </summary>
    Friend WithEvents spdDb_Taihi_Sheet1 As FarPoint.Win.Spread.SheetView
    ''' <summary>
    ''' spdEditList_taihi is paired with the sheet declared on the next line, in the same way that
    ''' spdDb_Taihi_Sheet1 pairs with a database grid.
    ''' </summary>
    Friend WithEvents spdEditList_taihi As FarPoint.Win.Spread.FpSpread
    Friend WithEvents spdEditList_taihi_Sheet1 As FarPoint.Win.Spread.SheetView
    ''' <summary>
    ''' These two check boxes carry the same prefixes as the grid names above.
    ''' </summary>
    Friend WithEvents chkSpdDbAll As CheckBox
    Friend WithEvents chkSpdEditListAll As CheckBox
    Friend WithEvents btnPrintEditList As Button
    Friend WithEvents btnExpEditList As Button
    Friend WithEvents btnPrintDb As Button
    Friend WithEvents btnExpDb As Button
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents Button3 As Button
    Friend WithEvents Button4 As Button
    Friend WithEvents CheckBox1 As CheckBox
    Friend WithEvents Button5 As Button
    Friend WithEvents Button6 As Button
    ''' <summary>
    ''' FpSpread1 to FpSpread4 each come paired with SheetView1 to SheetView4 in declaration order.
    ''' </summary>
    Friend WithEvents FpSpread1 As FarPoint.Win.Spread.FpSpread
    Friend WithEvents SheetView1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents Button7 As Button
    Friend WithEvents Button8 As Button
    Friend WithEvents FpSpread2 As FarPoint.Win.Spread.FpSpread
    Friend WithEvents SheetView2 As FarPoint.Win.Spread.SheetView
    Friend WithEvents GroupBox7 As GroupBox
    Friend WithEvents Button9 As Button
    Friend WithEvents Button10 As Button
    Friend WithEvents Button11 As Button
    Friend WithEvents CheckBox2 As CheckBox
    Friend WithEvents Button12 As Button
    Friend WithEvents FpSpread3 As FarPoint.Win.Spread.FpSpread
    Friend WithEvents SheetView3 As FarPoint.Win.Spread.SheetView
    Friend WithEvents Button13 As Button
    Friend WithEvents FpSpread4 As FarPoint.Win.Spread.FpSpread
    Friend WithEvents SheetView4 As FarPoint.Win.Spread.SheetView
    Friend WithEvents Button14 As Button
    Friend WithEvents Button15 As Button
    Friend WithEvents Button16 As Button
    Friend WithEvents Button17 As Button
    ''' <summary>
    ''' A SplitContainer divides its area into two panels with a movable splitter between them.
    ''' </summary>
    Friend WithEvents SplitContainer2 As SplitContainer
    ''' <summary>
    ''' prgBar and lblStatus are ToolStrip items rather than controls, so they sit inside a strip
    ''' and not directly in the form's Controls collection.
    ''' </summary>
    Friend WithEvents prgBar As ToolStripProgressBar
    Friend WithEvents lblStatus As ToolStripStatusLabel
    Friend WithEvents btnAutoCtrlNo As Button
    Friend WithEvents btnDefSortEditList As Button
    Friend WithEvents btnDefSortDb As Button
    ''' <summary>
    ''' spdReferCsv is paired with its sheet on the next line, following the same pattern as the
    ''' other grids.
    ''' </summary>
    Friend WithEvents spdReferCsv As FarPoint.Win.Spread.FpSpread
    Friend WithEvents spdReferCsv_Sheet1 As FarPoint.Win.Spread.SheetView
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread, so its handler can update these controls
    ''' without Invoke.
    ''' </summary>
    Friend WithEvents TimerDlDate As Timer
    ''' <summary>
    ''' A ToolStripMenuItem raises Click when it is chosen from its menu.
    ''' </summary>
    Friend WithEvents tlsMenuManual As ToolStripMenuItem

    ' ====================
    ' フォームメンバ変数
    ' ====================
    Dim frmUserEditWork As frmUserEdit                               ' ユーザー編集画面

    '----------------------------------------------------------------------------------
    '   ＤＢスプレッドから他の画面へ移動する場合または画面を閉じる場合、
    '   値を変更後の確認が必要であるかを示すフラグ
    '       True：　確認不可（初期設定）  False：　確認必要
    '----------------------------------------------------------------------------------
    Private l_SpdDbLeaveFlg As Boolean

    '----------------------------------------------------------------------------------
    '   編集リストから他の画面へ移動する場合または画面を閉じる場合、
    '   値を変更後の確認が必要であるかを示すフラグ
    '       True：　確認不可（初期設定）  False：　確認必要
    '----------------------------------------------------------------------------------
    Private l_SpdEditListLeaveFlg As Boolean
End Class

#End Region
