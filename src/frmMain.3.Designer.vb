Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents tlsMenuDisconn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tlsMenuEnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tlsMenuFunc01 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tlsSepFunc01 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tlsMenuFunc02 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tlsSepFunc02 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tlsMenuFunc03 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tlsSepFunc03 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tlsMenuFunc04 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tlsSepFunc04 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tlsMenuFunc05 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tlsSepFunc05 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tlsMenuFunc06 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtNewMPwd2 As System.Windows.Forms.TextBox
    Friend WithEvents txtMPwd2 As System.Windows.Forms.TextBox
    Friend WithEvents lblNewMPwd2 As System.Windows.Forms.Label
    Friend WithEvents lblMPwd2 As System.Windows.Forms.Label
    Friend WithEvents grpDLList As System.Windows.Forms.GroupBox
    Friend WithEvents spdDLList As FarPoint.Win.Spread.FpSpread
    Friend WithEvents FpSpread1_SheetView2 As FarPoint.Win.Spread.SheetView
    Friend WithEvents chkPCTime As System.Windows.Forms.CheckBox
    Friend WithEvents btnInpFile As System.Windows.Forms.Button
    Friend WithEvents btnDBUpd As System.Windows.Forms.Button
    Friend WithEvents btnDLListDelete As System.Windows.Forms.Button
    Friend WithEvents btnDLListUpd As System.Windows.Forms.Button
    Friend WithEvents SerialPort As System.IO.Ports.SerialPort
    Friend WithEvents txtNameRirekiJkn As System.Windows.Forms.TextBox
    Friend WithEvents txtIdmRirekiJkn As System.Windows.Forms.TextBox
    Friend WithEvents lblDoorlock_2 As System.Windows.Forms.Label
    Friend WithEvents Timer As System.Windows.Forms.Timer
    Friend WithEvents txtInfo01 As GrapeCity.Win.Input.Number
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents spdDb As FarPoint.Win.Spread.FpSpread
    Friend WithEvents spdDb_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents spdEditList As FarPoint.Win.Spread.FpSpread
    Friend WithEvents spdEditList_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents btnEditListDel As System.Windows.Forms.Button
    Friend WithEvents btnDlDL As System.Windows.Forms.Button
    Friend WithEvents btnListUp As System.Windows.Forms.Button
    Friend WithEvents btnLsitDL As System.Windows.Forms.Button
    Friend WithEvents btnOpenList As System.Windows.Forms.Button
    Friend WithEvents btnExpList As System.Windows.Forms.Button
    Friend WithEvents btnRefRireki As System.Windows.Forms.Button
    Friend WithEvents spdRefer_Taihi As FarPoint.Win.Spread.FpSpread
    Friend WithEvents spdRefer_Taihi_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents btnOpenData As System.Windows.Forms.Button
    Friend WithEvents btnExpData As System.Windows.Forms.Button
    Friend WithEvents spdDb_Taihi As FarPoint.Win.Spread.FpSpread

End Class
