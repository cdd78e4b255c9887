''' <summary>
''' アドインのグローバル変数（001 の modAddInDBMng_StartUpCW と同じ名前・型）。
''' ThisAddIn_CW.ThisAddIn_Startup が PatStoryInfo.tmp の各テーブルとユーザー設定を格納する。
''' </summary>
Public Module modPatStoryCW

    ''' <summary>ユーザー設定（PatStoryCW_ini.xml、clsUtil_CW.GetAppUserPara/SaveAppUserPara）</summary>
    Public m_htParaUser As Hashtable
    ''' <summary>
    ''' Starts as an empty string and has no value until something assigns it.
    ''' </summary>
    Public m_strProductID As String = ""

    ''' <summary>
    ''' These tables have no initializer, so they are Nothing until startup fills them. Code that
    ''' reads them before then must allow for that.
    ''' </summary>
    Public m_dtFormInfo As DataTable
    Public m_dtFormName As DataTable
    Public m_dtDocKeyword As DataTable
    Public m_dtDocItem As DataTable
    Public m_dtDocName As DataTable
    Public m_dtFeePayment As DataTable
    Public m_dtSpecialNote As DataTable
    ''' <summary>ヘルプファイルのフォルダ</summary>
    Public m_strWorkFolder As String

    ''' <summary>編集版（WBEditor の属性付き項目の編集）</summary>
    Public m_blnEdition_R As Boolean = False

    ''' <summary>AIエンジン（server.exe）のパス。未インストールの場合は空文字（clsAILink.AI_InstallCheck が設定）</summary>
    Public m_AI_InsFile As String = ""
    ''' <summary>AIエンジンの最後のエラーコード（0:なし）</summary>
    Public m_AI_Err As Integer = 0

End Module
