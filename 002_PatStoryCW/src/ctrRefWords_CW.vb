' Designer-generated half of a partial Windows Forms user control for working with Word documents.
' It declares the control's grid, buttons, check boxes, radio buttons, panels, timer and context
' menu as WithEvents fields. It also holds fixed strings and Word window, document and range
' fields as state shared by the rest of the partial class. Dispose releases the designer's
' component container before handing off to the base control.
Imports Word = Microsoft.Office.Interop.Word
Imports Microsoft.Office.Tools.Word
Imports Microsoft.Office.Interop.Word
Imports Microsoft.Office.Tools

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ctrRefWords_CW
    Inherits System.Windows.Forms.UserControl

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base UserControl is still disposed when disposing the
        ' container throws.
        Try
            ' The container is released only on an explicit Dispose (disposing True), not during
            ' finalization. The Nothing check covers a control whose designer never created a
            ' container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these fields are WithEvents, any method in the partial class can handle their events
    ''' with a Handles clause. Friend gives other code in the same assembly access to them.
    ''' </summary>
    Friend WithEvents dgvWord As System.Windows.Forms.DataGridView
    Friend WithEvents cmdRefresh As System.Windows.Forms.Button
    Friend WithEvents chkUseInsertWord As System.Windows.Forms.CheckBox
    Friend WithEvents rdoInsEnter As System.Windows.Forms.RadioButton
    Friend WithEvents rdoInsFixPeriod As System.Windows.Forms.RadioButton
    Friend WithEvents chkSearchLastPartWord As System.Windows.Forms.CheckBox
    Friend WithEvents rdoInsFixPunc As System.Windows.Forms.RadioButton
    Friend WithEvents pnlInsertWord As System.Windows.Forms.Panel
    Friend WithEvents chkInsSignName As System.Windows.Forms.CheckBox
    Friend WithEvents pnlInsTiming As System.Windows.Forms.Panel
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread, so its handlers can touch the controls
    ''' and Word objects without marshalling.
    ''' </summary>
    Friend WithEvents timWait As System.Windows.Forms.Timer
    Friend WithEvents cmn As DocContextMenuStrip
    Friend WithEvents cmiPasteWord As PatStoryCommon.ExToolStripMenuItem
    Friend WithEvents cmiDeleteRow As PatStoryCommon.ExToolStripMenuItem
    Friend WithEvents cmdMemoLog As System.Windows.Forms.Button
    Friend WithEvents chkListUpNewSignName As System.Windows.Forms.CheckBox
    Friend WithEvents cmiAddExceptWord As PatStoryCommon.ExToolStripMenuItem
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdRead As System.Windows.Forms.Button
    Friend WithEvents cmdDelWord As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdAllClear As System.Windows.Forms.Button
    Friend WithEvents cmdExcel As System.Windows.Forms.Button
    Friend WithEvents cmdAllUnCheck_posi As System.Windows.Forms.Button
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents chkFilter_Sign As System.Windows.Forms.CheckBox
    Friend WithEvents chkKeepHilight As System.Windows.Forms.CheckBox
    Friend WithEvents cmdAscending As System.Windows.Forms.Button
    Friend WithEvents chkKeepGet As System.Windows.Forms.CheckBox
    Friend WithEvents cmdInsert As System.Windows.Forms.Button
    ''' <summary>
    ''' Of these grid columns, COL_HILIGHT and COL_EDITED hold Boolean cell values and the rest hold
    ''' text.
    ''' </summary>
    Friend WithEvents COL_SIGN As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_NAME As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_HILIGHT As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents COL_EDITED As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents COL_GROUP As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_BASE_SIGN As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_BASE_NAME As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_DISPLAY As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cmdConfirm As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents cmdClamWord As System.Windows.Forms.Button
    Friend WithEvents cmdAbbreviated As System.Windows.Forms.Button
    Friend WithEvents cmdCharExclude As System.Windows.Forms.Button

    Private Const TG_KTY As String = "KeyWD"
    Private Const TG_STR As String = "StrWD"
    Private Const TG_CHK As String = "CheckWD"
    Private Const ITME_KEY As String = "Key"
    ''' <summary>
    ''' Uses the FileDialog filter format, a description and a wildcard pattern separated by "|".
    ''' </summary>
    Private Const XML_FILE As String = "XML文件(*.xml  )|*.xml"
    ''' <summary>
    ''' Matches an ordinal 第 with Chinese numerals or digits, optionally followed by more numbers
    ''' joined by a separator. For example, "第3和第5" matches as 第, 3, 和, 第, 5. "第一至三" also matches,
    ''' because the second 第 is optional and 乃至 counts as one separator.
    ''' </summary>
    Private Const ORDINAL_RANGE_PTN As String = "第([一二三四五六七八九十]+|\d+)((乃至|[，,、､和的或与至到及～‐－―\-])第?([一二三四五六七八九十]+|\d+))*"
    ''' <summary>
    ''' Matches opening or closing sup/sub tags with optional attributes, such as "&lt;sup&gt;",
    ''' "&lt;/sub&gt;" or "&lt;sup class=x&gt;". It rejects "&lt;supx&gt;" because an attribute part
    ''' must start with whitespace.
    ''' </summary>
    Private Const SUPB_PTN As String = "</?su[pb](\s+[^>]*)?>"

    Private m_oWin As Word.Window

    Private m_doc As Microsoft.Office.Tools.Word.Document

    ''' <summary>
    ''' Word.Range objects stay live in the document, so a stored range shifts its start and end
    ''' when text is edited before or inside it.
    ''' </summary>
    Private m_rngInputStart As Word.Range

    Private m_rngNextStart As Word.Range

    Private m_frmContext As frmContext_CW

    Private m_rngTgt As Word.Range
    Private m_rngBuffer As Word.Range

    Private m_rngInsPos As Word.Range

    ''' <summary>
    ''' Keeps the ribbon reference and its START_R_TYPE value with this control.
    ''' </summary>
    Private m_rbn As rbnCW
    Private m_srType As rbnCW.START_R_TYPE
    Private m_rngSelect As Word.Range

End Class
