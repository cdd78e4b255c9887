' Holds the fixed user-facing text and the per-dialog state for a dialog that checks the claims of
' a Word document. Several messages carry {0} or {1} composite-format placeholders, so they must
' be formatted with arguments before display. The fields bind the dialog to one Word window and
' its document, the claim range and claim data, a claim-check object, the selected tree node, the
' ribbon and a list of reference names.
Option Explicit On

Imports Microsoft.Office.Tools
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Word
Imports VB = Microsoft.VisualBasic

Partial Public Class dlgCheckClaim_CW

    '///////////////////////////////////////////////////////////////////////
    'メニューに表示する文字列
    'リンクしている{0}の位置にはリンク対象の名称が挿入され、以下の様になる
    ' 例）「請求項の文をハイライト」
    Private Const MENU_OPEN_CLAIM As String = "显示{0}(&C)"

    'ボタンにマウスオーバーした時のポップアップの文字列
    Private Const TIP_SHOW_WORD_ON_DOC As String = "显示所选择语句出现位置。"
    Private Const TIP_SHOW_NUM_UNIT_ON_DOC As String = "显示所选择数量出现位置。"
    Private Const TIP_SHOW_CHEM_SIGN_ON_DOC As String = "显示所选择化学符号出现位置。"
    Private Const TIP_REFRESH As String = "更新为最新信息。"
    Private Const TIP_SETUP As String = "进行权利要求书语句的提取条件的设定。"

    '呈现某些信息不显示的情况下的文字列
    Private Const TEXT_LABEL_MSG_NO_DATA As String = "没有记载权利要求。"

    '呈现某些信息不显示的情况下的文字列
    Private Const TEXT_LABEL_MSG_HIDE_TREE As String = "权利要求树的分枝超过限定数、" & vbNewLine _
                                                & "不能显示权利要求树。"
    ''' <summary>
    ''' Shares its first line with TEXT_LABEL_MSG_HIDE_TREE; vbNewLine splits each message onto two
    ''' lines.
    ''' </summary>
    Private Const TEXT_LABEL_MSG_HIDE_DEPEND As String = "权利要求树的分枝超过限定数、" & vbNewLine _
                                                & "不能显示从属检查。"
    ''' <summary>
    ''' The full-width spaces on both sides are part of the constant and pad the progress text.
    ''' </summary>
    Private Const TEXT_LABEL_MSG_CHECK_CLAIM As String = "　　正在检查权利要求．．．　"

    ''' <summary>
    ''' Uses {0} twice and {1} once, so formatting needs two arguments: the kind of item and the
    ''' caption of the button named in the text.
    ''' </summary>
    Private Const TEXT_LABEL_MSG_NO_REG_DATA As String = _
        "提取对象的{0}未登录。" & vbNewLine & _
        "请用左侧下方的「{1}」按钮来登录{0}。"

    ''' <summary>
    ''' Takes a single argument in {0}, the same kind of item as in TEXT_LABEL_MSG_NO_REG_DATA.
    ''' </summary>
    Private Const TEXT_LABEL_MSG_NO_SAMPLE As String = "无法找到权利要求中登录的{0}。"

    '/////////////////////////////////////////////////////////////////////////////////////////
    'コンボボックスの表示の項目
    Private Const CBO_ID_KEY As String = "ID"
    ''' <summary>
    ''' Paired with CBO_ID_KEY as the two key names of a combo-box entry: its id and its display
    ''' text.
    ''' </summary>
    Private Const CBO_TEXT_KEY As String = "TEXT"

    ''' <summary>
    ''' DISP_SORT_WORD and DISP_SORT_WORD2 are different strings, so any match on the shown label
    ''' must use the exact one.
    ''' </summary>
    Private Const DISP_SORT_WORD As String = "前头文字顺序"
    Private Const DISP_SORT_WORD2 As String = "起头文字顺序"
    Private Const DISP_SORT_WORD_REVERSE As String = "末尾文字顺序"
    Private Const DISP_SORT_LENGTH As String = "文字数字顺序"
    Private Const DISP_SORT_COUNT As String = "出现次数顺序"

    Private Const DISP_FORM_ITEM_ALL As String = "全项目"
    ''' <summary>
    ''' With a value of 2, a one-character word falls below the length at which sampling starts.
    ''' </summary>
    Private Const SAMPLE_FLUCT_WORD_LENGTH_MIN As Integer = 2 'フォーム変更時のサンプラー開始文字長

    Private Const KEY_FORM_ITEM_ALL As String = ""

    'ツリーを表示した段階で閉じる場合True
    '選択した請求項番号
    '選択された請求項の書式名 [ex)「請求vw」]
    Private m_strFormName As String
    'このダイアログで対象とする請求項の従属根請求項一覧
    'メインのノード一覧
    '開いているかのフラグ
    '設定された段落エラーの色一覧

    '//////////////////////////////////////////////////
    ' ページ切り替え制御値
    '//////////////////////////////////////////////////

    'チェッククラス
    Private m_clmCheck As clsPatStory2BL_CW.ClaimCheck

    '選択中のノード
    Private m_nodSelected As ClaimNode
    'ツリーのスクロール位置

    'ロードが完了しているか否か

#Region "ツリー印刷用"
    ''' <summary>
    ''' The base font and page ratio are used only for printing the claim tree.
    ''' </summary>
    Private m_fntBase As System.Drawing.Font
    Private m_dblPrintPageRatio As Double
#End Region

    '/////////////////////////////////////////////////////////////////////////////////////
    'ダイアログ表示初期化
    Private m_oWin As Microsoft.Office.Interop.Word.Window
    ''' <summary>
    ''' VSTO wrapper of the document, kept beside the interop window in m_oWin.
    ''' </summary>
    Private m_doc As Microsoft.Office.Tools.Word.Document
    Private m_drg As clsPatStoryCW_BL.DocRange      '請求の範囲位置情報
    Private m_clm As clsPatStory_DocCommon_CW.ClaimData

    'エラーハイライト前の色

    '/////////////////////////////////////////////////////////////////////////////////////////
    'ツールバーリボン

    Private m_rbn As rbnCW

    '/////////////////////////////////////////////////////////////////////////////////////////
    ' 署名者名前一覧区切り子

    '/////////////////////////////////////////////////////////////////////////////////////////

    '単語を構成文字から分析した場合の特異記号の色

    '/////////////////////////////////////////////////////////////////////////////////////////
    '-------------------------------------------
    ' 単語チェック中のフォーム内で特異記号に該当するものを一覧にする
    ' [Key] 特異記号がある単語
    ' [Value] Column 情報
    '-------------------------------------------

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '画面クローズ中なのかの判定用

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '文言チェックフォームのComboの情報の現在選択されている情報を保持する領域

    '引用符号一覧
    Private m_lstRefName As List(Of String)

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '文言チェック画面 用見出し語データから単語データへの変換時の楽観ロック解消
    '候補項目の古いデータをもとにした処理の場合、現在DBとは不整合なので、
    '整合性を取るまで削除操作をブロックする

End Class
