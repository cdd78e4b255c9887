''' <summary>
''' Gathers the database schema names into one class of public constants: the table names, the
''' column names, a row-count limit of 1000, and a count alias named CNT. It has no methods and no
''' state. Other code can refer to these shared names instead of repeating literal strings. Each
''' value must match the real table or column name in the database exactly.
''' </summary>
Public Class clsTermDBConst_CW

    'テーブル
    Public Const TERM_DB_TABLE_PARAMS As String = "M_PARAMS"          'パラメータテーブル
    ''' <summary>
    ''' Public Const values are copied into each caller when it compiles, so a caller in another
    ''' assembly keeps the old value until it is rebuilt.
    ''' </summary>
    Public Const TERM_DB_TABLE_SUPER_LOW As String = "T_SUPER_LOW"    '上下位語テーブル
    Public Const TERM_DB_TABLE_EXAMPLE As String = "T_EXAMPLE"        '例示語テーブル
    Public Const TERM_DB_TABLE_TERM As String = "T_TERM"              '専門用語テーブル
    Public Const TERM_DB_TABLE_SPECIFICATION As String = "T_SPEC"     '明細書テーブル
    Public Const TERM_DB_TABLE_SPEC_HEADER As String = "T_SPEC_HEADER"  '明細書ヘッダーテーブル
    Public Const TERM_DB_TABLE_SPEC_IMAGE As String = "T_SPEC_IMAGE"  '明細書画像テーブル
    Public Const TERM_DB_TABLE_THESAURUS As String = "T_THESAURUS"    'シソーラステーブル
    Public Const TERM_DB_TABLE_APPLICANT As String = "T_APPLICANT"    '出願人紐づけテーブル
    Public Const TERM_DB_TABLE_INVENTOR As String = "T_INVENTOR"      '発明者紐づけテーブル
    ''' <summary>
    ''' The master tables use the M_ prefix, like the parameter table above, while the linking
    ''' tables use T_.
    ''' </summary>
    Public Const TERM_DB_MASTER_APPLICANT As String = "M_APPLICANT"    '出願人マスタテーブル
    Public Const TERM_DB_MASTER_INVENTOR As String = "M_INVENTOR"      '発明者マスタテーブル


    'キーコラム
    Public Const TERM_DB_KEY_SUPER As String = "WORD_SUPER"                   '上位語
    Public Const TERM_DB_KEY_LOW As String = "WORD_LOW"                       '下位語
    Public Const TERM_DB_KEY_NOTE As String = "WORD_NOTE"                     '注
    ''' <summary>
    ''' The constant name does not match its value: the column this refers to is EX_TITLE.
    ''' </summary>
    Public Const TERM_DB_KEY_METHOD As String = "EX_TITLE"                   '用例
    Public Const TERM_DB_KEY_EXAMPLE As String = "EX_SENTENCE"
    ''' <summary>
    ''' These three columns all share the TERM_ prefix.
    ''' </summary>
    Public Const TERM_DB_KEY_TERM As String = "TERM_WORD"               '検出語
    Public Const TERM_DB_KEY_KANA As String = "TERM_KANA"
    Public Const TERM_DB_KEY_MEAN As String = "TERM_MEAN"
    Public Const TERM_DB_KEY_HEADER_ID As String = "HEADER_ID"                'ヘッダーID（DBで採番する識別Number）
    Public Const TERM_DB_KEY_SOURCE As String = "SRC_FILE"                '出願ソースファイル名称
    Public Const TERM_DB_KEY_DOC_NO As String = "DOC_NO"                      '出願番号
    Public Const TERM_DB_KEY_PATENT_NAME As String = "PATENT_NAME"            'パテントフェーズソースファイル名称
    Public Const TERM_DB_KEY_FILE_TIME_STAMP As String = "FILE_TIME_STAMP"    'ファイル更新日時
    Public Const TERM_DB_KEY_APP_DATE As String = "APP_DATE"                   '登録日時
    Public Const TERM_DB_KEY_SEIRI_NO As String = "SEIRI_NO"                  '整理番号
    Public Const TERM_DB_KEY_IPC As String = "IPC"                            '国際特許分類
    Public Const TERM_DB_KEY_APPLICANT_ID As String = "APPLICANT_ID"          '出願人ID
    Public Const TERM_DB_KEY_APPLICANT_NAME As String = "APPLICANT_NAME"      '出願人名称
    Public Const TERM_DB_KEY_INVENTOR_ID As String = "INVENTOR_ID"            '発明者ID
    Public Const TERM_DB_KEY_INVENTOR_NAME As String = "INVENTOR_NAME"        '発明者
    ''' <summary>
    ''' The constant name does not match its value: the column this refers to is ITEM_ID.
    ''' </summary>
    Public Const TERM_DB_KEY_FORM_KEY As String = "ITEM_ID"         'テンプレートキー
    Public Const TERM_DB_KEY_PARAGRAPH As String = "PARAGRAPH_NO"               '段落番号
    Public Const TERM_DB_KEY_SENTENCE As String = "SENTENCE_NO"                 '文番号
    ''' <summary>
    ''' ID has no table prefix, so nothing in this value ties it to one particular table.
    ''' </summary>
    Public Const TERM_DB_KEY_ID As String = "ID"                              'レコードキー
    Public Const TERM_DB_KEY_USER_DIV As String = "USER_DIV"                  'ユーザ識別
    Public Const TERM_DB_KEY_DELETE_FLAG As String = "DELETE_FLG"              '削除フラグ
    Public Const TERM_DB_KEY_GROUP As String = "TH_GROUP"                     'シソーラスグループ
    Public Const TERM_DB_KEY_WORD As String = "TH_WORD"                        'シソーラス語
    Public Const TERM_DB_KEY_IMG_TYPE As String = "IMG_TYPE"                        '画像タイプ
    Public Const TERM_DB_KEY_DOC_ID As String = "DOC_ID"                        '文書ID
    Public Const TERM_DB_KEY_IMG_NO As String = "IMG_NO"                        '画像連番
    Public Const TERM_DB_KEY_IMG_FILE_NAME As String = "IMG_FILE_NAME"                        '画像ファイル名

    'その他定数
    Public Const TERM_DB_SEARCH_CNT_MAX As Integer = 1000   '最大検索件数
    ''' <summary>
    ''' Although it sits in the other-constants group, CNT is a String column name or alias, not a
    ''' number.
    ''' </summary>
    Public Const TERM_DB_KEY_COUNT As String = "CNT"         '件数 (絞込み用件数)

End Class
