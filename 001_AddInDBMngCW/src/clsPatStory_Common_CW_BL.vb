' Collects the shared constants of the class: edition codes and their display names, file
' extensions and file-dialog filter strings, help file and topic names, HTML templates with "##"
' placeholders, and regular-expression patterns that find claim words, ordinal numbers, numeric
' values and reference signs in patent text written in Chinese. Nothing here holds state or runs
' logic. The only callable members are two Win32 functions bound through DllImport: a public one
' that reads a urlmon session option such as the user agent, and a private window lookup that only
' code inside this class can call.
Partial Public Class clsPatStory_Common_CW_BL
    ''' <summary>
    ''' "PS" is a prefix of PS1 to PS5 and of many edition codes such as PSA and PSZ, so a
    ''' StartsWith check against it cannot tell a series from an edition; only exact comparison can.
    ''' </summary>
    Public Const APP_ID_APP_CHK As String = "PS"

    Public Const APP_ID_APP As String = "PS1"
    Public Const APP_ID_CHK As String = "PS2"
    Public Const APP_ID_RES As String = "PS3"
    Public Const APP_ID_MNG As String = "PS4"
    Public Const APP_ID_ANA As String = "PS5"

    ''' <summary>
    ''' Every code in this class is a distinct three-character string apart from "PS", but the
    ''' letters do not follow the constant names: APP_ID_L_CG is "PSX" and APP_ID_L_CKS is "PKZ", so
    ''' a code cannot be built from a name suffix and must be taken from here.
    ''' </summary>
    Public Const APP_ID_L_A As String = "PSA"
    Public Const APP_ID_L_B As String = "PSB"
    Public Const APP_ID_L_R As String = "PSR"
    Public Const APP_ID_L_C As String = "PSC"
    Public Const APP_ID_L_G As String = "PSG"
    Public Const APP_ID_L_S As String = "PSS"
    Public Const APP_ID_L_T As String = "PST"
    Public Const APP_ID_L_K As String = "PSK"
    Public Const APP_ID_L_AR As String = "PAR"
    Public Const APP_ID_L_AW As String = "PAW"
    Public Const APP_ID_L_BR As String = "PBR"
    Public Const APP_ID_L_CG As String = "PSX"
    Public Const APP_ID_L_CS As String = "PSV"
    Public Const APP_ID_L_GS As String = "PSW"
    Public Const APP_ID_L_CK As String = "PCK"
    Public Const APP_ID_L_CKS As String = "PKZ"
    Public Const APP_ID_L_CT As String = "PCT"
    Public Const APP_ID_L_CGS As String = "PSY"
    Public Const APP_ID_L_CRS As String = "PYV"
    Public Const APP_ID_L_CST As String = "PCZ"
    Public Const APP_ID_L_ST As String = "PSZ"

    Public Const APP_ID_P_R As String = "PZR"
    Public Const APP_ID_P_W As String = "PVW"
    Public Const APP_ID_CHK_P_R As String = "PWR"
    Public Const APP_ID_P_K As String = "PZK"
    Public Const APP_ID_P_S As String = "PZS"
    Public Const APP_ID_P_T As String = "PZT"
    Public Const APP_ID_P_ST As String = "PZZ"
    Public Const APP_ID_P_AS As String = "PZW"
    Public Const APP_ID_P_KS As String = "PKS"
    Public Const APP_ID_P_KST As String = "PKW"
    Public Const APP_ID_P_RS As String = "PRS"
    Public Const APP_ID_CHK_P_W As String = "PZY"
    Public Const APP_ID_P_SW As String = "PYS"
    Public Const APP_ID_S_C As String = "PPC"

    ''' <summary>
    ''' This group mixes the prefixes PX, PW, PK and PA, which the plus group (PWR, PKS) and the
    ''' light group (PAR, PAW) also use, so grouping codes by their second letter does not separate
    ''' the groups.
    ''' </summary>
    Public Const APP_ID_ACS As String = "PXS"
    Public Const APP_ID_ACT As String = "PXT"
    Public Const APP_ID_ACST As String = "PXZ"
    Public Const APP_ID_ACR As String = "PXR"
    Public Const APP_ID_ACRS As String = "PXY"
    Public Const APP_ID_ACRT As String = "PXX"
    Public Const APP_ID_ACSW As String = "PWS"
    Public Const APP_ID_ACKRS As String = "PKY"
    Public Const APP_ID_ACRST As String = "PXW"
    Public Const APP_ID_ACKRST As String = "PAY"
    Public Const APP_ID_ACKST As String = "PAV"
    Public Const APP_ID_ACKRSTW As String = "PAZ"

    Public Const APP_ID_L_P As String = "PSP"
    Public Const APP_ID_P_U As String = "PZU"
    Public Const APP_ID_L_U As String = "PSU"
    Public Const APP_ID_L_M As String = "PSM"
    Public Const APP_ID_L_V As String = "PVS"
    Public Const APP_ID_L_MU As String = "PMU"
    Public Const APP_ID_L_UV As String = "PUV"
    Public Const APP_ID_L_MUV As String = "PMW"
    Public Const APP_ID_P_M As String = "PZM"
    Public Const APP_ID_P_V As String = "PZV"
    Public Const APP_ID_P_MV As String = "PVM"

    Public Const SERIES_NAME_APP_CHK As String = "辅助撰写＆校对版"
    Public Const SERIES_NAME_APP As String = "辅助撰写版"
    Public Const SERIES_NAME_CHK As String = "校对版"
    Public Const SERIES_NAME_RES As String = "辅助答复审查意见版"
    Public Const SERIES_NAME_MNG As String = "管理版"
    Public Const SERIES_NAME_ANA As String = "解读版"

    ''' <summary>
    ''' The letters after the half-width "Light " or "Plus " are full-width, so comparing against
    ''' half-width text such as "Light K" fails unless widths are normalised first.
    ''' </summary>
    Public Const APP_NAME_L_K As String = "Light Ｋ"
    Public Const APP_NAME_L_AW As String = "Light ＡＷ"
    Public Const APP_NAME_L_CK As String = "Light ＣＫ"
    Public Const APP_NAME_L_CKS As String = "Light ＣＫＳ"
    Public Const APP_NAME_L_CT As String = "Light ＣＴ"
    Public Const APP_NAME_L_CRS As String = "Light ＣＲＳ"
    Public Const APP_NAME_L_CST As String = "Light ＣＳＴ"

    ''' <summary>
    ''' Display names are not unique: "Plus Ｒ" is shared by APP_NAME_CHK_P_R, APP_NAME_P_R and
    ''' APP_NAME_ACR, and "Plus ＳＴ" by APP_NAME_P_ST, APP_NAME_P_Z and APP_NAME_ACST, so a name
    ''' cannot be mapped back to a single code.
    ''' </summary>
    Public Const APP_NAME_P_W As String = "Plus Ｗ"
    Public Const APP_NAME_CHK_P_R As String = "Plus Ｒ"
    Public Const APP_NAME_P_K As String = "Plus Ｋ"
    Public Const APP_NAME_P_ST As String = "Plus ＳＴ"
    Public Const APP_NAME_P_KS As String = "Plus ＫＳ"
    Public Const APP_NAME_P_KST As String = "Plus ＫＳＴ"
    Public Const APP_NAME_P_RS As String = "Plus ＲＳ"
    Public Const APP_NAME_CHK_P_W As String = "Plus Ｗ"
    Public Const APP_NAME_P_SW As String = "Plus ＳＷ"
    Public Const APP_NAME_ACSW As String = "Plus ＳＷ"
    Public Const APP_NAME_ACKRS As String = "Plus ＫＲＳ"
    Public Const APP_NAME_ACKST As String = "Plus ＫＳＴ"
    Public Const APP_NAME_ACKRST As String = "Plus ＫＲＳＴ"
    Public Const APP_NAME_ACKRSTW As String = "Plus ＫＲＳＴＷ"

    ''' <summary>
    ''' In Visual Basic the doubled quote inside these literals is one quote character in the stored
    ''' value.
    ''' </summary>
    Public Const APP_NAME_L_M As String = "Light Ｋ""ライトＭ"
    Public Const APP_NAME_L_V As String = "Light Ｋ""ライトＶ"
    Public Const APP_NAME_L_MUV As String = "Light Ｋ""ライトＭＵＶ"

    Public Const APP_NAME_L_A As String = "Light Ａ"
    Public Const APP_NAME_L_B As String = "Light Ｂ"
    Public Const APP_NAME_L_R As String = "Light Ｒ"
    Public Const APP_NAME_L_C As String = "Light Ｃ"
    Public Const APP_NAME_L_G As String = "Light Ｇ"
    Public Const APP_NAME_L_S As String = "Light Ｓ"
    Public Const APP_NAME_L_T As String = "Light Ｔ"
    Public Const APP_NAME_L_AR As String = "Light ＡＲ"
    Public Const APP_NAME_L_BR As String = "Light ＢＲ"
    Public Const APP_NAME_L_CG As String = "Light ＣＧ"
    Public Const APP_NAME_L_CS As String = "Light ＣＳ"
    Public Const APP_NAME_L_GS As String = "Light ＧＳ"
    Public Const APP_NAME_L_CGS As String = "Light ＣＧＳ"
    Public Const APP_NAME_L_ST As String = "Light ＳＴ"

    Public Const APP_NAME_P_R As String = "Plus Ｒ"
    Public Const APP_NAME_P_S As String = "Plus Ｓ"
    Public Const APP_NAME_P_T As String = "Plus Ｔ"
    Public Const APP_NAME_P_Z As String = "Plus ＳＴ"
    Public Const APP_NAME_P_AS As String = "Plus ＡＳ"

    Public Const APP_NAME_ACS As String = "Plus Ｓ"
    Public Const APP_NAME_ACT As String = "Plus Ｔ"
    Public Const APP_NAME_ACST As String = "Plus ＳＴ"
    Public Const APP_NAME_ACR As String = "Plus Ｒ"
    Public Const APP_NAME_ACRS As String = "Plus ＲＳ"
    Public Const APP_NAME_ACRT As String = "Plus ＲＴ"
    Public Const APP_NAME_ACRST As String = "Plus ＲＳＴ"

    Public Const APP_NAME_L_P As String = "Light Ｐ"
    Public Const APP_NAME_P_U As String = "Plus Ｕ"
    Public Const APP_NAME_L_U As String = "Light Ｕ"
    Public Const APP_NAME_L_MU As String = "Light ＭＵ"
    Public Const APP_NAME_L_UV As String = "Light ＵＶ"

    Public Const APP_NAME_P_M As String = "Plus Ｍ"
    Public Const APP_NAME_P_V As String = "Plus Ｖ"
    Public Const APP_NAME_P_MV As String = "Plus ＭＶ"

    Public Const APP_CORPORATE As String = "（法人）"


    Public Const WEB_HELP_URL_WEB_CAR As String = "http://patstory.example/download/manual/CAR_manual.pdf"
    Public Const WEB_HELP_URL_WEB_CCG As String = "http://patstory.example/download/manual/CCG_manual.pdf"

    ''' <summary>
    ''' These extensions have no leading dot, unlike the IMAGE_FILE_EXT group, so a value from
    ''' Path.GetExtension such as ".txt" matches only after its dot is removed.
    ''' </summary>
    Public Const PAT_STORY_ANALYZE_FILE_EXT As String = "psa"
    Public Const PAT_STORY_RESPONSE_FILE_EXT As String = "psr"
    Public Const PAT_STORY_DATA_FILE_EXT As String = "psf"
    Public Const TEXT_FILE_EXT As String = "txt"
    Public Const DOC_FILE_EXT As String = "doc"
    Public Const DOCX_FILE_EXT As String = "docx"
    Public Const DOCM_FILE_EXT As String = "docm"
    Public Const PDF_FILE_EXT As String = "pdf"
    Public Const RTF_FILE_EXT As String = "rtf"
    Public Const HTM_FILE_EXT As String = "htm"
    Public Const HTML_FILE_EXT As String = "html"
    Public Const XML_FILE_EXT As String = "xml"
    Public Const CSV_FILE_EXT As String = "csv"
    Public Const IMPORT_FILE_EXT As String = "xls"
    Public Const IMPORT_FILE_EXT2 As String = "xlsx"

    ''' <summary>
    ''' These keep the leading dot that Path.GetExtension returns; .jpg/.jpeg and .tif/.tiff are
    ''' separate values, so a format check must test both spellings.
    ''' </summary>
    Public Const IMAGE_FILE_EXT_BMP As String = ".bmp"
    Public Const IMAGE_FILE_EXT_GIF As String = ".gif"
    Public Const IMAGE_FILE_EXT_JPG As String = ".jpg"
    Public Const IMAGE_FILE_EXT_JPEG As String = ".jpeg"
    Public Const IMAGE_FILE_EXT_PNG As String = ".png"
    Public Const IMAGE_FILE_EXT_TIF As String = ".tif"
    Public Const IMAGE_FILE_EXT_TIFF As String = ".tiff"
    Public Const IMAGE_FILE_EXT_WMF As String = ".wmf"

    Public Const DRALARA_OCR_TESSDATA_FOLDER As String = "tessdata"

    ''' <summary>
    ''' Each filter uses the FileDialog.Filter layout of description|pattern pairs, with several
    ''' patterns joined by ";". The first pair lists every accepted type, so FilterIndex 1, the
    ''' default, shows all of them. The three variants differ only by adding .doc and then .docx.
    ''' </summary>
    Private Const FILE_DIALOG_FILTER_PAT_STORY_DATA_ALLOW_TEXT1 As String = "可用文档文件(*.psf,*.htm,*.html,*.txt)|*.psf;*.htm;*.html;*.txt|PATSTORY文书文件(*.psf)|*.psf|HTML形式(*.htm,*.html)|*.htm;*.html|文本文件(*.txt)|*.txt|全部文件(*.*)|*.*"
    Private Const FILE_DIALOG_FILTER_PAT_STORY_DATA_ALLOW_TEXT_DOC1 As String = "可用文档文件(*.psf,*.doc,*.htm,*.html,*.txt)|*.psf;*.doc;*.htm;*.html;*.txt|PATSTORY文书文件(*.psf)|*.psf|Word 97-2003形式(*.doc)|*.doc|HTML形式(*.htm,*.html)|*.htm;*.html|文本文件(*.txt)|*.txt|全部文件(*.*)|*.*"
    Private Const FILE_DIALOG_FILTER_PAT_STORY_DATA_ALLOW_TEXT_DOCX1 As String = "可用文档文件(*.psf,*.doc,*.docx,*.htm,*.html,*.txt)|*.psf;*.doc;*.docx;*.htm;*.html;*.txt|PATSTORY文书文件(*.psf)|*.psf|Word形式(*.doc,*.docx)|*.doc;*.docx|HTML形式(*.htm,*.html)|*.htm;*.html|文本文件(*.txt)|*.txt|全部文件(*.*)|*.*"

    ''' <summary>
    ''' Compared with the ALLOW_TEXT filters, these add .pdf and drop both .txt and the trailing
    ''' all-files entry.
    ''' </summary>
    Private Const FILE_DIALOG_FILTER_PAT_STORY_DATA_WITH_IMAGE As String = "可用文档文件(*.psf,*.htm,*.html,*.pdf)|*.psf;*.htm;*.html;*.pdf|PATSTORY文书文件(*.psf)|*.psf|HTML形式(*.htm,*.html)|*.htm;*.html|PDF形式(*.pdf)|*.pdf"
    Private Const FILE_DIALOG_FILTER_PAT_STORY_DATA_WITH_IMAGE_DOC As String = "可用文档文件(*.psf,*.doc,*.htm,*.html,*.pdf)|*.psf;*.doc;*.htm;*.html;*.pdf|PATSTORY文书文件(*.psf)|*.psf|Word 97-2003形式(*.doc)|*.doc|HTML形式(*.htm,*.html)|*.htm;*.html|PDF形式(*.pdf)|*.pdf"
    Private Const FILE_DIALOG_FILTER_PAT_STORY_DATA_WITH_IMAGE_DOCX As String = "可用文档文件(*.psf,*.doc,*.docx,*.htm,*.html,*.pdf)|*.psf;*.doc;*.docx;*.htm;*.html;*.pdf|PATSTORY文书文件(*.psf)|*.psf|Word形式(*.doc,*.docx)|*.doc;*.docx|HTML形式(*.htm,*.html)|*.htm;*.html|PDF形式(*.pdf)|*.pdf"

    ''' <summary>
    ''' Analyze filters put .psa first and .pdf second, so in this list .pdf sits before the Word
    ''' and HTML entries.
    ''' </summary>
    Private Const FILE_DIALOG_FILTER_ANALYZE_DATA_ALLOW_TEXT As String = "可用文档文件(*.psa,*.pdf,*.htm,*.html,*.txt)|*.psa;*.pdf;*.htm;*.html;*.txt|PATSTORY分析文件(*.psa)|*.psa|PDF形式(*.pdf)|*.pdf|HTML形式(*.htm,*.html)|*.htm;*.html|文本文件(*.txt)|*.txt|全部文件(*.*)|*.*"
    Private Const FILE_DIALOG_FILTER_ANALYZE_DATA_ALLOW_TEXT_DOC As String = "可用文档文件(*.psa,*.pdf,*.doc,*.htm,*.html,*.txt)|*.psa;*.pdf;*.doc;*.htm;*.html;*.txt|PATSTORY分析文件(*.psa)|*.psa|PDF形式(*.pdf)|*.pdf|Word 97-2003形式(*.doc)|*.doc|HTML形式(*.htm,*.html)|*.htm;*.html|文本文件(*.txt)|*.txt|全部文件(*.*)|*.*"
    Private Const FILE_DIALOG_FILTER_ANALYZE_DATA_ALLOW_TEXT_DOCX As String = "可用文档文件(*.psa,*.pdf,*.doc,*.docx,*.htm,*.html,*.txt)|*.psa;*.pdf;*.doc;*.docx;*.htm;*.html;*.txt|PATSTORY分析文件(*.psa)|*.psa|PDF形式(*.pdf)|*.pdf|Word形式(*.doc,*.docx)|*.doc;*.docx|HTML形式(*.htm,*.html)|*.htm;*.html|文本文件(*.txt)|*.txt|全部文件(*.*)|*.*"

    Private Const FILE_DIALOG_FILTER_TEXT_DATA As String = "可用文档文件(*.htm,*.html,*.txt)|*.htm;*.html;*.txt|HTML文件(*.htm,*.html)|*.htm;*.html|文本文件(*.txt)|*.txt|全部文件(*.*)|*.*"
    Private Const FILE_DIALOG_FILTER_TEXT_DOC_DATA As String = "可用文档文件(*.doc,*.htm,*.html,*.txt)|*.doc;*.htm;*.html;*.txt|Word 97-2003文件(*.doc)|*.doc|HTML文件(*.htm,*.html)|*.htm;*.html|文本文件(*.txt)|*.txt|全部文件(*.*)|*.*"
    Private Const FILE_DIALOG_FILTER_TEXT_DOCX_DATA As String = "可用文档文件(*.doc,*.docx,*.htm,*.html,*.txt)|*.doc;*.docx;*.htm;*.html;*.txt|Word形式(*.doc,*.docx)|*.doc;*.docx|HTML文件(*.htm,*.html)|*.htm;*.html|文本文件(*.txt)|*.txt|全部文件(*.*)|*.*"
    Public Const FILE_DIALOG_FILTER_OPEN_IMAGE_ALLOW_PDF As String = "可利用文件(*.bmp,*.gif,*.jpg,*.jpeg,*.png,*.tif,*.tiff,*.wmf,*.pdf)|*.bmp;*.gif;*.jpg;*.jpeg;*.png;*.tif;*.tiff;*.wmf;*.pdf|图片文件(*.bmp,*.gif,*.jpg,*.jpeg,*.png,*.tif,*.tiff,*.wmf)|*.bmp;*.gif;*.jpg;*.jpeg;*.png;*.tif;*.tiff;*.wmf|pdf文件(*.pdf)|*.pdf"
    Public Const FILE_DIALOG_FILTER_QUOTE_DATA As String = "可用文档文件(*.htm,*.html,*.txt,*.pdf)|*.htm;*.html;*.txt;*.pdf|HTML文件(*.htm,*.html)|*.htm;*.html|文本文件(*.txt)|*.txt|PDF文件(*.pdf)|*.pdf"
    Public Const FILE_DIALOG_FILTER_OPEN_IMAGE As String = "图片文件(*.bmp,*.gif,*.jpg,*.jpeg,*.png,*.tif,*.tiff,*.wmf)|*.bmp;*.gif;*.jpg;*.jpeg;*.png;*.tif;*.tiff;*.wmf"
    ''' <summary>
    ''' The two save-image filters hold the same four types in different orders: FilterIndex 1 means
    ''' GIF in FILTER_SAVE_IMAGE and PNG in FILTER_SAVE_HILIGHT_IMAGE, so code that turns an index
    ''' into a format must use the list that was shown.
    ''' </summary>
    Public Const FILE_DIALOG_FILTER_SAVE_IMAGE As String = "GIF文件(*.gif)|*.gif|PNG文件(*.png)|*.png|JPEG文件(*.jpg)|*.jpg;*.jpeg|位图文件(*.bmp)|*.bmp"
    Public Const FILE_DIALOG_FILTER_SAVE_HILIGHT_IMAGE As String = "PNG文件(*.png)|*.png|JPEG文件(*.jpg)|*.jpg;*.jpeg|位图文件(*.bmp)|*.bmp|GIF文件(*.gif)|*.gif"
    Public Const FILE_DIALOG_FILTER_SAVE_CSV As String = "CSV格式(*.csv)|*.csv"
    Public Const FILE_DIALOG_FILTER_PAT_STORY_DATA As String = "PATSTORY文书文件(*.psf)|*.psf"
    Public Const FILE_DIALOG_FILTER_RESPONSE_DATA As String = "PATSTORY审查意见文件(*.psr)|*.psr"
    Public Const FILE_DIALOG_FILTER_ANALYZE_DATA As String = "PATSTORY分析文件(*.psa)|*.psa"
    Public Const FILE_DIALOG_FILTER_DATABASE As String = "dbf文件(*.dbf)|*.dbf"
    Public Const FILE_DIALOG_FILTER_REPORT As String = "Word 97-2003文件(*.doc)|*.doc"
    Public Const FILE_DIALOG_FILTER_PDF As String = "pdf文件(*.pdf)|*.pdf"
    Public Const FILE_DIALOG_FILTER_HTML As String = "HTML文件(*.html;*.htm)|*.html;*.htm"
    Public Const FILE_DIALOG_FILTER_IMPORT As String = "Excel 97-2003文件(*.xls)|*.xls"
    Public Const FILE_DIALOG_FILTER_IMPORT_EXCEL As String = "Exce文件(*.xls,*.xlsx)|*.xls;*.xlsx"
    Public Const FILE_DIALOG_FILTER_ALL As String = "全部文件(*.*)|*.*"

    Public Const OPEN_FILE_DIALOG_TITLE As String = "请选择文件。"
    Public Const SAVE_FILE_DIALOG_TITLE As String = "请输入要保存文件名。"
    Public Const SAVE_DOC_FOLDER_DIALOG_TITLE As String = "请选择要保存文书的文件夹。"
    Public Const SAVE_IMAGE_FOLDER_DIALOG_TITLE As String = "请选择要保存图片文件的文件夹。"
    Public Const SAVE_FOLDER_DIALOG_TITLE As String = "请选择要保存文件的。"
    Public Const SAVE_INSTALLER_FOLDER_DIALOG_TITLE As String = "请选择保存安装器的文件夹。"
    Public Const SEARCH_DOCUMENT_FOLDER_DIALOG_TITLE As String = "请选择已保存对应文件的文件夹。"
    Public Const OPEN_FILE_DIALOG_TITLE_IMPORT As String = "请选择要读取的文件。"

    ''' <summary>
    ''' One dataset name, five table names and five column keys describe the claim-word data.
    ''' Renaming any of them breaks lookups against data already stored under the old name.
    ''' </summary>
    Public Const XML_CLAIM_WORDS_INFO As String = "ClaimWordsInfo.xml"
    Public Const DATASET_CLAIM_WORDS_INFO As String = "CLAIM_WORDS_INFO"
    Public Const TABLE_EXCEPT_WORDS As String = "EXCEPT_WORDS"
    Public Const TABLE_ACCEPT_WORDS As String = "ACCEPT_WORDS"
    Public Const TABLE_ALERT_INFO As String = "ALERT_INFO"
    Public Const TABLE_UNIT As String = "UNIT"
    Public Const TABLE_CHEM_SIGN As String = "CHEM_SIGN"
    Public Const KEY_USE As String = "USE"
    Public Const KEY_WORD As String = "WORD"
    Public Const KEY_EXCEPT_TYPE As String = "EXCEPT_TYPE"
    Public Const KEY_LEVEL_E_RATIO_LIMIT As String = "LEVEL_E_RATIO_LIMIT"
    Public Const KEY_LEVEL_W_RATIO_LIMIT As String = "LEVEL_W_RATIO_LIMIT"

    ''' <summary>
    ''' This is the ideographic space U+3000, not an ASCII space. WORD_MATCH_PATTERN_E_WORDS builds
    ''' it into its character class, and String.Trim treats it as whitespace.
    ''' </summary>
    Public Const WIDE_SPACE As String = "　"

    Public Const HELP_FILE_APP_CHK As String = "PatStory.chm"
    Public Const HELP_FILE_RES As String = "PatStory3.chm"
    Public Const HELP_FILE_RVW As String = "ResViewer.chm"
    Public Const HELP_FILE_ANA As String = "PatStory5.chm"

    ''' <summary>
    ''' The help keys below have no extension; appending this one turns "about_update" into
    ''' "about_update.htm".
    ''' </summary>
    Private Const HTML_HELP_EXT As String = ".htm"

    Public Const HELP_KEY_ABOUT_UPDATE As String = "about_update"
    Public Const HELP_KEY_SET_TERM_DB_INFO As String = "set_term_db_info"
    Public Const HELP_KEY_SET_THESAURUS_DB_INFO As String = "set_thesaurus_db_info"
    Public Const HELP_KEY_SET_THESAURUS_DB As String = "set_thesaurus_db"
    ''' <summary>
    ''' The "#" is already part of the value, so it is appended as a fragment without adding another
    ''' one.
    ''' </summary>
    Public Const HELP_HASH_SETUP As String = "#SETUP"

    ''' <summary>
    ''' The standard empty-page address that browser controls accept.
    ''' </summary>
    Public Const URL_ABOUT_BLANK As String = "about:blank"

    ''' <summary>
    ''' IMAGE_FILE_NAME_PATTERN looks for this same "images/" prefix in src attributes, so changing
    ''' one without the other stops image file names from being found.
    ''' </summary>
    Public Const HTML_TEMP_IMAGE_FOLDER As String = "images"

    Public Const IMAGE_FOLDER_EXT As String = ".files"

    ''' <summary>
    ''' Markers are wrapped in "##" on both sides so a plain String.Replace cannot hit ordinary
    ''' text. KEY_SOURCE has no REPL_ prefix, but it is the marker inside HTML_IMAGE and
    ''' HTML_IMAGE_ID_TITLE.
    ''' </summary>
    Public Const REPL_KEY_TITLE As String = "##TITLE##"
    Public Const REPL_KEY_DOC_AREA As String = "##DOC_AREA##"
    Public Const KEY_SOURCE As String = "##SOURCE##"
    Public Const REPL_KEY_ID As String = "##ID##"
    Public Const REPL_FONT_SIZE As String = "##FONT_SIZE##"

    ''' <summary>
    ''' This is a number while REPL_FONT_SIZE marks text, so it must be converted to a string before
    ''' it replaces the marker.
    ''' </summary>
    Public Const DEFAULT_FONT_SIZE As Integer = 12

    ''' <summary>
    ''' HTML_IMAGE needs ##SOURCE## replaced. HTML_IMAGE_ID_TITLE also needs ##ID## and ##TITLE##,
    ''' or the raw markers stay in the output.
    ''' </summary>
    Public Const HTML_IMAGE As String = "<IMG src=""##SOURCE##"" border=""0"">"
    Public Const HTML_IMAGE_ID_TITLE As String = "<IMG src=""##SOURCE##"" id=""##ID##"" alt=""##TITLE##"" border=""0"">"
    ''' <summary>
    ''' Group 1 captures the file name after "images/". The lazy ".+?" stops at the first closing
    ''' quote, so for &lt;IMG src="images/a.png" border="0"&gt; it yields a.png. Both templates
    ''' above put src first with uppercase IMG, which this pattern needs unless
    ''' RegexOptions.IgnoreCase is used.
    ''' </summary>
    Public Const IMAGE_FILE_NAME_PATTERN As String = "<IMG src=""images/(.+?)"""
    ''' <summary>
    ''' #ffff00 is pure yellow. Each START tag here needs its matching END tag, or the rest of the
    ''' text stays inside the span.
    ''' </summary>
    Public Const HTML_HIGHLIGHT_TAG_START As String = "<SPAN style=""background-color:#ffff00;"">"
    Public Const HTML_HIGHLIGHT_TAG_END As String = "</SPAN>"
    ''' <summary>
    ''' "{0}" is a String.Format slot: String.Format(HTML_ANCHOR_TAG_START, "12") yields value="12".
    ''' The href is an in-page fragment, so a click does not load another page.
    ''' </summary>
    Public Const HTML_ANCHOR_TAG_START As String = "<A href=""#nowhere"" value=""{0}"">"
    Public Const HTML_ANCHOR_TAG_END As String = "</A>"
    ''' <summary>
    ''' FIGURE_ESCAPE_KEY also contains "####", so splitting on this delimiter a string that holds
    ''' the figure key cuts that key apart.
    ''' </summary>
    Public Const HTML_REASON_ANCHOR_PARA_DELIMITER As String = "####"
    Public Const HTML_REASON_ANCHOR_RANGE_DELIMITER As String = "-"
    Public Const HTML_REASON_ANCHOR_PARA_DOC_NAME As String = "DOC_NAME"

    Public Const FIGURE_ESCAPE_KEY As String = "####FIGURE####"

    ''' <summary>
    ''' Both defaults lie below IMAGE_DEFAULT_LEVEL_MAX.
    ''' </summary>
    Public Const IMAGE_DEFAULT_LEVEL_BLACK_WHITE As Integer = 50
    Public Const IMAGE_DEFAULT_LEVEL_GRAYSCALE As Integer = 95
    Public Const IMAGE_DEFAULT_LEVEL_MAX As Integer = 100

    ''' <summary>
    ''' Both size pairs have about the same 2:3 width-to-height ratio (2677 × 1.5 ≈ 4015, and 640 ×
    ''' 1.5 = 960).
    ''' </summary>
    Public Const IMAGE_MAX_WIDTH As Integer = 2677
    Public Const IMAGE_MAX_HEIGHT As Integer = 4015
    Public Const DOC_IMAGE_MAX_WIDTH As Integer = 640
    Public Const DOC_IMAGE_MAX_HEIGHT As Integer = 960

    Public Const BRACKET_START As String = "【"
    Public Const BRACKET_END As String = "】"
    ''' <summary>
    ''' WORD_MATCH_PATTERN_NUMBER_SIGN looks for this same "{{ }}" pair, and NEW_LINE_ESCAPE uses it
    ''' too, so changing it affects both.
    ''' </summary>
    Public Const BRACKET_ESCAPE_START As String = "{{"
    Public Const BRACKET_ESCAPE_END As String = "}}"
    ''' <summary>
    ''' Matches content inside any of six full-width bracket pairs when no comma or full stop sits
    ''' inside: "（A）" matches, but "（A，B）" does not.
    ''' </summary>
    Public Const CONTENTS_PTN As String = "（[^。｡、､，,]+）|＜[^。｡、､，,]+＞|≪[^。｡、､，,]+≫|《[^。｡、､，,]+》|［[^。｡、､，,]+］|〔[^。｡、､，,]+〕"

    ''' <summary>
    ''' A KEY and its NAME may differ ("UNKNOWN" against "（不明）") or be identical (TABLE and MATH2),
    ''' so the two must not be used interchangeably without checking.
    ''' </summary>
    Public Const PATENT_DOC_KEY As String = "专利文献"
    Public Const NOT_PATENT_DOC_KEY As String = "非专利文献"
    Public Const UNKNOWN_KEY As String = "UNKNOWN"
    Public Const UNKNOWN_NAME As String = "（不明）"
    Public Const FIGURE_KEY As String = "图"
    Public Const FIGURE_NAME As String = "附图"
    Public Const CLAIM_KEY As String = "权利要求"
    Public Const EXAMPLE_KEY As String = "实施例"
    Public Const TABLE_KEY As String = "表"
    Public Const TABLE_NAME As String = "表"
    Public Const CHEM_KEY As String = "化"
    Public Const CHEM_NAME As String = "化学式"
    Public Const MATH_KEY As String = "数"
    Public Const MATH_NAME As String = "数式"
    Public Const MATH2_KEY As String = "公式"
    Public Const MATH2_NAME As String = "公式"

    ''' <summary>
    ''' These tags are lowercase while TAG_BR and the IMG templates are uppercase, and ordinal
    ''' IndexOf or Replace is case-sensitive, so searching for "&lt;br&gt;" does not find TAG_BR.
    ''' </summary>
    Public Const TAG_SUP_START As String = "<sup>"
    Public Const TAG_SUP_END As String = "</sup>"
    Public Const TAG_SUB_START As String = "<sub>"
    Public Const TAG_SUB_END As String = "</sub>"
    Public Const TAG_UNDERLINE_START As String = "<u>"
    Public Const TAG_UNDERLINE_END As String = "</u>"
    Public Const TAG_BR As String = "<BR>"

    Public Const SUMMARY_CHAR_MIN As Integer = 50   '概要的最小字符数
    Public Const SUMMARY_CHAR_MAX As Integer = 300  '概要的最大字符数

    Public Const KEY_SHOW_STAMP As String = "SHOW_STAMP"
    Public Const KEY_SHOW_FEE_INFO As String = "SHOW_FEE_INFO"
    Public Const KEY_ACCOUNT_NAME As String = "ACCOUNT_NAME"
    Public Const KEY_CONF_ACCOUNT As String = "CONF_ACCOUNT"
    Public Const KEY_SHOW_FEE As String = "SHOW_FEE"

    ''' <summary>
    ''' With 40 characters per line, a page holds 40 × 50 = 2000 characters, or 40 × 40 = 1600 on
    ''' application pages.
    ''' </summary>
    Public Const DOC_CHARS_LINE As Integer = 40
    Public Const DOC_LINES_PAGE As Integer = 50
    Public Const DOC_LINES_PAGE_APPLICATION As Integer = 40

    ''' <summary>
    ''' In .NET formatting "/" is the culture's date separator, not a literal slash, so the output
    ''' can differ when the culture is not the invariant one.
    ''' </summary>
    Public Const DATE_TEXTBOX_FORMAT As String = "yyyy/MM/dd"  ' テキストボックスに入れる場合の日付書式
    ''' <summary>
    ''' "gg" is .NET's era specifier and a single y, M or d gives no padding, so month 3 prints as
    ''' 3; the era text depends on the calendar of the formatting culture.
    ''' </summary>
    Public Const DATE_DOC_FORMAT As String = "ggy年M月d日"     ' 文書に出力する場合の日付書式
    Public Const DATE_DOC_FORMAT_C As String = "yyyy年M月d日"     ' 文書に出力する場合の日付書式（常に西暦年）

    Public Const JITSUYOU_TOROKU_MIN_YEAR As Integer = 3

    ''' <summary>
    ''' Group 1 is "第" and group 2 is the number. Only one Chinese numeral is taken, so "第十一"
    ''' matches as "第十", while "第12的" matches in full under WORD_MATCH_PATTERN_NUMBER.
    ''' </summary>
    Public Const WORD_PATTERN_NUMBER As String = "(第)(\d+|[一二三四五六七八九十])"
    Public Const WORD_MATCH_PATTERN_NUMBER As String = "第(\d+|[一二三四五六七八九十])的?"
    Public Const WORD_MATCH_PATTERN_NUMBER_SIGN As String = "第\{\{(\d+|[一二三四五六七八九十])\}\}的?"
    ''' <summary>
    ''' "或者" and "或是" come before "或" in the alternation so the longer word wins. Put "或" first and
    ''' "或者" would match only its first character. DELI2 also accepts "・" and "～".
    ''' </summary>
    Public Const WORD_MATCH_PATTERN_NUMBER_DELI As String = "([,，､、]|以及|或者|或是|或|到|从|和|与)"
    Public Const WORD_MATCH_PATTERN_NUMBER_DELI2 As String = "([,，､、・～]|以及|或者|或是|或|到|从|和|与)"
    Public Const WORD_MATCH_PATTERN_NUMBER_DELI_SUB_COMMA As String = "(以及|或者|或是|或|和)"
    Public Const WORD_MATCH_PATTERN_NUMBER_DELI_SUB_TILDE As String = "[到]"
    ''' <summary>
    ''' This needs at least 1 + 3 + 1 + 1 = 6 characters, so "Sensor" matches but "Motor" does not.
    ''' The first and last characters must be letters, and spaces or hyphens are allowed only
    ''' inside.
    ''' </summary>
    Public Const WORD_MATCH_PATTERN_E_WORDS As String = "[A-Za-zＡ-Ｚａ-ｚ][A-Za-zＡ-Ｚａ-ｚ\-－ " & WIDE_SPACE & "]{3,}[A-Za-zＡ-Ｚａ-ｚ\-－][A-Za-zＡ-Ｚａ-ｚ]"
    Public Const WORD_EXCEPT_KANJI_PATTERN As String = "[・…]"
    ''' <summary>
    ''' These are .NET named Unicode blocks. IsCJKUnifiedIdeographs covers only the basic block, not
    ''' Extension A.
    ''' </summary>
    Public Const WORD_MATCH_PATTERN_KATAKANA_KANJI As String = "[\p{IsKatakana}\p{IsCJKUnifiedIdeographs}]"
    Public Const WORD_MATCH_PATTERN_KANA_KANJI As String = "[\p{IsKatakana}\p{IsHiragana}\p{IsCJKUnifiedIdeographs}]"

    ''' <summary>
    ''' A match starts at a letter, Greek letter or digit, and may then take separators, including
    ''' trailing ones: "10a、10b" is one match, and "10、" keeps its "、".
    ''' </summary>
    Public Const SIGN_MATCH_PATTERN As String = "[ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω\d]+[ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω\d\-－_＿,、，・～'’]*"
    ''' <summary>
    ''' Items joined by separators form one match, with optional brackets at each end: in "（12到15）",
    ''' "（" opens, 12 is an item, "到" separates, 15 is an item, and "）" closes.
    ''' </summary>
    Public Const SIGN_MATCH_PATTERN_ACCEPT_BRACKET As String = "[\(（]?[ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω\d]+[ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω\d\-－_＿'’]*(([\(（,，､、・～]|乃至|以及|或者|或是|[或到从和与及至到])[ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω\d]+[ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω\d\-－_＿'’]*)*[\)）]?"
    ''' <summary>
    ''' Separators are allowed only between alphanumerics, so the match cannot end on one: in "10a、"
    ''' it stops at "10a".
    ''' </summary>
    Public Const SIGN_MATCH_PATTERN_EXACT As String = "[ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω\d]+(([\-－_＿,、，・～'’]|以及|或者|或是|或|到|从|和|与)*[ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω\d'’])*"
    Public Const SIGN_MATCH_PATTERN_COMMA As String = "[,、，・～]"
    Public Const SIGN_MATCH_PATTERN_COMMA_ACCEPT_BRACKET As String = "[,、，・～\(（]"
    Public Const SIGN_MATCH_PATTERN_ALPHA As String = "[ａ-ｚＡ-Ｚa-zA-Z]"
    ''' <summary>
    ''' A match must begin at a digit; without an anchor, "a10" still yields "10".
    ''' </summary>
    Public Const SIGN_MATCH_PATTERN_START_NUM As String = "\d+[ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω\d\-－_＿,、，・～'’]*"
    Public Const SIGN_MATCH_PATTERN_START_NUM_ACCEPT_BRACKET As String = "[\(（]?\d+[ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω\d\-－_＿'’]*(([\(（,，､、・～]|乃至|以及|或者|或是|[或到从和与及至到])\d+[ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω\d\-－_＿'’]*)*[\)）]?"
    ''' <summary>
    ''' Matches a single hiragana at the start of the text only when no hiragana follows it: "の部材"
    ''' matches "の", but "この" does not.
    ''' </summary>
    Public Const SIGN_MATCH_PATTERN_ONLY_FIRST_HIRAGANA As String = "^\p{IsHiragana}(?!\p{IsHiragana})"

    ''' <summary>
    ''' SIGN_MATCH_ELEMENTS leaves out Greek letters, which most other patterns accept.
    ''' SIGN_NOT_MATCH_ELEMENTS lists "\n" inside its negated set, so a newline never counts as a
    ''' non-sign character.
    ''' </summary>
    Public Const SIGN_MATCH_ELEMENTS As String = "[ａ-ｚＡ-Ｚa-zA-Z\d\-－_＿'’]"
    Public Const SIGN_NOT_MATCH_ELEMENTS As String = "[^ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω\d\-－_＿\n]"
    ''' <summary>
    ''' Matches "-1.5", "1,000" and "3/4". Because the separator class repeats, "1..2" also matches
    ''' as one value.
    ''' </summary>
    Public Const NO_SIGN_NUMERIC_PATTERN As String = "[\-－]?\d+([\.．,，/／]+\d+)?"
    Public Const NO_SIGN_NUMERIC_ADDITIONAL_PATTERN As String = "[十百千万億兆]+"
    Public Const NEW_LINE_ESCAPE As String = "{{NL}}"

    ''' <summary>
    ''' Group 1 is either the start of the text or the one character before a sign, and the match
    ''' consumes that character: in "部件10" the match begins at "件". Replacements therefore have to
    ''' write group 1 back.
    ''' </summary>
    Public Const SIGN_NOT_MATCH_PATTERN As String = "(^|[^ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω\d\-－_＿～'’\(（\)）])"
    Public Const SIGN_MATCH_PATTERN_KUGIRI4 As String = "[\.．,，､、]"
    ''' <summary>
    ''' The "$" anchor tests only the end of the text, so "参见附图" matches through "附图" while "附图标记"
    ''' does not.
    ''' </summary>
    Public Const SIGN_MATCH_PATTERN_NG1 As String = "(结构示意图|实施方案|实施方式|权利要求|实施例|参见图|参阅图|附图|如图|权利|要求|说明|发明)$"

    ''' <summary>
    ''' This is urlmon's option id for the session user-agent string, passed as dwOption to
    ''' UrlMkGetSessionOption.
    ''' </summary>
    Public Const URLMON_OPTION_USERAGENT As Integer = &H10000001

    ''' <summary>
    ''' Margins in hundredths of an inch: 15 mm ÷ 25.4 ≈ 0.59 inch gives 59, and 20 mm ÷ 25.4 ≈ 0.79
    ''' inch gives 79.
    ''' </summary>
    Public Const PRINT_MARGIN_INCH_BY_15MM As Integer = 59
    Public Const PRINT_MARGIN_INCH_BY_20MM As Integer = 79

    ''' <summary>
    ''' The empty body is normal for DllImport because calls bind to the native export. The function
    ''' returns an HRESULT. With the Ansi charset the StringBuilder is marshalled as single-byte
    ''' text, so its capacity should be at least dwBufferLength, and pdwBufferLength receives the
    ''' length the call reports.
    ''' </summary>
    <Runtime.InteropServices.DllImport("urlmon.dll", EntryPoint:="UrlMkGetSessionOption", CharSet:=Runtime.InteropServices.CharSet.Ansi)>
    Public Shared Function UrlMkGetSessionOption(ByVal dwOption As Integer, ByVal pBuffer As System.Text.StringBuilder, ByVal dwBufferLength As Integer, ByRef pdwBufferLength As Integer, ByVal dwReserved As Integer) As Integer

    End Function

    ''' <summary>
    ''' CharSet Auto binds to the Unicode FindWindowW on current Windows. Either argument may be
    ''' Nothing to ignore it. The result is IntPtr.Zero when no window matches, and because
    ''' SetLastError is True, Marshal.GetLastWin32Error can read the cause.
    ''' </summary>
    <Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="FindWindow", CharSet:=Runtime.InteropServices.CharSet.Auto, SetLastError:=True)>
    Private Shared Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr

    End Function

End Class
