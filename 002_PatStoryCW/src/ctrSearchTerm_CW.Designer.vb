<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrSearchTerm_CW
    Inherits System.Windows.Forms.UserControl

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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

    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewNumericUpDownColumn1 As PatStoryCW.DataGridViewNumericUpDownColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tip As System.Windows.Forms.ToolTip
    Friend WithEvents wbWork As System.Windows.Forms.WebBrowser
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tabSearch As System.Windows.Forms.TabControl
    Friend WithEvents tpgSuperLow As System.Windows.Forms.TabPage
    Friend WithEvents lblCntSuperLow As System.Windows.Forms.Label
    Friend WithEvents cmdDel_SuperLow As System.Windows.Forms.Button
    Friend WithEvents cmdEdit_SuperLow As System.Windows.Forms.Button
    Friend WithEvents cmdAdd_SuperLow As System.Windows.Forms.Button
    Friend WithEvents lblMsg_SuperLow As System.Windows.Forms.Label
    Friend WithEvents gbxSuperLow As System.Windows.Forms.GroupBox
    Friend WithEvents cboAndOr2_SuperLow As System.Windows.Forms.ComboBox
    Friend WithEvents cboAndOr1_SuperLow As System.Windows.Forms.ComboBox
    Friend WithEvents cmdSearch_SuperLow As System.Windows.Forms.Button
    Friend WithEvents txtSearchKey2_SuperLow As System.Windows.Forms.TextBox
    Friend WithEvents txtSearchKey1_SuperLow As System.Windows.Forms.TextBox
    Friend WithEvents cboSearachItem2_SuperLow As System.Windows.Forms.ComboBox
    Friend WithEvents cboSearachItem1_SuperLow As System.Windows.Forms.ComboBox
    Friend WithEvents dgvSuperLow As System.Windows.Forms.DataGridView
    Friend WithEvents tpgExample As System.Windows.Forms.TabPage
    Friend WithEvents lblCntExample As System.Windows.Forms.Label
    Friend WithEvents cmdDel_Example As System.Windows.Forms.Button
    Friend WithEvents cmdEdit_Example As System.Windows.Forms.Button
    Friend WithEvents cmdAdd_Example As System.Windows.Forms.Button
    Friend WithEvents lblMsg_Example As System.Windows.Forms.Label
    Friend WithEvents gbxExample As System.Windows.Forms.GroupBox
    Friend WithEvents cboAndOr2_Example As System.Windows.Forms.ComboBox
    Friend WithEvents cboAndOr1_Example As System.Windows.Forms.ComboBox
    Friend WithEvents cmdSearch_Example As System.Windows.Forms.Button
    Friend WithEvents txtSearchKey2_Example As System.Windows.Forms.TextBox
    Friend WithEvents txtSearchKey1_Example As System.Windows.Forms.TextBox
    Friend WithEvents cboSearachItem2_Example As System.Windows.Forms.ComboBox
    Friend WithEvents cboSearachItem1_Example As System.Windows.Forms.ComboBox
    Friend WithEvents dgvExample As System.Windows.Forms.DataGridView
    Friend WithEvents tpgTerm As System.Windows.Forms.TabPage
    Friend WithEvents lblCntTerm As System.Windows.Forms.Label
    Friend WithEvents cmdDel_Term As System.Windows.Forms.Button
    Friend WithEvents cmdEdit_Term As System.Windows.Forms.Button
    Friend WithEvents cmdAdd_Term As System.Windows.Forms.Button
    Friend WithEvents lblMsg_Term_Low As System.Windows.Forms.Label
    Friend WithEvents lblMsg_Term As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents gbxTerm As System.Windows.Forms.GroupBox
    Friend WithEvents cboAndOr3_Term As System.Windows.Forms.ComboBox
    Friend WithEvents cboAndOr2_Term As System.Windows.Forms.ComboBox
    Friend WithEvents cboAndOr1_Term As System.Windows.Forms.ComboBox
    Friend WithEvents txtSearchKey3_Term As System.Windows.Forms.TextBox
    Friend WithEvents cboSearachItem3_Term As System.Windows.Forms.ComboBox
    Friend WithEvents cmdSearch_Term As System.Windows.Forms.Button
    Friend WithEvents txtSearchKey2_Term As System.Windows.Forms.TextBox
    Friend WithEvents txtSearchKey1_Term As System.Windows.Forms.TextBox
    Friend WithEvents cboSearachItem2_Term As System.Windows.Forms.ComboBox
    Friend WithEvents cboSearachItem1_Term As System.Windows.Forms.ComboBox
    Friend WithEvents dgvTerm_Low As System.Windows.Forms.DataGridView
    Friend WithEvents dgvTerm As System.Windows.Forms.DataGridView
    Friend WithEvents pnlSelect As System.Windows.Forms.Panel
    Friend WithEvents pnlPasteTarget As System.Windows.Forms.Panel
    Friend WithEvents cboPasteTarget As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents rdoSelect_Pos_Carret As System.Windows.Forms.RadioButton
    Friend WithEvents rdoSelect_Pos_Last As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmdImportTermData As System.Windows.Forms.Button
    Friend WithEvents cmdSelectDB As System.Windows.Forms.Button
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cmdSet As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents tim As System.Windows.Forms.Timer
    Friend WithEvents COL_SUPER As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_LOW As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_SUPER_DISP As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_LOW_DISP As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_NOTE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_METHOD As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_EXAMPLE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_ID_EXAMPLE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_TERM_LOW As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_TERM_NOTE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_TERM As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_MEAN As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_EXAMPLE_TERM As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_ID_TERM As System.Windows.Forms.DataGridViewTextBoxColumn

    Private Const TIP_SET_DATABASE As String = "设定用语例文检索用数据库。"
    Private Const TIP_IMPORT_TERM_DATA As String = "把以Excel格式制作的用语例文读入到数据库。"
    Private Const TIP_SEARCH As String = "根据输入的关键字进行{0}的检索。"
    Private Const TIP_ADD_TERM As String = "追加{0}。"
    Private Const TIP_EDIT_TERM As String = "编辑列表中已选的{0}。"
    Private Const TIP_DELETE_TERM As String = "删除列表中已选的{0}。"
    Private Const TIP_SET_TERM As String = "把列表中巳选的内容反应到本文中。"
    Private Const ALIAS_KEY_SUPER As String = "{SUPER}"
    Private Const ALIAS_KEY_LOW As String = "{LOW}"
    Private Const FIELD_EXT_DISP As String = "_DISP"
    Private Const ALL_KEY As String = "ALL"
    Private Const SUPER_NAME As String = "上位概念"
    Private Const LOW_NAME As String = "下位概念"
    Private Const NOTE_NAME As String = "备注"
    Private Const METHOD_NAME As String = "分类"
    Private Const EXAMPLE_NAME As String = "例句"
    Private Const TERM_NAME As String = "专用词"
    Private Const KANA_NAME As String = "TERM_KANA"
    Private Const MEAN_NAME As String = "词义"
    Private Const LOW_TERM_NAME As String = "下位概念"
    Private Const ALL_NAME As String = "全部"
    Private Const CBO_ID_KEY As String = "ID"
    Private Const CBO_TEXT_KEY As String = "TEXT"
    Private Const LABEL_COUNT As String = "检索{0}件。"
    Private Const TAG_PTN As String = "<[^>]+>"
    Private Const SEARCH_ITEM_COUNT_SUPER_LOW As Integer = 2
    Private Const SEARCH_ITEM_COUNT_EXAMPLE As Integer = 2
    Private Const SEARCH_ITEM_COUNT_TERM As Integer = 3

    Private m_oWin As Microsoft.Office.Interop.Word.Window
    Private m_wWin As clsPatStoryCW_BL.WordWindow
    Private m_rbn As rbnCW
End Class
