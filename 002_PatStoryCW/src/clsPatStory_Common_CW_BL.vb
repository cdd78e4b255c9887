' Shared constants and two Win32 declarations for the application. It holds edition ID codes and
' display names grouped by series, help page and manual addresses, help file names, file
' extensions, file dialog filters and titles, XML DataSet, table and key names, HTML template
' placeholders and tags, and regular expressions for numbered terms, English words, kana and
' kanji, and reference signs in patent text. Several constants are built from others at compile
' time; HTML_IMAGE uses KEY_SOURCE and the English word pattern uses WIDE_SPACE, so editing a base
' constant changes every constant built on it. Being Const, the values are compiled into every
' caller, so a caller in another assembly keeps the old value until it is rebuilt.
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Text
Partial Public Class clsPatStory_Common_CW_BL

	' APPLICATION ID
	Public Const APP_ID_APP_CHK As String = "PS"  ' 辅助撰写＆校对版
	''' <summary>
	''' Every ID shares the leading "PS" of APP_ID_APP_CHK, and so do most Light, Plus and
	''' interpretation IDs. A StartsWith test against "PS" would therefore match far more than one
	''' edition, so compare IDs by equality.
	''' </summary>
	Public Const APP_ID_APP As String = "PS1"   ' 辅助撰写版
	''' <summary>
	''' Edition IDs are three characters long, while the combined ID above is two, so code that
	''' assumes a fixed ID length must allow for both.
	''' </summary>
	Public Const APP_ID_CHK As String = "PS2"   ' 校对版
	Public Const APP_ID_RES As String = "PS3"   ' 辅助答复审查意见版
	Public Const APP_ID_MNG As String = "PS4"   ' 管理版
	Public Const APP_ID_ANA As String = "PS5"   ' 解读版

	' 标准个人版本 APPLICATION ID
	Public Const APP_ID_L_A As String = "PSA"   ' Light Ａ
	''' <summary>
	''' Light IDs do not always follow the letters in the constant name; for example ＣＧ is "PSX" and
	''' ＣＳ is "PSV". Always reference the constant rather than building an ID from the edition
	''' letters.
	''' </summary>
	Public Const APP_ID_L_B As String = "PSB"   ' Light Ｂ
	Public Const APP_ID_L_R As String = "PSR"   ' Light Ｒ
	Public Const APP_ID_L_C As String = "PSC"   ' Light Ｃ
	Public Const APP_ID_L_G As String = "PSG"   ' Light Ｇ
	Public Const APP_ID_L_S As String = "PSS"   ' Light Ｓ
	Public Const APP_ID_L_T As String = "PST"   ' Light Ｔ
	Public Const APP_ID_L_K As String = "PSK"   ' Light Ｋ
	Public Const APP_ID_L_AR As String = "PAR"   ' Light ＡＲ
	Public Const APP_ID_L_AW As String = "PAW"   ' Light ＡＷ
	Public Const APP_ID_L_BR As String = "PBR"   ' Light ＢＲ
	''' <summary>
	''' Several codes here end in a letter unrelated to the name (X, V, W, Y, Z), so parsing an ID
	''' back into edition letters cannot work by character position.
	''' </summary>
	Public Const APP_ID_L_CG As String = "PSX"   ' Light ＣＧ
	Public Const APP_ID_L_CS As String = "PSV"   ' Light ＣＳ
	Public Const APP_ID_L_GS As String = "PSW"   ' Light ＧＳ
	Public Const APP_ID_L_CK As String = "PCK"   ' Light ＣＫ
	Public Const APP_ID_L_CKS As String = "PKZ"   ' Light ＣＫＳ
	Public Const APP_ID_L_CT As String = "PCT"   ' Light ＣＴ
	Public Const APP_ID_L_CGS As String = "PSY"   ' Light ＣＧＳ 5.8追加
	Public Const APP_ID_L_CRS As String = "PYV"   ' Light ＣＲＳ 6.1追加
	Public Const APP_ID_L_CST As String = "PCZ"   ' Light ＣＳＴ
	Public Const APP_ID_L_ST As String = "PSZ"   ' Light ＳＴ

	''' <summary>
	''' Plus IDs share no single prefix character after "P", so they can't be recognised as a group
	''' by prefix alone; membership has to be tested against the listed constants.
	''' </summary>
	Public Const APP_ID_P_R As String = "PZR"   ' Plus Ｒ
	Public Const APP_ID_P_W As String = "PVW"   ' Plus Ｗ
	''' <summary>
	''' This ID differs from APP_ID_P_R, yet its display name APP_NAME_CHK_P_R has the same text as
	''' APP_NAME_P_R, so the ID, not the name, must decide which edition is running.
	''' </summary>
	Public Const APP_ID_CHK_P_R As String = "PWR"   ' Plus Ｒ(校对版)
	Public Const APP_ID_P_K As String = "PZK"   ' Plus Ｋ
	Public Const APP_ID_P_S As String = "PZS"   ' Plus Ｓ
	Public Const APP_ID_P_T As String = "PZT"   ' Plus Ｔ
	Public Const APP_ID_P_ST As String = "PZZ"   ' Plus ＳＴ 4.2追加
	Public Const APP_ID_P_AS As String = "PZW"   ' Plus ＡＳ 4.7追加
	Public Const APP_ID_P_KS As String = "PKS"   ' Plus ＫＳ
	Public Const APP_ID_P_KST As String = "PKW"   ' Plus ＫＳＴ
	Public Const APP_ID_P_RS As String = "PRS"   ' Plus ＲＳ
	''' <summary>
	''' Same situation as PWR: a separate ID whose display name equals APP_NAME_P_W.
	''' </summary>
	Public Const APP_ID_CHK_P_W As String = "PZY"   ' Plus Ｗ (校对版)
	Public Const APP_ID_P_SW As String = "PYS"   ' Plus ＳＷ

	' 标准12件比较版
	Public Const APP_ID_S_C As String = "PPC"   ' 标准12件比较版
	''' <summary>
	''' The comparison editions use IDs beginning "PX", "PW", "PK" or "PA", so they also overlap the
	''' prefixes of the Light and Plus groups.
	''' </summary>
	Public Const APP_ID_ACS As String = "PXS"   ' 12件比较版(S)
	Public Const APP_ID_ACT As String = "PXT"   ' 12件比较版(T)
	Public Const APP_ID_ACST As String = "PXZ"   ' 12件比较版(ST)
	Public Const APP_ID_ACR As String = "PXR"   ' 12件比较版(R)
	Public Const APP_ID_ACRS As String = "PXY"  ' 12件比较版(RS)
	Public Const APP_ID_ACRT As String = "PXX"   ' 12件比较版(RT)
	Public Const APP_ID_ACSW As String = "PWS"   ' 12件比较版(W)
	Public Const APP_ID_ACKRS As String = "PKY"   ' 12件比较版(KRS)
	Public Const APP_ID_ACRST As String = "PXW"   ' 12件比较版(RST)
	Public Const APP_ID_ACKRST As String = "PAY"   ' 12件比较版(KRST)
	Public Const APP_ID_ACKST As String = "PAV"   ' 12件比较版(KST)
	Public Const APP_ID_ACKRSTW As String = "PAZ"   ' 12件比较版(KRSTW)

	' 标准解读版本 APPLICATION ID
	Public Const APP_ID_L_P As String = "PSP"   ' Light Ｐ   非擅终止だら对応
	''' <summary>
	''' These interpretation-series IDs are interleaved in letters with the Light and Plus groups
	''' above, so the series of an edition follows from which constant matches, not from the code's
	''' shape.
	''' </summary>
	Public Const APP_ID_P_U As String = "PZU"   ' Plus Ｕ     非专利文献
	Public Const APP_ID_L_U As String = "PSU"   ' Light Ｕ  新規事項追加の補正及び 対比文献用
	Public Const APP_ID_L_M As String = "PSM"   ' Light Ｍ   6.1対応
	Public Const APP_ID_L_V As String = "PVS"   ' Light Ｖ  	6.1対応
	Public Const APP_ID_L_MU As String = "PMU"   ' Light ＭＵ  6.1対応
	Public Const APP_ID_L_UV As String = "PUV"   ' Light ＵＶ  6.1対応
	Public Const APP_ID_L_MUV As String = "PMW"   ' Light ＭＵＶ  6.1対応
	Public Const APP_ID_P_M As String = "PZM"   ' Plus Ｍ    6.1対応
	Public Const APP_ID_P_V As String = "PZV"   ' Plus Ｖ    6.1対応
	Public Const APP_ID_P_MV As String = "PVM"   ' Plus ＭＶ    6.1対応

	' SERIES NAME
	Public Const SERIES_NAME_APP_CHK As String = "辅助撰写＆校对版"
	''' <summary>
	''' Series names are full-width Chinese text for display; they carry no ID, so mapping a series
	''' name back to an ID needs the matching APP_ID constant.
	''' </summary>
	Public Const SERIES_NAME_APP As String = "辅助撰写版"
	Public Const SERIES_NAME_CHK As String = "校对版"
	Public Const SERIES_NAME_RES As String = "辅助答复审查意见版"
	Public Const SERIES_NAME_MNG As String = "管理版"
	Public Const SERIES_NAME_ANA As String = "解读版"

	' APPLICATION NAME
	Public Const APP_NAME_L_K As String = "Light Ｋ"
	''' <summary>
	''' Display names are not unique across editions; several Light and Plus names below repeat the
	''' same text, so a name cannot identify an edition on its own.
	''' </summary>
	Public Const APP_NAME_L_AW As String = "Light ＡＷ"

	Public Const APP_NAME_L_CK As String = "Light ＣＫ"
	Public Const APP_NAME_L_CKS As String = "Light ＣＫＳ"
	Public Const APP_NAME_L_CT As String = "Light ＣＴ"
	Public Const APP_NAME_L_CRS As String = "Light ＣＲＳ"
	Public Const APP_NAME_L_CST As String = "Light ＣＳＴ"

	Public Const APP_NAME_P_W As String = "Plus Ｗ"
	''' <summary>
	''' Same text as APP_NAME_P_R; only the ID tells the two editions apart.
	''' </summary>
	Public Const APP_NAME_CHK_P_R As String = "Plus Ｒ"  '校对版専用
	Public Const APP_NAME_P_K As String = "Plus Ｋ"
	Public Const APP_NAME_P_ST As String = "Plus ＳＴ" '4.2追加
	Public Const APP_NAME_P_KS As String = "Plus ＫＳ"
	Public Const APP_NAME_P_KST As String = "Plus ＫＳＴ"
	Public Const APP_NAME_P_RS As String = "Plus ＲＳ"
	''' <summary>
	''' Same text as APP_NAME_P_W.
	''' </summary>
	Public Const APP_NAME_CHK_P_W As String = "Plus Ｗ"  '校对版専用
	''' <summary>
	''' Same text as APP_NAME_ACSW, which belongs to a comparison edition.
	''' </summary>
	Public Const APP_NAME_P_SW As String = "Plus ＳＷ"  '校对版専用

	''' <summary>
	''' Comparison-edition names reuse the "Plus" prefix and letters, so in the UI they read like
	''' Plus editions.
	''' </summary>
	Public Const APP_NAME_ACSW As String = "Plus ＳＷ"   ' 12件比较版(W)
	Public Const APP_NAME_ACKRS As String = "Plus ＫＲＳ"   ' 12件比较版(KRS)
	Public Const APP_NAME_ACKST As String = "Plus ＫＳＴ"   ' 12件比较版(KST)
	Public Const APP_NAME_ACKRST As String = "Plus ＫＲＳＴ"   ' 12件比较版(KRST)
	Public Const APP_NAME_ACKRSTW As String = "Plus ＫＲＳＴＷ"   ' 12件比较版(KRSTW)

	''' <summary>
	''' In VB a doubled quote inside a string literal stands for one quotation mark character, so
	''' these three values contain a literal " between the Latin part and the katakana part.
	''' </summary>
	Public Const APP_NAME_L_M As String = "Light Ｋ""ライトＭ"
	Public Const APP_NAME_L_V As String = "Light Ｋ""ライトＶ"
	Public Const APP_NAME_L_MUV As String = "Light Ｋ""ライトＭＵＶ"
	' 标准個人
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
	Public Const APP_NAME_L_CGS As String = "Light ＣＧＳ" ' 5.8追加
	Public Const APP_NAME_L_ST As String = "Light ＳＴ" '4.2追加
	Public Const APP_NAME_P_R As String = "Plus Ｒ"
	Public Const APP_NAME_P_S As String = "Plus Ｓ"
	Public Const APP_NAME_P_T As String = "Plus Ｔ"
	''' <summary>
	''' Same text as APP_NAME_P_ST under a different constant name.
	''' </summary>
	Public Const APP_NAME_P_Z As String = "Plus ＳＴ"
	Public Const APP_NAME_P_AS As String = "Plus ＡＳ" ' 4.7追加
	''' <summary>
	''' These comparison names equal APP_NAME_P_S, APP_NAME_P_T, APP_NAME_P_Z and APP_NAME_P_R
	''' respectively.
	''' </summary>
	Public Const APP_NAME_ACS As String = "Plus Ｓ"   ' 12件比较版(S)
	Public Const APP_NAME_ACT As String = "Plus Ｔ"   ' 12件比较版(T)
	Public Const APP_NAME_ACST As String = "Plus ＳＴ"   ' 12件比较版(ST)
	Public Const APP_NAME_ACR As String = "Plus Ｒ"   ' 12件比较版(R)
	Public Const APP_NAME_ACRS As String = "Plus ＲＳ"   ' 12件比较版(RS)
	Public Const APP_NAME_ACRT As String = "Plus ＲＴ"   ' 12件比较版(RT)
	Public Const APP_NAME_ACRST As String = "Plus ＲＳＴ"   ' 12件比较版(RST)

	' 标准解读版本
	Public Const APP_NAME_L_P As String = "Light Ｐ"   ' 2011追加
	Public Const APP_NAME_P_U As String = "Plus Ｕ"   ' 2013追加
	Public Const APP_NAME_L_U As String = "Light Ｕ"  ' 2012追加
	Public Const APP_NAME_L_MU As String = "Light ＭＵ"  '   2013追加
	Public Const APP_NAME_L_UV As String = "Light ＵＶ"  '	 2013追加

	Public Const APP_NAME_P_M As String = "Plus Ｍ"  ' 2015追加
	Public Const APP_NAME_P_V As String = "Plus Ｖ"  ' 2015追加
	Public Const APP_NAME_P_MV As String = "Plus ＭＶ"  ' 2015追加

	''' <summary>
	''' Uses full-width parentheses, so it matches the full-width characters used in the surrounding
	''' names when concatenated.
	''' </summary>
	Public Const APP_CORPORATE As String = "（法人）"

	' WEBヘルプのページURL
	' 升级后URL
	' 辅佐参照版ヘルプ
	Public Const WEB_HELP_URL_APP As String = "http://www.vendor.example/patstory/app_help.html"
	''' <summary>
	''' Help pages split into a base page for the series and a page per edition; choosing between
	''' them is a lookup keyed on the edition.
	''' </summary>
	Public Const WEB_HELP_URL_L_A As String = "http://www.vendor.example/patstory/app_help_a.html"
	Public Const WEB_HELP_URL_L_B As String = "http://www.vendor.example/patstory/app_help_b.html"
	Public Const WEB_HELP_URL_L_R As String = "http://www.vendor.example/patstory/app_help_r.html"
	' 校对版ヘルプ
	Public Const WEB_HELP_URL_CHK As String = "http://www.vendor.example/patstory/check_help.html"
	Public Const WEB_HELP_URL_L_C As String = "http://www.vendor.example/patstory/check_help_c.html"
	Public Const WEB_HELP_URL_L_G As String = "http://www.vendor.example/patstory/check_help_g.html"
	Public Const WEB_HELP_URL_L_S As String = "http://www.vendor.example/patstory/check_help_s.html"
	Public Const WEB_HELP_URL_L_T As String = "http://www.vendor.example/patstory/check_help_t.html"
	Public Const WEB_HELP_URL_S_C As String = "http://www.vendor.example/patstory/check_help_super_c.html"
	' 答复审查意见版ヘルプ
	Public Const WEB_HELP_URL_RES As String = "http://www.vendor.example/patstory/res_help.html"
	Public Const WEB_HELP_URL_P_U As String = "http://www.vendor.example/patstory/res_help_u.html"
	Public Const WEB_HELP_URL_L_P As String = "http://www.vendor.example/patstory/res_help_p.html"

	' 解读版
	Public Const WEB_HELP_URL_ANA As String = "http://www.vendor.example/patstory/ana_help.html"
	Public Const WEB_HELP_URL_L_U As String = "http://www.vendor.example/patstory/ana_help_u.html"
	Public Const WEB_HELP_URL_L_MU As String = "http://www.vendor.example/patstory/ana_help_mu.html"
	Public Const WEB_HELP_URL_L_UV As String = "http://www.vendor.example/patstory/ana_help_uv.html"
	Public Const WEB_HELP_URL_P_M As String = "http://www.vendor.example/patstory/ana_help_plus_m.html"
	Public Const WEB_HELP_URL_P_V As String = "http://www.vendor.example/patstory/ana_help_plus_v.html"
	Public Const WEB_HELP_URL_P_MV As String = "http://www.vendor.example/patstory/ana_help_plus_mv.html"

	' WEBダウンロードManual URL
	Public Const WEB_HELP_URL_WEB_CAR As String = "http://download.vendor.example/download/manual/CAR_manual.pdf"	'电信
	Public Const WEB_HELP_URL_WEB_CCG As String = "http://download.vendor.example/download/manual/CCG_manual.pdf"	'ＣＣＧ

	' 拡張子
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
	''' <summary>
	''' The import group covers both the older and the newer spreadsheet formats; the two are kept
	''' as separate constants.
	''' </summary>
	Public Const IMPORT_FILE_EXT As String = "xls"
	Public Const IMPORT_FILE_EXT2 As String = "xlsx"
	''' <summary>
	''' Image extensions include the leading dot, so they compare directly with the result of
	''' Path.GetExtension; use a case-insensitive comparison, because file names can differ in case.
	''' </summary>
	Public Const IMAGE_FILE_EXT_BMP As String = ".bmp"
	Public Const IMAGE_FILE_EXT_GIF As String = ".gif"
	Public Const IMAGE_FILE_EXT_JPG As String = ".jpg"
	Public Const IMAGE_FILE_EXT_JPEG As String = ".jpeg"
	Public Const IMAGE_FILE_EXT_PNG As String = ".png"
	Public Const IMAGE_FILE_EXT_TIF As String = ".tif"
	Public Const IMAGE_FILE_EXT_TIFF As String = ".tiff"
	Public Const IMAGE_FILE_EXT_WMF As String = ".wmf"

	' １次Install中版本OCR用folder
	Public Const DRALARA_OCR_TESSDATA_FOLDER As String = "tessdata"

	' Open File Dialog Filter
	Public Const FILE_DIALOG_FILTER_OPEN_IMAGE_ALLOW_PDF As String = "可利用文件(*.bmp,*.gif,*.jpg,*.jpeg,*.png,*.tif,*.tiff,*.wmf,*.pdf)|*.bmp;*.gif;*.jpg;*.jpeg;*.png;*.tif;*.tiff;*.wmf;*.pdf|图片文件(*.bmp,*.gif,*.jpg,*.jpeg,*.png,*.tif,*.tiff,*.wmf)|*.bmp;*.gif;*.jpg;*.jpeg;*.png;*.tif;*.tiff;*.wmf|pdf文件(*.pdf)|*.pdf"
	''' <summary>
	''' Filter strings follow the FileDialog.Filter format: alternating description and pattern
	''' segments separated by "|", with several patterns in one segment joined by ";". The
	''' image-with-PDF filter above has 3 pairs, so 6 segments, and FilterIndex 1 selects the
	''' combined entry. An odd segment count makes the dialog throw.
	''' </summary>
	Public Const FILE_DIALOG_FILTER_QUOTE_DATA As String = "可用文档文件(*.htm,*.html,*.txt,*.pdf)|*.htm;*.html;*.txt;*.pdf|HTML文件(*.htm,*.html)|*.htm;*.html|文本文件(*.txt)|*.txt|PDF文件(*.pdf)|*.pdf"
	Public Const FILE_DIALOG_FILTER_OPEN_IMAGE As String = "图片文件(*.bmp,*.gif,*.jpg,*.jpeg,*.png,*.tif,*.tiff,*.wmf)|*.bmp;*.gif;*.jpg;*.jpeg;*.png;*.tif;*.tiff;*.wmf"
	''' <summary>
	''' The save-image filter lists GIF first, while the highlight variant below lists PNG first, so
	''' the same FilterIndex means a different format in each; map the index back through the
	''' matching filter.
	''' </summary>
	Public Const FILE_DIALOG_FILTER_SAVE_IMAGE As String = "GIF文件(*.gif)|*.gif|PNG文件(*.png)|*.png|JPEG文件(*.jpg)|*.jpg;*.jpeg|位图文件(*.bmp)|*.bmp"
	''' <summary>
	''' FilterIndex 1 here is PNG and 4 is GIF.
	''' </summary>
	Public Const FILE_DIALOG_FILTER_SAVE_HILIGHT_IMAGE As String = "PNG文件(*.png)|*.png|JPEG文件(*.jpg)|*.jpg;*.jpeg|位图文件(*.bmp)|*.bmp|GIF文件(*.gif)|*.gif"
	''' <summary>
	''' Single-pair filters like this give FilterIndex 1 as the only choice.
	''' </summary>
	Public Const FILE_DIALOG_FILTER_SAVE_CSV As String = "CSV格式(*.csv)|*.csv"
	Public Const FILE_DIALOG_FILTER_PAT_STORY_DATA As String = "PATSTORY文书文件(*.psf)|*.psf"
	Public Const FILE_DIALOG_FILTER_RESPONSE_DATA As String = "PATSTORY审查意见文件(*.psr)|*.psr"
	Public Const FILE_DIALOG_FILTER_ANALYZE_DATA As String = "PATSTORY分析文件(*.psa)|*.psa"
	Public Const FILE_DIALOG_FILTER_DATABASE As String = "dbf文件(*.dbf)|*.dbf"
	''' <summary>
	''' Both this and FILE_DIALOG_FILTER_IMPORT restrict to the older binary formats, while the
	''' _EXCEL variant also allows the newer spreadsheet extension.
	''' </summary>
	Public Const FILE_DIALOG_FILTER_REPORT As String = "Word 97-2003文件(*.doc)|*.doc"
	Public Const FILE_DIALOG_FILTER_PDF As String = "pdf文件(*.pdf)|*.pdf"
	Public Const FILE_DIALOG_FILTER_HTML As String = "HTML文件(*.html;*.htm)|*.html;*.htm"
	Public Const FILE_DIALOG_FILTER_IMPORT As String = "Excel 97-2003文件(*.xls)|*.xls"
	Public Const FILE_DIALOG_FILTER_IMPORT_EXCEL As String = "Exce文件(*.xls,*.xlsx)|*.xls;*.xlsx"
	Public Const FILE_DIALOG_FILTER_ALL As String = "全部文件(*.*)|*.*"

	' Open File Dialog Title
	Public Const OPEN_FILE_DIALOG_TITLE As String = "请选择文件。"

	' Save File Dialog Title
	Public Const SAVE_FILE_DIALOG_TITLE As String = "请输入要保存文件名。"
	''' <summary>
	''' Folder dialog titles are shown by folder pickers, separate from the file dialog titles
	''' above.
	''' </summary>
	Public Const SAVE_DOC_FOLDER_DIALOG_TITLE As String = "请选择要保存文书的文件夹。"
	Public Const SAVE_IMAGE_FOLDER_DIALOG_TITLE As String = "请选择要保存图片文件的文件夹。"
	Public Const SAVE_FOLDER_DIALOG_TITLE As String = "请选择要保存文件的。"

	' Save Installer Folder Dialog Title
	Public Const SAVE_INSTALLER_FOLDER_DIALOG_TITLE As String = "请选择保存安装器的文件夹。"

	' Search Document Folder Dialog Title
	Public Const SEARCH_DOCUMENT_FOLDER_DIALOG_TITLE As String = "请选择已保存对应文件的文件夹。"

	' Open Import File Dialog Title
	Public Const OPEN_FILE_DIALOG_TITLE_IMPORT As String = "请选择要读取的文件。"

	' クレームワード情報(ExceptWords、AcceptWords)XML
	Public Const XML_CLAIM_WORDS_INFO As String = "ClaimWordsInfo.xml"
	' クレームワード情報(ExceptWords、AcceptWords)DataSet名
	Public Const DATASET_CLAIM_WORDS_INFO As String = "CLAIM_WORDS_INFO"
	' クレームワード情報(ExceptWords、AcceptWords)Table名
	Public Const TABLE_EXCEPT_WORDS As String = "EXCEPT_WORDS"
	''' <summary>
	''' These table names and DATASET_CLAIM_WORDS_INFO must match the element names inside the XML
	''' file, or loading it into a DataSet yields tables under other names.
	''' </summary>
	Public Const TABLE_ACCEPT_WORDS As String = "ACCEPT_WORDS"
	' OCR選択ワード
	Public Const TABLE_ALERT_INFO As String = "ALERT_INFO"
	' UNIT
	Public Const TABLE_UNIT As String = "UNIT"
	' CHEM_SIGN
	Public Const TABLE_CHEM_SIGN As String = "CHEM_SIGN"

	' クレームワード情報(ExceptWords)Key名
	Public Const KEY_USE As String = "USE"
	''' <summary>
	''' Column keys for the except-words table; a lookup with a key absent from the loaded XML finds
	''' no column.
	''' </summary>
	Public Const KEY_WORD As String = "WORD"
	Public Const KEY_EXCEPT_TYPE As String = "EXCEPT_TYPE"
	Public Const KEY_LEVEL_E_RATIO_LIMIT As String = "LEVEL_E_RATIO_LIMIT"
	Public Const KEY_LEVEL_W_RATIO_LIMIT As String = "LEVEL_W_RATIO_LIMIT"

	' タイトルバー装飾文字
	Public Const WIDE_SPACE As String = "　"

	' ヘルプファイル
	Public Const HELP_FILE_APP_CHK As String = "PatStory.chm"
	''' <summary>
	''' Compiled help files, one per series group; the help keys below address topics inside them.
	''' </summary>
	Public Const HELP_FILE_RES As String = "PatStory3.chm"
	Public Const HELP_FILE_RVW As String = "ResViewer.chm"
	Public Const HELP_FILE_ANA As String = "PatStory5.chm"

	' 一部異なる場合があるヘルプKey
	Public Const HELP_KEY_ABOUT_UPDATE As String = "about_update"
	' 专业术语数据库URL
	Public Const HELP_KEY_SET_TERM_DB_INFO As String = "set_term_db_info"
	' 类句检索数据库URL
	Public Const HELP_KEY_SET_THESAURUS_DB_INFO As String = "set_thesaurus_db_info"
	' 类句检索数据库URL
	Public Const HELP_KEY_SET_THESAURUS_DB As String = "set_thesaurus_db"

	' Setupタグ
	Public Const HELP_HASH_SETUP As String = "#SETUP"

	' URL About:blank
	Public Const URL_ABOUT_BLANK As String = "about:blank"

	' HTMLテンプレート用
	Public Const HTML_TEMP_IMAGE_FOLDER As String = "images"
	''' <summary>
	''' Appended to a document's base name to form its image folder, the naming used when saved as
	''' Office HTML.
	''' </summary>
	Public Const IMAGE_FOLDER_EXT As String = ".files" ' imagesフォルダ拡張子(OfficeHTML保存の時)
	''' <summary>
	''' Placeholder tokens in HTML templates, each wrapped in "##" so that a plain text Replace
	''' finds them without touching ordinary content.
	''' </summary>
	Public Const REPL_KEY_TITLE As String = "##TITLE##"
	Public Const REPL_KEY_DOC_AREA As String = "##DOC_AREA##"
	Public Const KEY_SOURCE As String = "##SOURCE##"
	''' <summary>
	''' Used together with REPL_KEY_TITLE by HTML_IMAGE_ID_TITLE, so filling that template needs
	''' three replacements: source, id and title.
	''' </summary>
	Public Const REPL_KEY_ID As String = "##ID##"
	Public Const REPL_FONT_SIZE As String = "##FONT_SIZE##"

	''' <summary>
	''' Stated in points and substituted for REPL_FONT_SIZE when a template needs a size.
	''' </summary>
	Public Const DEFAULT_FONT_SIZE As Integer = 12 '12pt

	''' <summary>
	''' Concatenated at compile time into &lt;IMG src="##SOURCE##" border="0"&gt;; a caller replaces
	''' KEY_SOURCE with the image path.
	''' </summary>
	Public Const HTML_IMAGE As String = "<IMG src=""" & KEY_SOURCE & """ border=""0"">"
	''' <summary>
	''' Same tag with id and alt attributes, whose placeholders must be replaced as well or the
	''' literal tokens remain in the HTML.
	''' </summary>
	Public Const HTML_IMAGE_ID_TITLE As String = "<IMG src=""" & KEY_SOURCE & """ id=""" & REPL_KEY_ID & """ alt=""" & REPL_KEY_TITLE & """ border=""0"">"

	' イメージファイル名抽出用パターン
	Public Const IMAGE_FILE_NAME_PATTERN As String = "<IMG src=""images/(.+?)"""

	' 段落ハイライト用タグ
	Public Const HTML_HIGHLIGHT_TAG_START As String = "<SPAN style=""background-color:#ffff00;"">"
	''' <summary>
	''' Closes the span opened by HTML_HIGHLIGHT_TAG_START; the two must always be inserted as a
	''' pair.
	''' </summary>
	Public Const HTML_HIGHLIGHT_TAG_END As String = "</SPAN>"

	' 根拠段落アンカーリンク用タグ
	Public Const HTML_ANCHOR_TAG_START As String = "<A href=""#nowhere"" value=""{0}"">"
	''' <summary>
	''' The start tag holds a {0} slot meant for String.Format, and a literal brace in the tag text
	''' would have to be doubled for Format to accept it.
	''' </summary>
	Public Const HTML_ANCHOR_TAG_END As String = "</A>"

	' 根拠段落用デリミタ
	Public Const HTML_REASON_ANCHOR_PARA_DELIMITER As String = "####"
	''' <summary>
	''' Paragraph references are joined with "####" and ranges within them with "-". Because
	''' FIGURE_ESCAPE_KEY also contains "####", splitting text that carries the figure key on this
	''' delimiter yields an empty piece, "FIGURE", and another empty piece.
	''' </summary>
	Public Const HTML_REASON_ANCHOR_RANGE_DELIMITER As String = "-"
	''' <summary>
	''' A field name used alongside the delimiters above.
	''' </summary>
	Public Const HTML_REASON_ANCHOR_PARA_DOC_NAME As String = "DOC_NAME"

	' OCR用画像エスケープkey
	Public Const FIGURE_ESCAPE_KEY As String = "####FIGURE####"

	' 画像補正レベル(白黒)デフォルト
	Public Const IMAGE_DEFAULT_LEVEL_BLACK_WHITE As Integer = 50
	' 画像補正レベル(グレースケール)デフォルト
	Public Const IMAGE_DEFAULT_LEVEL_GRAYSCALE As Integer = 95
	' 画像補正レベル(MAX)
	Public Const IMAGE_DEFAULT_LEVEL_MAX As Integer = 100

	''' <summary>
	''' Upper bounds for source images; both these and the HTML bounds below keep roughly a 2:3
	''' width to height ratio (640 by 960 exactly, 2677 by 4015 within half a pixel).
	''' </summary>
	Public Const IMAGE_MAX_WIDTH As Integer = 2677
	Public Const IMAGE_MAX_HEIGHT As Integer = 4015

	' 書類別最大幅(HTML用)
	Public Const DOC_IMAGE_MAX_WIDTH As Integer = 640
	' 書類別最大高さ(HTML用)
	Public Const DOC_IMAGE_MAX_HEIGHT As Integer = 960

	' カッコ文字(HTML内用)
	Public Const BRACKET_START As String = "【"
	''' <summary>
	''' Full-width brackets found in document text; the {{ }} pair below is their escaped form.
	''' </summary>
	Public Const BRACKET_END As String = "】"
	''' <summary>
	''' The escaped form is what WORD_MATCH_PATTERN_NUMBER_SIGN expects, so it only matches after
	''' brackets have been escaped this way.
	''' </summary>
	Public Const BRACKET_ESCAPE_START As String = "{{"
	Public Const BRACKET_ESCAPE_END As String = "}}"

	' 内容パターン
	Public Const CONTENTS_PTN As String = "（[^。｡、､，,]+）|＜[^。｡、､，,]+＞|≪[^。｡、､，,]+≫|《[^。｡、､，,]+》|［[^。｡、､，,]+］|〔[^。｡、､，,]+〕"

	' 種別キー
	Public Const PATENT_DOC_KEY As String = "专利文献"
	''' <summary>
	''' Category keys compared against document text; some keys differ from their display names (图
	''' shows as 附图), while others such as 表 are identical.
	''' </summary>
	Public Const NOT_PATENT_DOC_KEY As String = "非专利文献"
	Public Const UNKNOWN_KEY As String = "UNKNOWN"
	Public Const UNKNOWN_NAME As String = "（不明）"
	''' <summary>
	''' The figure key is a single character, so a substring search for it also hits any word
	''' containing that character.
	''' </summary>
	Public Const FIGURE_KEY As String = "图"
	Public Const FIGURE_NAME As String = "附图"

	''' <summary>
	''' Section keys with no separate display-name constant.
	''' </summary>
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

	' タグ
	Public Const TAG_SUP_START As String = "<sup>"
	''' <summary>
	''' Inline formatting tags in lowercase, while TAG_BR is uppercase; a case-sensitive search for
	''' one spelling will miss the other.
	''' </summary>
	Public Const TAG_SUP_END As String = "</sup>"
	Public Const TAG_SUB_START As String = "<sub>"
	Public Const TAG_SUB_END As String = "</sub>"
	Public Const TAG_UNDERLINE_START As String = "<u>"
	Public Const TAG_UNDERLINE_END As String = "</u>"
	Public Const TAG_BR As String = "<BR>"

	' SUMMARYの最小/最大文字数
	Public Const SUMMARY_CHAR_MIN As Integer = 50
	''' <summary>
	''' Together with SUMMARY_CHAR_MIN this sets an inclusive range of 50 to 300 characters for a
	''' summary.
	''' </summary>
	Public Const SUMMARY_CHAR_MAX As Integer = 300

	' Document Property名(付箋設定表示用)
	Public Const KEY_SHOW_STAMP As String = "SHOW_STAMP"
	' Document Property名(手数料情報表示用)
	Public Const KEY_SHOW_FEE_INFO As String = "SHOW_FEE_INFO"
	' Document Property名(手数料情報表示用：アカウント名)
	Public Const KEY_ACCOUNT_NAME As String = "ACCOUNT_NAME"
	' Document Property名(手数料情報表示用：確定アカウント設定)
	Public Const KEY_CONF_ACCOUNT As String = "CONF_ACCOUNT"
	' 料金発生フラグ
	Public Const KEY_SHOW_FEE As String = "SHOW_FEE"

	' 1行の文字数
	Public Const DOC_CHARS_LINE As Integer = 40
	' 1ページの行数
	Public Const DOC_LINES_PAGE As Integer = 50
	' 1ページの行数(出願書類)
	Public Const DOC_LINES_PAGE_APPLICATION As Integer = 40

	' textboxで保存する日付フォーマット
	Public Const DATE_TEXTBOX_FORMAT As String = "yyyy/MM/dd"
	' 書類出力用日付フォーマット
	Public Const DATE_DOC_FORMAT As String = "ggy年M月d日"
	''' <summary>
	''' M and d print without leading zeros, so month 3 and day 5 give 3月5日. The gg-based format
	''' above prints the era of the current culture's calendar instead of a four-digit year.
	''' </summary>
	Public Const DATE_DOC_FORMAT_C As String = "yyyy年M月d日"

	' 実用新案登録　基準年月日説明文の最小年
	Public Const JITSUYOU_TOROKU_MIN_YEAR As Integer = 3

	' 番号のパターン
	Public Const WORD_PATTERN_NUMBER As String = "(第)(\d+|[一二三四五六七八九十])"
	''' <summary>
	''' Matches 第 followed by digits or one Chinese numeral, with an optional 的. "第3的" matches
	''' whole, while "第十二" matches only "第十", because the numeral class takes a single character.
	''' </summary>
	Public Const WORD_MATCH_PATTERN_NUMBER As String = "第(\d+|[一二三四五六七八九十])的?"
	''' <summary>
	''' Same as the pattern above, but the number is wrapped in the {{ }} escape, so "第{{12}}的"
	''' matches.
	''' </summary>
	Public Const WORD_MATCH_PATTERN_NUMBER_SIGN As String = "第\{\{(\d+|[一二三四五六七八九十])\}\}的?"
	''' <summary>
	''' Separators between numbered terms; DELI2 adds ・ and ～. Alternation tries 以及, 或者 and 或是
	''' before 或, so the longer words win.
	''' </summary>
	Public Const WORD_MATCH_PATTERN_NUMBER_DELI As String = "([,，､、]|以及|或者|或是|或|到|从|和|与)"
	Public Const WORD_MATCH_PATTERN_NUMBER_DELI2 As String = "([,，､、・～]|以及|或者|或是|或|到|从|和|与)"
	''' <summary>
	''' Word-only subset of the separators; the tilde variant below keeps only 到.
	''' </summary>
	Public Const WORD_MATCH_PATTERN_NUMBER_DELI_SUB_COMMA As String = "(以及|或者|或是|或|和)"
	Public Const WORD_MATCH_PATTERN_NUMBER_DELI_SUB_TILDE As String = "[到]"

	' 英単語のパターン
	Public Const WORD_MATCH_PATTERN_E_WORDS As String = "[A-Za-zＡ-Ｚａ-ｚ][A-Za-zＡ-Ｚａ-ｚ\-－ " & WIDE_SPACE & "]{3,}[A-Za-zＡ-Ｚａ-ｚ\-－][A-Za-zＡ-Ｚａ-ｚ]"
	' 除外単語(。)のパターン
	Public Const WORD_EXCEPT_KANJI_PATTERN As String = "[・…]"

	' カタカナ漢字のパターン
	Public Const WORD_MATCH_PATTERN_KATAKANA_KANJI As String = "[\p{IsKatakana}\p{IsCJKUnifiedIdeographs}]"
	' カタカナひらがな漢字のパターン
	Public Const WORD_MATCH_PATTERN_KANA_KANJI As String = "[\p{IsKatakana}\p{IsHiragana}\p{IsCJKUnifiedIdeographs}]"
	' 符号のパターン
	Public Const SIGN_MATCH_PATTERN As String = "[ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω\d]+[ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω\d\-－_＿,、，・～'’]*"
	' 符号のパターン(括弧付)
	Public Const SIGN_MATCH_PATTERN_ACCEPT_BRACKET As String = "[\(（]?[ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω\d]+[ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω\d\-－_＿'’]*(([\(（,，､、・～]|乃至|以及|或者|或是|[或到从和与及至到])[ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω\d]+[ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω\d\-－_＿'’]*)*[\)）]?"
	''' <summary>
	''' The sign must start with a letter, digit or Greek letter and end with one or an apostrophe;
	''' separators count only between parts. "10、12" matches whole, while "10、" matches only "10",
	''' because the trailing group needs a sign character after the separator.
	''' </summary>
	Public Const SIGN_MATCH_PATTERN_EXACT As String = "[ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω\d]+(([\-－_＿,、，・～'’]|以及|或者|或是|或|到|从|和|与)*[ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω\d'’])*"
	''' <summary>
	''' Single-character sign separators; the bracket variant below also splits on opening
	''' parentheses.
	''' </summary>
	Public Const SIGN_MATCH_PATTERN_COMMA As String = "[,、，・～]"
	' 符号区切り文字のパターン(括弧付)
	Public Const SIGN_MATCH_PATTERN_COMMA_ACCEPT_BRACKET As String = "[,、，・～\(（]"
	' 符号アルファベットのパターン
	Public Const SIGN_MATCH_PATTERN_ALPHA As String = "[ａ-ｚＡ-Ｚa-zA-Z]"
	''' <summary>
	''' Unanchored, so in "a12b" a match can start at "12b"; callers that need a sign beginning the
	''' text must anchor it themselves.
	''' </summary>
	Public Const SIGN_MATCH_PATTERN_START_NUM As String = "\d+[ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω\d\-－_＿,、，・～'’]*"
	''' <summary>
	''' The opening and closing parentheses are each optional on their own, so "(12" and "12)" both
	''' match, as well as "12、14至16".
	''' </summary>
	Public Const SIGN_MATCH_PATTERN_START_NUM_ACCEPT_BRACKET As String = "[\(（]?\d+[ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω\d\-－_＿'’]*(([\(（,，､、・～]|乃至|以及|或者|或是|[或到从和与及至到])\d+[ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω\d\-－_＿'’]*)*[\)）]?"
	''' <summary>
	''' Matches text whose first character is a single hiragana not followed by another: "の部"
	''' matches, while "のの" and "部の" do not.
	''' </summary>
	Public Const SIGN_MATCH_PATTERN_ONLY_FIRST_HIRAGANA As String = "^\p{IsHiragana}(?!\p{IsHiragana})"
	' 符号一覧(改行除外)
	Public Const SIGN_MATCH_ELEMENTS As String = "[ａ-ｚＡ-Ｚa-zA-Z\d\-－_＿'’]"
	''' <summary>
	''' Leaves out \n, so a newline is not counted as a non-sign character; text with line breaks
	''' keeps them intact when this class is used for splitting.
	''' </summary>
	Public Const SIGN_NOT_MATCH_ELEMENTS As String = "[^ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω\d\-－_＿\n]"
	' 符号無数字のパターン
	Public Const NO_SIGN_NUMERIC_PATTERN As String = "[\-－]?\d+([\.．,，/／]+\d+)?"
	' 符号無数字のパターン追記分
	Public Const NO_SIGN_NUMERIC_ADDITIONAL_PATTERN As String = "[十百千万億兆]+"
	' 改行置換用
	Public Const NEW_LINE_ESCAPE As String = "{{NL}}"
	' 符号匹配しないパターン
	Public Const SIGN_NOT_MATCH_PATTERN As String = "(^|[^ａ-ｚＡ-Ｚa-zA-ZΑ-Ωα-ω\d\-－_＿～'’\(（\)）])"

	' 区切り文字(単語)のパターン
	Public Const SIGN_MATCH_PATTERN_KUGIRI4 = "[\.．,，､、]"

	' 判定対象外パターン
	' 　※「第１実施例」などの文字列に対して
	'   「１」や「実施例」が発明名称と一致する可能性があるケースで省く用指定
	Public Const SIGN_MATCH_PATTERN_NG1 = "(结构示意图|实施方案|实施方式|权利要求|实施例|参见图|参阅图|附图|如图|权利|要求|说明|发明)$"

	''' <summary>
	''' Passed as dwOption to UrlMkGetSessionOption to ask urlmon for its user-agent string.
	''' </summary>
	Public Const URLMON_OPTION_USERAGENT = &H10000001

	''' <summary>
	''' 15 mm is about 0.59 inch and 20 mm about 0.79 inch, so these values read as hundredths of an
	''' inch, the unit of System.Drawing.Printing.Margins.
	''' </summary>
	Public Const PRINT_MARGIN_INCH_BY_15MM = 59
	Public Const PRINT_MARGIN_INCH_BY_20MM = 79

	'リンクファイル用
	Public Declare Function UrlMkGetSessionOption Lib "urlmon.dll" (ByVal dwOption As Integer, ByVal pBuffer As System.Text.StringBuilder, ByVal dwBufferLength As Integer, ByRef pdwBufferLength As Integer, ByVal dwReserved As Integer) As Integer

	''' <summary>
	''' FindWindow returns IntPtr.Zero when no top-level window matches. SetLastError lets
	''' Marshal.GetLastWin32Error report the reason, and CharSet.Auto selects the Unicode entry
	''' point on current Windows.
	''' </summary>
	<DllImport("user32.dll", SetLastError:=True, CharSet:=CharSet.Auto)> _
	Private Shared Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
	End Function

	' HTML
	Private Const HTML_HELP_EXT As String = ".htm"
	''' <summary>
	''' Private open filters that pair the document format with text inputs. The 1, DOC1 and DOCX1
	''' variants each add one more Word format, and all three end with an all-files entry.
	''' </summary>
	Private Const FILE_DIALOG_FILTER_PAT_STORY_DATA_ALLOW_TEXT1 As String = "可用文档文件(*.psf,*.htm,*.html,*.txt)|*.psf;*.htm;*.html;*.txt|PATSTORY文书文件(*.psf)|*.psf|HTML形式(*.htm,*.html)|*.htm;*.html|文本文件(*.txt)|*.txt|全部文件(*.*)|*.*"
	Private Const FILE_DIALOG_FILTER_PAT_STORY_DATA_ALLOW_TEXT_DOC1 As String = "可用文档文件(*.psf,*.doc,*.htm,*.html,*.txt)|*.psf;*.doc;*.htm;*.html;*.txt|PATSTORY文书文件(*.psf)|*.psf|Word 97-2003形式(*.doc)|*.doc|HTML形式(*.htm,*.html)|*.htm;*.html|文本文件(*.txt)|*.txt|全部文件(*.*)|*.*"
	Private Const FILE_DIALOG_FILTER_PAT_STORY_DATA_ALLOW_TEXT_DOCX1 As String = "可用文档文件(*.psf,*.doc,*.docx,*.htm,*.html,*.txt)|*.psf;*.doc;*.docx;*.htm;*.html;*.txt|PATSTORY文书文件(*.psf)|*.psf|Word形式(*.doc,*.docx)|*.doc;*.docx|HTML形式(*.htm,*.html)|*.htm;*.html|文本文件(*.txt)|*.txt|全部文件(*.*)|*.*"
	''' <summary>
	''' Image-capable variants add PDF and omit the all-files entry, so the dialog offers only the
	''' listed types.
	''' </summary>
	Private Const FILE_DIALOG_FILTER_PAT_STORY_DATA_WITH_IMAGE As String = "可用文档文件(*.psf,*.htm,*.html,*.pdf)|*.psf;*.htm;*.html;*.pdf|PATSTORY文书文件(*.psf)|*.psf|HTML形式(*.htm,*.html)|*.htm;*.html|PDF形式(*.pdf)|*.pdf"
	Private Const FILE_DIALOG_FILTER_PAT_STORY_DATA_WITH_IMAGE_DOC As String = "可用文档文件(*.psf,*.doc,*.htm,*.html,*.pdf)|*.psf;*.doc;*.htm;*.html;*.pdf|PATSTORY文书文件(*.psf)|*.psf|Word 97-2003形式(*.doc)|*.doc|HTML形式(*.htm,*.html)|*.htm;*.html|PDF形式(*.pdf)|*.pdf"
	Private Const FILE_DIALOG_FILTER_PAT_STORY_DATA_WITH_IMAGE_DOCX As String = "可用文档文件(*.psf,*.doc,*.docx,*.htm,*.html,*.pdf)|*.psf;*.doc;*.docx;*.htm;*.html;*.pdf|PATSTORY文书文件(*.psf)|*.psf|Word形式(*.doc,*.docx)|*.doc;*.docx|HTML形式(*.htm,*.html)|*.htm;*.html|PDF形式(*.pdf)|*.pdf"
	''' <summary>
	''' Analysis-file filters follow the same three-step Word variants, with PDF included in every
	''' one.
	''' </summary>
	Private Const FILE_DIALOG_FILTER_ANALYZE_DATA_ALLOW_TEXT As String = "可用文档文件(*.psa,*.pdf,*.htm,*.html,*.txt)|*.psa;*.pdf;*.htm;*.html;*.txt|PATSTORY分析文件(*.psa)|*.psa|PDF形式(*.pdf)|*.pdf|HTML形式(*.htm,*.html)|*.htm;*.html|文本文件(*.txt)|*.txt|全部文件(*.*)|*.*"
	Private Const FILE_DIALOG_FILTER_ANALYZE_DATA_ALLOW_TEXT_DOC As String = "可用文档文件(*.psa,*.pdf,*.doc,*.htm,*.html,*.txt)|*.psa;*.pdf;*.doc;*.htm;*.html;*.txt|PATSTORY分析文件(*.psa)|*.psa|PDF形式(*.pdf)|*.pdf|Word 97-2003形式(*.doc)|*.doc|HTML形式(*.htm,*.html)|*.htm;*.html|文本文件(*.txt)|*.txt|全部文件(*.*)|*.*"
	Private Const FILE_DIALOG_FILTER_ANALYZE_DATA_ALLOW_TEXT_DOCX As String = "可用文档文件(*.psa,*.pdf,*.doc,*.docx,*.htm,*.html,*.txt)|*.psa;*.pdf;*.doc;*.docx;*.htm;*.html;*.txt|PATSTORY分析文件(*.psa)|*.psa|PDF形式(*.pdf)|*.pdf|Word形式(*.doc,*.docx)|*.doc;*.docx|HTML形式(*.htm,*.html)|*.htm;*.html|文本文件(*.txt)|*.txt|全部文件(*.*)|*.*"
	''' <summary>
	''' Text-only filters without the application's own formats, again in plain, .doc and .doc/.docx
	''' steps.
	''' </summary>
	Private Const FILE_DIALOG_FILTER_TEXT_DATA As String = "可用文档文件(*.htm,*.html,*.txt)|*.htm;*.html;*.txt|HTML文件(*.htm,*.html)|*.htm;*.html|文本文件(*.txt)|*.txt|全部文件(*.*)|*.*"
	Private Const FILE_DIALOG_FILTER_TEXT_DOC_DATA As String = "可用文档文件(*.doc,*.htm,*.html,*.txt)|*.doc;*.htm;*.html;*.txt|Word 97-2003文件(*.doc)|*.doc|HTML文件(*.htm,*.html)|*.htm;*.html|文本文件(*.txt)|*.txt|全部文件(*.*)|*.*"
	Private Const FILE_DIALOG_FILTER_TEXT_DOCX_DATA As String = "可用文档文件(*.doc,*.docx,*.htm,*.html,*.txt)|*.doc;*.docx;*.htm;*.html;*.txt|Word形式(*.doc,*.docx)|*.doc;*.docx|HTML文件(*.htm,*.html)|*.htm;*.html|文本文件(*.txt)|*.txt|全部文件(*.*)|*.*"

End Class
