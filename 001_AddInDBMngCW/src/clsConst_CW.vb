''' <summary>
''' Holds shared constants and no state. These are string keys naming forms, tables, columns and
''' documents, integer codes for item type, alignment, line mode and numeric mode, Chinese captions
''' and tooltip texts, and regular expressions for reading claim references, ordinals and reference
''' signs. Callers read the values by name, so changing a value changes whatever matches, stores or
''' parses with it. Several keys in different groups share the same text, such as KEY_FORM_SUBJECT
''' and KEY_SUBJECT or TABLE_PRIORITY and KEY_PRIORITY, so equal strings do not imply the same use.
''' </summary>
Public Class clsConst_CW
#Region "Tool関連"
    Public Const TOOL_TILTE As String = "PATSTORY" 'ツールのタイトル名
#End Region

#Region "Product Name"
    ''' <summary>
    ''' These identifier strings must stay exactly as written, because any code comparing against
    ''' them depends on the literal text.
    ''' </summary>
    Public Const PRODUCT_NAME_PATSTORY_APP_CHK As String = "PatStory"
    Public Const PRODUCT_NAME_PATSTORY_RES As String = "PatStory3"
    Public Const PRODUCT_NAME_PATSTORY_MNG As String = "PatStory4"
    Public Const PRODUCT_NAME_PATSTORY_ANA As String = "PatStory5"
    Public Const PRODUCT_NAME_RES_VIEWER As String = "ResViewer"
    Public Const PRODUCT_NAME_PATSTORY_CHA As String = "PatStoryC"
    Public Const PRODUCT_NAME_PATSTORY_CHAW As String = "PatStoryCW"
#End Region
    ''' <summary>
    ''' This holds the encoding's name, not an Encoding object. It has to be turned into one, for
    ''' example through System.Text.Encoding.GetEncoding, before text can be written with it.
    ''' </summary>
    Public Const TEXT_ENCODE As String = "UTF-8"     'データ保存時の文字コード

    ''' <summary>
    ''' This is the same pattern that clsCheckCtrl_CW.ChkTextBoxNumeric builds for its currency
    ''' case. That method writes the literal itself rather than reading this constant.
    ''' </summary>
    Public Const CURRENCY_FORMAT As String = "#,##0"

#Region "フォームのKey,Name 2010.3.2"
    ''' <summary>
    ''' Form keys, one per form. KEY_FORM_ALL is a separate value alongside the per-form keys.
    ''' </summary>
    Public Const KEY_FORM_MENU As String = "MENU"
    Public Const KEY_FORM_FIGURE As String = "FIGURE"
    Public Const KEY_FORM_FIGURE_EXPLAIN As String = "FIGURE_EXPLAIN"
    Public Const KEY_FORM_FIGURE_NO As String = "FIGURE_NO"
    Public Const KEY_FORM_TABLE_ETC As String = "TABLE_ETC"
    Public Const KEY_FORM_SIGN As String = "SIGN"
    Public Const KEY_FORM_FIELD As String = "FIELD"
    Public Const KEY_FORM_BACKGROUND As String = "BACKGROUND"
    Public Const KEY_FORM_BIBLIOGRAPHY As String = "BIBLIOGRAPHY"
    Public Const KEY_FORM_SUBJECT As String = "SUBJECT"
    Public Const KEY_FORM_CLAIM As String = "CLAIM"
    Public Const KEY_FORM_CLAIM_NO As String = "CLAIM_NO"
    Public Const KEY_FORM_METHOD As String = "METHOD"
    Public Const KEY_FORM_FORM As String = "FORM"
    Public Const KEY_FORM_EFFECT As String = "EFFECT"
    Public Const KEY_FORM_OUTLINE As String = "OUTLINE"
    Public Const KEY_FORM_SUMMARY As String = "SUMMARY"
    Public Const KEY_FORM_INDUSTRY As String = "INDUSTRY"
    Public Const KEY_FORM_ARRAY_TABLE As String = "ARRAY_TABLE"
    Public Const KEY_FORM_EXAMPLE As String = "EXAMPLE"
    Public Const KEY_FORM_EXAMPLE_NO As String = "EXAMPLE_NO"

    ''' <summary>
    ''' These form keys carry the same text as the matching TABLE_ constants further down, for
    ''' example "PATENT_INFO" and "PRIORITY".
    ''' </summary>
    Public Const KEY_FORM_PATENT_INFO As String = "PATENT_INFO"
    Public Const KEY_FORM_APPLICANT As String = "APPLICANT"
    Public Const KEY_FORM_INVENTOR As String = "INVENTOR"
    Public Const KEY_FORM_AGENT As String = "AGENT"
    Public Const KEY_FORM_PRIORITY As String = "PRIORITY"
    Public Const KEY_FORM_PRIORITY_PARIS As String = "PRIORITY_PARIS"

    Public Const KEY_FORM_ALL As String = "ALL"
#End Region

#Region "Sub Contents 2010.9.10"
    ''' <summary>
    ''' This is a composite-format placeholder, so String.Format(KEY_SUB_CONTENTS_NO, 3) yields "3".
    ''' </summary>
    Public Const KEY_SUB_CONTENTS_NO As String = "{0}"
    ''' <summary>
    ''' Matches one or more consecutive digits, so "12a34" yields the two matches "12" and "34".
    ''' </summary>
    Public Const PATTERN_NUMBER As String = "\d+"
    ''' <summary>
    ''' Matches the mark ー only at the very end of the text, captured as group 1, so a ー in the
    ''' middle of the text is not matched.
    ''' </summary>
    Public Const PATTERN_ENDWORD As String = "(ー$)"
#End Region

#Region "COMMON TEXT"
    ''' <summary>
    ''' Keys for text shared across forms. KEY_SUBJECT, KEY_METHOD and KEY_INDUSTRY repeat the text
    ''' of the matching KEY_FORM_ keys.
    ''' </summary>
    Public Const KEY_TITLE As String = "TITLE"
    Public Const KEY_PATENT_TYPE As String = "PATENT_TYPE"
    Public Const KEY_SUBJECT As String = "SUBJECT"
    Public Const KEY_METHOD As String = "METHOD"
    Public Const KEY_SELECT_FIGURE As String = "SELECT_FIGURE"
    Public Const KEY_PATENT_DOC As String = "PATENT_DOC"
    Public Const KEY_NOT_PATENT_DOC As String = "NOT_PATENT_DOC"
    Public Const KEY_PATENT_DOC_NO As String = "PATENT_DOC_NO"
    Public Const KEY_NOT_PATENT_DOC_NO As String = "NOT_PATENT_DOC_NO"
    Public Const KEY_INDUSTRY As String = "INDUSTRY"

#End Region

#Region "特許情報画面関連 2015.2.11"
    ''' <summary>
    ''' Keys for the common form information and the form name and sub-contents parts.
    ''' </summary>
    Public Const KEY_COMMON_FORM_INFO As String = "COMMON_FORM_INFO"
    Public Const KEY_FORM_NAME As String = "FORM_NAME"
    Public Const KEY_SUB_CONTENTS As String = "SUB_CONTENTS"

    Public Const KEY_DOC_KEYWORD As String = "DOC_KEYWORD"
    Public Const KEY_DOC_ITEM As String = "DOC_ITEM"

    ''' <summary>
    ''' One keyword key per section, each formed by adding a section name to DOC_KEYWORD_.
    ''' </summary>
    Public Const KEY_DOC_KEYWORD_SUMMARY As String = "DOC_KEYWORD_SUMMARY"
    Public Const KEY_DOC_KEYWORD_BIBLIOGRAPHY As String = "DOC_KEYWORD_BIBLIOGRAPHY"
    Public Const KEY_DOC_KEYWORD_INVENTOR As String = "DOC_KEYWORD_INVENTOR"
    Public Const KEY_DOC_KEYWORD_APPLICANT As String = "DOC_KEYWORD_APPLICANT"
    Public Const KEY_DOC_KEYWORD_AGENT As String = "DOC_KEYWORD_AGENT"
    Public Const KEY_DOC_KEYWORD_PRIORITY As String = "DOC_KEYWORD_PRIORITY"
    Public Const KEY_DOC_KEYWORD_PRIORITY_PARIS As String = "DOC_KEYWORD_PRIORITY_PARIS"


    Public Const KEY_DOC_NAME As String = "DOC_NAME"
    Public Const KEY_FEE_PAYMENT As String = "FEE_PAYMENT"

    ''' 書誌情報用キー（名字に子が枝番を付与して必要なし）
    Public Const KEY_AGENT As String = "AGENT"
    ''' <summary>
    ''' KEY_AGENT, KEY_PRIORITY and KEY_PRIORITY_PARIS share their text with the KEY_FORM_ and
    ''' TABLE_ constants of the same suffix.
    ''' </summary>
    Public Const KEY_AGENT_APPOINT As String = "AGENT_APPOINT"
    Public Const KEY_PRIORITY As String = "PRIORITY"
    Public Const KEY_PRIORITY_PARIS As String = "PRIORITY_PARIS"

    ''' <summary>
    ''' This const is from ExForm table's KEY.
    ''' </summary>
    ''' <remarks></remarks>
    Public Const KEY_DOC_APPLICATION As String = "DOC_APPLICATION"

    ''' <summary>
    ''' Document keys. Each carries the DOC_ prefix, unlike the unprefixed DOC_KEY_ values further
    ''' down.
    ''' </summary>
    Public Const KEY_DOC_SPECIFICATION As String = "DOC_SPECIFICATION"

    Public Const KEY_DOC_SUMMARY As String = "DOC_SUMMARY"

    Public Const KEY_DOC_SUMMARYFIG As String = "DOC_SUMMARYFIG"

    Public Const KEY_DOC_CLAIM As String = "DOC_CLAIM"

    Public Const KEY_DOC_FIGURE As String = "DOC_FIGURE"

    ''' <summary>
    ''' The stored text is "DUMMY", the same as DOC_KEY_DUMMY.
    ''' </summary>
    Public Const KEY_DOC_DUMMY As String = "DUMMY"

    Public Const KEY_ID As String = "ID"

    ''' 特許関連テーブル 2015.2.11
    Public Const TABLE_PATENT_INFO As String = "PATENT_INFO"
    ''' <summary>
    ''' Table names. Each is the text used to address that table.
    ''' </summary>
    Public Const TABLE_APPLICANT_INFO As String = "APPLICANT_INFO"
    Public Const TABLE_INVENTOR_INFO As String = "INVENTOR_INFO"
    Public Const TABLE_AGENT_INFO As String = "AGENT_INFO"
    Public Const TABLE_PRIORITY As String = "PRIORITY"
    Public Const TABLE_PRIORITY_PARIS As String = "PRIORITY_PARIS"
    Public Const TABLE_COMMON_DOC As String = "COMMON_DOC"
    Public Const TABLE_FIGURE As String = "FIGURE"
    Public Const TABLE_TABLE_ETC As String = "TABLE_ETC"
    Public Const TABLE_MEMO As String = "MEMO"
    Public Const TABLE_VERSION As String = "VERSION"
    ''' <summary>
    ''' Column-style keys placed next to TABLE_VERSION. Both are plain upper-case names.
    ''' </summary>
    Public Const KEY_MAJOR As String = "MAJOR"
    Public Const KEY_MINOR As String = "MINOR"
#End Region

#Region "情報登録用 2014.12.18"
    ''' <summary>
    ''' Keys for registering information. Each trailing comment names the table or object it belongs
    ''' to, Document, Item or ExForm; KEY_FORM_ID and the first four keys carry none.
    ''' </summary>
    Public Const KEY_IDX As String = "IDX"
    Public Const KEY_IMAGE As String = "IMAGE"
    Public Const KEY_IMAGE_FILE As String = "IMAGE_FILE"
    Public Const KEY_TEXT As String = "TEXT"
    Public Const KEY_DOC_ID As String = "DOC_ID" 'Document
    Public Const KEY_APP_ITEM As String = "APP_ITEM" 'Item
    Public Const KEY_PARENT_ID As String = "PARENT_ID" 'Item
    Public Const KEY_ITEM_TYPE As String = "ITEM_TYPE" 'Item
    Public Const KEY_REQUIRED As String = "REQUIRED" 'Item
    Public Const KEY_INHERITABLE As String = "INHERITABLE" 'Item
    Public Const KEY_DATA_ALIGN As String = "DATA_ALIGN" 'Item
    Public Const KEY_MULTILINE As String = "MULTILINE" 'Item
    Public Const KEY_ALLOW_PLURAL As String = "ALLOW_PLURAL" 'Item
    Public Const KEY_NUMERIC As String = "NUMERIC" 'Item
    Public Const KEY_IS_FORM_TITLE As String = "IS_FORM_TITLE" 'Item
    Public Const KEY_IS_TOKKYO As String = "IS_TOKKYO" 'Item
    Public Const KEY_IS_DOC_TITLE As String = "IS_DOC_TITLE" 'Item
    Public Const KEY_IS_REGACY As String = "IS_REGACY" 'Item
    Public Const KEY_NAME As String = "NAME" 'ExForm
    Public Const KEY_SHORT_NAME As String = "SHORT_NAME" 'ExForm
    Public Const KEY_GET_EXAMPLE As String = "GET_EXAMPLE" 'ExForm
    Public Const KEY_KEYWORD As String = "KEYWORD" 'ExForm
    Public Const KEY_FORM_ID As String = "FORM_ID"
#End Region

#Region "WorkFlowMng 2015.10.21"
    ''' <summary>
    ''' Keys for workflow data. Each trailing comment gives the Japanese meaning of the key.
    ''' </summary>
    Public Const KEY_SEIRI_NO As String = "SEIRI_NO" '整理号
    Public Const KEY_PATENT_NAME As String = "PATENT_NAME" '特許名
    ''' <summary>
    ''' The stored text is "SUBMIT_ADDESSEE", which differs from the member name. Data keyed by it
    ''' must use that exact spelling.
    ''' </summary>
    Public Const KEY_SUBMIT_ADDRESS As String = "SUBMIT_ADDESSEE"  '提出先
    Public Const KEY_ORIGINAL_APPLICATION As String = "ORIGINAL_APPLICATION"   '基礎出願
    Public Const KEY_SUBMIT_DATE As String = "SUBMIT_DATE"   '提出期間

#Region "書誌情報用定数"
    ''' <summary>
    ''' Keys for bibliographic data. This region is nested inside the workflow region, so collapsing
    ''' the outer region hides it too.
    ''' </summary>
    Public Const KEY_INVENTOR As String = "INVENTOR"
    Public Const KEY_APPLICANT As String = "APPLICANT"
    Public Const KEY_PAYMENT_YEAR As String = "PAYMENT_YEAR"
    Public Const KEY_IPC As String = "IPC"
    Public Const KEY_LETTER_NO As String = "LETTER_NO"
    Public Const KEY_FEE_ACCOUNT_NO As String = "FEE_ACCOUNT_NO"
    Public Const KEY_FEE As String = "FEE"
    Public Const KEY_SPECIAL_NOTE As String = "SPECIAL_NOTE"

    ''' <summary>
    ''' Per-person and per-priority field keys. Each value equals its member name minus the KEY_
    ''' prefix.
    ''' </summary>
    Public Const KEY_DOCUMENT_NO As String = "DOCUMENT_NO"
    Public Const KEY_APP_NO As String = "APP_NO"
    Public Const KEY_INVENTOR_NAME As String = "INVENTOR_NAME"
    Public Const KEY_IS_COMPANY As String = "IS_COMPANY"
    Public Const KEY_COUNTRY As String = "COUNTRY"
    Public Const KEY_APPLICANT_NAME As String = "APPLICANT_NAME"
    Public Const KEY_APPLICANT_NAME_FOREIGN As String = "APPLICANT_NAME_FOREIGN"
    Public Const KEY_DISC_NO As String = "DISC_NO"
    Public Const KEY_PRESIDENT As String = "PRESIDENT"
    Public Const KEY_APPLICANT_ADDRESS As String = "APPLICANT_ADDRESS"
    Public Const KEY_APPLICANT_ADDRESS_FOREIGN As String = "APPLICANT_ADDRESS_FOREIGN"
    Public Const KEY_APPLICANT_TEL As String = "APPLICANT_TEL"
    Public Const KEY_APPLICANT_FAX As String = "APPLICANT_FAX"
    Public Const KEY_INVENTOR_ADDRESS As String = "INVENTOR_ADDRESS"
    Public Const KEY_AGENT_TYPE As String = "AGENT_TYPE"
    Public Const KEY_LOWYER As String = "LOWYER"
    Public Const KEY_PAT_LOWYER As String = "PAT_LOWYER"
    Public Const KEY_IS_APPOINT As String = "IS_APPOINT"
    Public Const KEY_AGENT_ADDRESS As String = "AGENT_ADDRESS"
    Public Const KEY_AGENT_NAME As String = "AGENT_NAME"
    Public Const KEY_AGENT_TEL As String = "AGENT_TEL"
    Public Const KEY_AGENT_FAX As String = "AGENT_FAX"
    Public Const KEY_AGENT_CONTACT_INFO As String = "AGENT_CONTACT_INFO"
    Public Const KEY_APPLICATION_NO As String = "APPLICATION_NO"
    Public Const KEY_SEIRI_NO_PRIORITY As String = "SEIRI_NO_PRIORITY"
    Public Const KEY_INTERNATIONAL_APPLICATION_NO As String = "INTERNATIONAL_APPLICATION_NO"
    Public Const KEY_APPLICATION_DATE As String = "APPLICATION_DATE"
    Public Const KEY_APPLICATION_NO_PARIS As String = "APPLICATION_NO_PARIS"
    Public Const KEY_IS_PCT As String = "IS_PCT"
    Public Const KEY_COUNTRY_NAME As String = "COUNTRY_NAME"
    Public Const KEY_OFFER_CERTIFICATE As String = "OFFER_CERTIFICATE"
    Public Const KEY_APPLICATION_NO_OFFER As String = "APPLICATION_NO_OFFER"
#End Region

#Region "SendPacketMail 2016.11.24"
    ''' <summary>
    ''' Keys for the submitted-items list. Each list entry key extends DOC_LIST with a document
    ''' suffix.
    ''' </summary>
    Public Const KEY_DOC_LIST As String = "DOC_LIST" '提交物件目录

    Public Const KEY_DOC_LIST_SPECIFICATION As String = "DOC_LIST_SPECIFICATION" '発明の名称
    Public Const KEY_DOC_LIST_CLAIM As String = "DOC_LIST_CLAIM"    '特許請求の範囲番号
    Public Const KEY_DOC_LIST_SUMMARY As String = "DOC_LIST_SUMMARY"    '要約書の通数
    Public Const KEY_DOC_LIST_FIGURE As String = "DOC_LIST_FIGURE"    '図面の通数

#End Region

#Region "ITEM TYPE"
    ''' <summary>
    ''' Three codes, 0 to 2, for the kind of item. Stored or compared data depends on these exact
    ''' numbers.
    ''' </summary>
    Public Const ITEM_TYPE_OWNER As Integer = 0
    Public Const ITEM_TYPE_CONTENTS As Integer = 1
    Public Const ITEM_TYPE_SUB_CONTENTS As Integer = 2
#End Region

#Region "ITEM DATA ALIGN"
    ''' <summary>
    ''' Alignment codes 0 to 2, where 0 stands for no alignment.
    ''' </summary>
    Public Const ITEM_DATA_ALIGN_NONE As Integer = 0
    Public Const ITEM_DATA_ALIGN_BELOW As Integer = 1
    Public Const ITEM_DATA_ALIGN_RIGHT As Integer = 2
#End Region

#Region "ITEM LINE ALLOW"
    ''' <summary>
    ''' Line-mode codes 0 to 2. ITEM_MULTILINE here is an Integer, distinct from the String key
    ''' KEY_MULTILINE.
    ''' </summary>
    Public Const ITEM_SINGLELINE As Integer = 0
    Public Const ITEM_MULTILINE As Integer = 1
    Public Const ITEM_PROHIBIT_MULTILINE As Integer = 2
#End Region

#Region "ITEM NUMERIC"
    ''' <summary>
    ''' Numeric-mode codes 0 to 2. ITEM_NUMERIC is an Integer, distinct from the String key
    ''' KEY_NUMERIC.
    ''' </summary>
    Public Const ITEM_NOT_NUMERIC As Integer = 0
    Public Const ITEM_NUMERIC As Integer = 1
    Public Const ITEM_NUMERIC_SUFFIX As Integer = 2
#End Region

    ''' <summary>
    ''' Document keys without a prefix. Several repeat other keys' text, such as "CLAIM" in
    ''' KEY_FORM_CLAIM and "FIGURE" in TABLE_FIGURE.
    ''' </summary>
    Public Const DOC_KEY_APPLICATION As String = "APPLICATION"
    Public Const DOC_KEY_SPECIFICATION As String = "SPECIFICATION"
    Public Const DOC_KEY_CLAIM As String = "CLAIM"
    Public Const DOC_KEY_SUMMARY As String = "SUMMARY"
    Public Const DOC_KEY_SUMMARYFIG As String = "SUMMARYFIG"
    Public Const DOC_KEY_FIGURE As String = "FIGURE"
    Public Const DOC_KEY_INVENTOR As String = "INVENTOR"
    Public Const DOC_KEY_APPLICANT As String = "APPLICANT"
    Public Const DOC_KEY_AGENT As String = "AGENT"
    Public Const DOC_KEY_AGENT_APPOINT As String = "AGENT_APPOINT"
    Public Const DOC_KEY_PRIORITY As String = "PRIORITY"
    Public Const DOC_KEY_PRIORITY_PARIS As String = "PRIORITY_PARIS"
    Public Const DOC_KEY_PATENT_NAME As String = "PATENT_NAME"
    Public Const DOC_KEY_OUTLINE As String = "OUTLINE"
    Public Const DOC_KEY_FEE_PAYMENT As String = "FEE_PAYMENT"
    Public Const DOC_KEY_FEE As String = "FEE"
    Public Const DOC_KEY_DUMMY As String = "DUMMY"

#Region "Document ID 2016.11.24"
    ''' <summary>
    ''' Document IDs 1 to 6. SUMMARYFIG is 6 and FIGURE is 5, so numeric order differs from the
    ''' DOC_KEY_ list, where SUMMARYFIG comes before FIGURE.
    ''' </summary>
    Public Const DOC_ID_APPLICATION As Integer = 1
    Public Const DOC_ID_SPECIFICATION As Integer = 2
    Public Const DOC_ID_CLAIM As Integer = 3
    Public Const DOC_ID_SUMMARY As Integer = 4
    Public Const DOC_ID_FIGURE As Integer = 5
    Public Const DOC_ID_SUMMARYFIG As Integer = 6
#End Region

    ''' <summary>
    ''' Chinese captions used as document labels.
    ''' </summary>
    Public Const DOC_NAME As String = "文件名"
    Public Const DOC_SPECIAL_NOTE As String = "特别记载事项"
    Public Const DOC_SEIRI_NO As String = "整理号"
    Public Const DOC_SUBMIT_DATE As String = "提交日"
    Public Const DOC_ISSUE_DATE As String = "发行日"
    Public Const DOC_SEND_DATE As String = "发送日"
    Public Const DOC_DESTINATION As String = "收件人"
    Public Const DOC_DESTINATION_PERSON As String = "专利局局长"
    Public Const DOC_IPC As String = "国际专利分类"
    Public Const DOC_ADDRESS As String = "地址或住址"
    Public Const DOC_ADDRESS_FOREIGN As String = "地址或住址的原文记载"
    Public Const DOC_INVENTOR_NAME As String = "名字"
    Public Const DOC_DISC_NO As String = "识别号"
    Public Const DOC_APPLICANT_NAME As String = "名字或称呼"
    Public Const DOC_APPLICANT_NAME_FOREIGN As String = "名字或称呼的原文记载"
    Public Const DOC_PRESIDENT As String = "代表"
    Public Const DOC_COUNTRY As String = "国籍"
    Public Const DOC_APPLICANT_TEL As String = "电话号"
    Public Const DOC_APPLICANT_FAX As String = "传真号"
    Public Const DOC_LOWYER As String = "律师"
    Public Const DOC_PAT_LOWYER As String = "专利代理人"
    Public Const DOC_AGENT_NAME As String = "姓名或名称"
    ''' <summary>
    ''' DOC_AGENT_TEL and DOC_AGENT_FAX hold the same text as DOC_APPLICANT_TEL and
    ''' DOC_APPLICANT_FAX, so the caption alone cannot tell an agent field from an applicant field.
    ''' </summary>
    Public Const DOC_AGENT_TEL As String = "电话号"
    Public Const DOC_AGENT_FAX As String = "传真号"
    Public Const DOC_AGENT_CONTACT_INFO As String = "联系地址"
    Public Const DOC_COUNTRY_NAME As String = "国名"
    Public Const DOC_APPLICATION_NO As String = "申请号"
    Public Const DOC_APPLICATION_DATE As String = "申请日"
    Public Const DOC_INTERNATIONAL_APPLICATION_NO As String = "国际申请号"
    Public Const DOC_OFFER_CERTIFICATE As String = "优先权证明文件提供国（机关)"
    Public Const DOC_APPLICATION_NO_OFFER As String = "提供国（机关）的申请号"
    Public Const DOC_PAYMENT_YEAR As String = "缴纳年份"
    ''' <summary>
    ''' Has a {0} placeholder for the final year, filled for example with
    ''' String.Format(DOC_PAYMENT_YEAR_EXP, 3).
    ''' </summary>
    Public Const DOC_PAYMENT_YEAR_EXP As String = "从第1年份到第{0}年份"
    Public Const DOC_FEE_PAYMENT As String = "手续费的显示"
    Public Const DOC_FEE As String = "缴纳金额"
    Public Const DOC_ITEM_LIST As String = "提交物件目录"
    Public Const DOC_ITEM_NAME As String = "物件名"
    Public Const DOC_LETTER_NO As String = "总委托书号"
    Public Const DOC_SUMMARY As String = "摘要"
    Public Const DOC_SUBJECT As String = "目的"
    Public Const DOC_METHOD As String = "解决方式"
    Public Const DOC_SELECTED_FIGURE As String = "摘要附图"
    Public Const DOC_NO_FIGURE As String = "无"
    Public Const DOC_SUBMIT_WORD As String = "提出的"    '提出の

    ''' <summary>
    ''' Short document names. DOC_SIMPLE_NAME_SUMMARY repeats the text of DOC_SUMMARY.
    ''' </summary>
    Public Const DOC_SIMPLE_NAME_APPLICATION As String = "申请书"
    Public Const DOC_SIMPLE_NAME_SPECIFICATION As String = "说明书"
    Public Const DOC_SIMPLE_NAME_CLAIM As String = "权利要求书"
    Public Const DOC_SIMPLE_NAME_SUMMARY As String = "摘要"
    Public Const DOC_SIMPLE_NAME_FIGURE As String = "附图"


#End Region

#Region "Tip"
    ''' <summary>
    ''' Tooltip texts. TIP_COMMON_SHOW_TIPS needs String.Format for its {0}, and TIP_COMMON_SELECT
    ''' and TIP_COMMON_SET hold identical text.
    ''' </summary>
    Public Const TIP_COMMON_SHOW_MENU As String = "把主界面显示在前面。"
    Public Const TIP_COMMON_SHOW_TIPS As String = "显示制成{0}的方法（帮助）。"
    Public Const TIP_COMMON_CLOSE As String = "关闭该窗口。"
    Public Const TIP_COMMON_SELECT As String = "把选择的内容显示在前界面上并关闭此界面。"
    Public Const TIP_COMMON_SET As String = "把选择的内容显示在前界面上并关闭此界面。"
    Public Const TIP_COMMON_SAVE_OK As String = "保存输入内容，并关闭界面"
    Public Const TIP_COMMON_SAVE_ADD As String = "追加输入的内容。"
    Public Const TIP_COMMON_SET_CANCEL As String = "消除设定的内容并关闭此界面。"
    Public Const TIP_COMMON_SAVE_CANCEL As String = "放弃输入内容，并关闭界面"
    Public Const TIP_COMMON_PROCESS_CANCEL As String = "停止处理"
#End Region

    ''' <summary>
    ''' 正則式パターン
    ''' </summary>
    ''' <remarks></remarks>
    Public Const GRP_NUMS As String = "NUMS"
    ''' <summary>
    ''' Each ? makes the single character before it optional, so this matches 权利要, 权利要求, 权利要书 and
    ''' 权利要求书, followed by any ASCII or full-width spaces.
    ''' </summary>
    Public Const CLAIM_KEY_PTN As String = "权利要求?书?[ 　]*"
    ''' <summary>
    ''' Matches either the two-character word 乃至 or any one character from the class, captured as
    ''' group 1. Inside the class, \- is a literal hyphen, not a range.
    ''' </summary>
    Public Const DELI_PTN As String = "(乃至|[，,、､和的或与至到及～‐－―\-])"   '削除対象の記号
    ''' <summary>
    ''' Anchored at both ends, so the whole token must be a single range marker. For example, "至"
    ''' matches, while "，" and "至到" do not.
    ''' </summary>
    Public Const DELI_RANGE_PTN As String = "^(乃至|[\-～至到])$"   '範囲表記
    Public Const CLAIM_NO_PTN As String = "\d+"
    ''' <summary>
    ''' NUMS captures the numbers after the claim word, allowing optional parentheses and repeated
    ''' delimiter-and-number pairs. For "权利要求1至3", NUMS is "1至3"; for "权利要求1、权利要求5", NUMS is
    ''' "1、权利要求5".
    ''' </summary>
    Public Const PARENT_CLAIM_PTN As String = "权利要求?书?[ 　]*(?<NUMS>\(?\d+((乃至|[，,、､和的或与至到及～‐－―\-])(权利要求?书?[ 　]*)?\d+)*\)?)"   '権利要求項：数字都度未対応
    Public Const ORDINAL_KEY As String = "第"   '序数語
    ''' <summary>
    ''' Matches a run of the numerals 一 to 十 or a run of digits, so "十二" matches as one token.
    ''' </summary>
    Public Const ORDINAL_NO_PTN As String = "([一二三四五六七八九十]+|\d+)"
    ''' <summary>
    ''' A comma (ASCII, 、 or full-width ，), optional whitespace, then 其 followed by 特征, 包括 or 中.
    ''' </summary>
    Public Const INDEPENDENT_PTN As String = "[,、,，]\s*其(特征|包括|中)"   '独立項
    ''' <summary>
    ''' .NET alternation tries options left to right. 任一 comes after 任一项, so in "任一项" the longer
    ''' word matches whole.
    ''' </summary>
    Public Const CLAIM_UNIQUE_PTN As String = "(任何一项|任一项|任意一项|任一)"   '請求項を引用する語
    ''' <summary>
    ''' 所述的 is listed before 所述 so that the longer word is matched first. ABOVE_MENTIONED_PATTERN is
    ''' the same list captured as the named group GRP_ABOVE.
    ''' </summary>
    Public Const ABOVE_PATTERN As String = "(所述的|所述|前記|上記|前述|上述|当該|该|該)"   '先述語
    Public Const GRP_ABOVE As String = "ABOVE"
    Public Const ABOVE_MENTIONED_PATTERN As String = "(?<ABOVE>所述的|所述|前記|上記|前述|上述|当該|该|該)"   '先述語
    ''' <summary>
    ''' These group names must match the (?&lt;...&gt;) names in the PL patterns below, since
    ''' results are read by name from Match.Groups.
    ''' </summary>
    Public Const GRP_LEFT As String = "LEFT"
    Public Const GRP_DELI As String = "DELI"
    Public Const GRP_RIGHT As String = "RIGHT"
    Public Const GRP_KEY As String = "KEY"
    ''' <summary>
    ''' Anchored at the start of the input. For "1至权利要求3", LEFT is "1", DELI is "至", KEY is "权利要求"
    ''' and RIGHT is "3".
    ''' </summary>
    Public Const PARENT_CLAIM_PL_PTN As String = "^(?<LEFT>\d+)(?<DELI>(乃至|[，,、､和的或与至到及～‐－―\-]))(?<KEY>权利要求?书?[ 　]*)?(?<RIGHT>\d+)"   '権利要求項の範囲
    ''' <summary>
    ''' Not anchored, and KEY may appear before LEFT and again after DELI. For "权利要求2或3中", KEY is
    ''' "权利要求", LEFT is "2", DELI is "或" and RIGHT is "3", and the trailing 中 is consumed.
    ''' </summary>
    Public Const PARENT_CLAIM_PL_PTN2 As String = "(?<KEY>权利要求?书?[ 　]*)?(?<LEFT>\d+)(?<DELI>(乃至|[，,、､和的或与至到及～‐－―\-]))(?<KEY>权利要求?书?[ 　]*)*?(?<RIGHT>\d+)中*"    '権利要求項の範囲
    Public Const GRP_SIGN As String = "SIGN"
    ''' <summary>
    ''' Alphanumeric runs joined by hyphens, with an optional trailing ' or ’, so "10-2a'" matches
    ''' as one sign.
    ''' </summary>
    Public Const SIGN_NO_PTN As String = "[\dA-Za-z]+(\-[\dA-Za-z]+)*['’]?"  '符号語
    ''' <summary>
    ''' The + after the delimiter group requires at least two signs, with optional brackets. In
    ''' "1-3", the hyphen can belong to a sign or be a delimiter; backtracking splits it as 1, -, 3
    ''' to satisfy the +.
    ''' </summary>
    Public Const SIGN_RANGE_PTN As String = "(?<SIGN>[\(（]?[\dA-Za-z]+(\-[\dA-Za-z]+)*['’]?((乃至|[，,、､和的或与至到及～‐－―\-])[\dA-Za-z]+(\-[\dA-Za-z]+)*['’]?)+[\)）]?)"  '符号範囲
    ''' <summary>
    ''' Same as SIGN_RANGE_PTN but with * instead of +, so a single sign such as "12" also matches.
    ''' </summary>
    Public Const SIGN_RANGE_PTN2 As String = "(?<SIGN>[\(（]?[\dA-Za-z]+(\-[\dA-Za-z]+)*['’]?((乃至|[，,、､和的或与至到及～‐－―\-])[\dA-Za-z]+(\-[\dA-Za-z]+)*['’]?)*[\)）]?)"  '符号範囲
    Public Const DEFAULT_TIP_FONT_NAME As String = "SimSun-ExtB"

    ''' <summary>
    ''' TooTip表示時に起動元テキスト前に付与する文字列
    ''' </summary>
    ''' <remarks></remarks>
    Public Const BRACKET1_START As String = """"
    ''' <summary>
    ''' Both BRACKET1_START and BRACKET1_END are a single double-quote character, since """" in
    ''' Visual Basic denotes one ".
    ''' </summary>
    Public Const BRACKET1_END As String = """"


End Class
