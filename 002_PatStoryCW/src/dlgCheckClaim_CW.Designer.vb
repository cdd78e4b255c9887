<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgCheckClaim_CW
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents tvwClaim As System.Windows.Forms.TreeView
    Friend WithEvents cmdRefresh As System.Windows.Forms.Button
    Friend WithEvents lblTreeMsg As System.Windows.Forms.Label
    Friend WithEvents tip As System.Windows.Forms.ToolTip
    Friend WithEvents cmnClaimMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmiShowClaim As PatStoryCW.PatStoryCommon.ExToolStripMenuItem
    Friend WithEvents tabCheckClaim As System.Windows.Forms.TabControl
    Friend WithEvents tpgClaimTree As System.Windows.Forms.TabPage
    Friend WithEvents cmdSetUp As System.Windows.Forms.Button
    Friend WithEvents dgvErr As System.Windows.Forms.DataGridView
    Friend WithEvents tpgCheckClaimWordsEtc As System.Windows.Forms.TabPage
    Friend WithEvents dgvWords As System.Windows.Forms.DataGridView
    Friend WithEvents lblWordsMsg As System.Windows.Forms.Label
    Friend WithEvents tabCheckWordsEtc As System.Windows.Forms.TabControl
    Friend WithEvents tpgWord As System.Windows.Forms.TabPage
    Friend WithEvents lblMsg_Word As System.Windows.Forms.Label
    Friend WithEvents cmdShowWordOnDoc As System.Windows.Forms.Button
    Friend WithEvents cmnClaimWords As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmiShowWordsOnClaim As PatStoryCW.PatStoryCommon.ExToolStripMenuItem
    Friend WithEvents cmiShowWordsOnDoc As PatStoryCW.PatStoryCommon.ExToolStripMenuItem
    Friend WithEvents cmnClaimWords_dgv As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmiShowWordsOnDoc_dgv As PatStoryCW.PatStoryCommon.ExToolStripMenuItem
    Friend WithEvents cmiShowWordsOnClaim_dgv As PatStoryCW.PatStoryCommon.ExToolStripMenuItem
    Friend WithEvents lblErr2 As System.Windows.Forms.Label
    Friend WithEvents lblErr As System.Windows.Forms.Label
    Friend WithEvents cboForm_CheckClaimWordsEtc As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents pnlClaimTree As System.Windows.Forms.Panel
    Friend WithEvents pnlTree As System.Windows.Forms.Panel
    Friend WithEvents cmdPrintTree As System.Windows.Forms.Button
    Friend WithEvents pnlErr_Title As System.Windows.Forms.Panel
    Friend WithEvents pdcTree As System.Drawing.Printing.PrintDocument
    Friend WithEvents cmiCheckKeyWord_dgv As PatStoryCW.PatStoryCommon.ExToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmiCheckKeyWord As PatStoryCW.PatStoryCommon.ExToolStripMenuItem
    Friend WithEvents chkGroupCategory As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cboSort_Words As System.Windows.Forms.ComboBox
    Friend WithEvents DataGridViewTextBoxColumn10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cmnErr As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmiShowClaim_Err As PatStoryCW.PatStoryCommon.ExToolStripMenuItem
    Friend WithEvents chkAllAboveWord As System.Windows.Forms.CheckBox
    Friend WithEvents ctrPM As PatStoryCW.ctrPartialMatch_CW
    Friend WithEvents tpgBatchCheck As System.Windows.Forms.TabPage
    Friend WithEvents dgvMsg As System.Windows.Forms.DataGridView
    Friend WithEvents lblMsg_Batch As System.Windows.Forms.Label
    Friend WithEvents DataGridViewTextBoxColumn12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tpgRepeat As System.Windows.Forms.TabPage
    Friend WithEvents cmdShowDoc_Rep As System.Windows.Forms.Button
    Friend WithEvents cmdPasteSignNameOnDoc As System.Windows.Forms.Button
    Friend WithEvents dgvRepeat As System.Windows.Forms.DataGridView
    Friend WithEvents cmnRep As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmiShowSelectedSignName As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiShowSameAsSelected As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DataGridViewTextBoxColumn14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents spcClaimPnl As System.Windows.Forms.SplitContainer
    Friend WithEvents tpgFluctuation As System.Windows.Forms.TabPage
    Friend WithEvents dgvFluctuation As System.Windows.Forms.DataGridView
    Friend WithEvents COL_BASE_WORD As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_SIMILAR_WORD As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents pnlUnmatchPart As System.Windows.Forms.Panel
    Friend WithEvents rdoUnmatchLast As System.Windows.Forms.RadioButton
    Friend WithEvents rdoUnmatchFirst As System.Windows.Forms.RadioButton
    Friend WithEvents rdoUnmatchMiddle As System.Windows.Forms.RadioButton
    Friend WithEvents chkUnmatchPart As System.Windows.Forms.CheckBox
    Friend WithEvents pnlLengthDiff As System.Windows.Forms.Panel
    Friend WithEvents lblLengthDiff_Num As System.Windows.Forms.Label
    Friend WithEvents numFilterLengthDiff As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkIgnoreUnmatchSymbol As System.Windows.Forms.CheckBox
    Friend WithEvents pnlFilterMinLength As System.Windows.Forms.Panel
    Friend WithEvents numFilterMinLength As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblFilterMinLength As System.Windows.Forms.Label
    Friend WithEvents lblFilterMinLength_Num As System.Windows.Forms.Label
    Friend WithEvents cboSort_Fluctuation As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkShowWordLengthDiff As System.Windows.Forms.CheckBox
    Friend WithEvents chkOnlyHilight As System.Windows.Forms.CheckBox
    Friend WithEvents pnlFilterMaxUnmatch As System.Windows.Forms.Panel
    Friend WithEvents numFilterMaxUnmatch As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblFilterMaxUnmatch As System.Windows.Forms.Label
    Friend WithEvents lblFilterMaxUnmatch_Num As System.Windows.Forms.Label
    Friend WithEvents cmdExportListCSV As System.Windows.Forms.Button
    Friend WithEvents COL_CLAIM As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_MSG As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_KEYWORD As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGV_CHECK As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents COL_DOC_ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_ITEM_ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_DOC_NAME As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_ITEM_NAME As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_ITEM_MSG As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_PARA As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_EXACT As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents COL_SIGN_REP As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_NAME_REP As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_BASE_TEXT As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_WORD As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_COUNT_WORD As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
