' Provides shared helpers for a Word add-in. They find a Ghostscript console executable through
' the registry, authenticate the product by running an external manager process and reading its
' result file, and save a document as HTML or turn automatic numbering into plain text. They also
' fill zoom-ratio combo boxes and menus from one fixed list, and collect sign and word pairs from
' specification, claim and summary items into counted DocWordData entries. The Ghostscript path is
' looked up on first use and cached in a shared field. The zoom helpers share
' GetFigureZoomRatioList and treat value 0 as automatic fitting, so SetImageZoomMenuChecked
' expects items built by SetImageZoomMenu.
Imports PatStoryCW.clsUtil_CW
Imports PatStoryCW.mRegex_Common_CW
Imports PatStoryCW.DRALARAAddin_BL
Imports PatStoryCW.DRALARAAddin_BL.ParaInfo
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop.Word
Imports Word = Microsoft.Office.Interop.Word
Imports PatStoryCW.PatStoryCommon
Imports System.Windows.Forms
Imports PatStoryCW.clsPatStory_DocCommon_CW

Partial Public Class clsPatStoryCW_BL

    Public Const GS_EXE_FILE_NAME As String = "gswin32c.exe"
    Public Const GS_REG_PATH_BASE = "SOFTWARE\GPL Ghostscript"
    Public Const GS_DLL_KEY = "GS_DLL"
    Public Const GS_LIB_KEY = "GS_LIB"
    ''' <summary>
    ''' {0} is the input file and {1} the output path. -dSAFER restricts file operations, and
    ''' -dBATCH with -dNOPAUSE makes Ghostscript exit without pausing between pages. Every page is
    ''' rendered to PNG with alpha at 400 dpi.
    ''' </summary>
    Public Const GS_ARGUMENT As String _
        = "-dSAFER -dBATCH -dNOPAUSE -sDEVICE=pngalpha -r400 -sOutputFile=""{1}"" ""{0}"""
    ''' <summary>
    ''' Same as GS_ARGUMENT, but {2} and {3} limit rendering to a first and last page.
    ''' </summary>
    Public Const GS_ARGUMENT_PAGE As String _
        = "-dSAFER -dBATCH -dNOPAUSE -sDEVICE=pngalpha -r400 -dFirstPage={2} -dLastPage={3} -sOutputFile=""{1}"" ""{0}"""
    ''' <summary>
    ''' Matches figure captions such as "【图3A】" or "图十二(a)": an optional 【, 图, optional spaces,
    ''' Arabic or Chinese numerals, a suffix of letters, digits, dots, brackets or dash variants,
    ''' and an optional 】.
    ''' </summary>
    Public Const IMG_PTN_FIG As String _
    = "【*图\s*[\d一二三四五六七八九十]+[A-Za-zＡ-Ｚａ-ｚ\d\.\(（\)）\-‐－―ーｰ]*】*"
    ''' <summary>
    ''' Requires a preceding CR or LF, so it only matches captions at the start of a line. Group 1
    ''' captures 表, 化, 数 or 公式. Trailing brackets, punctuation and spaces are consumed with the
    ''' caption.
    ''' </summary>
    Public Const IMG_PTN_TBL_ETC As String _
        = "[\n\r]\s*【*([表化数]|公式)\s*[\d一二三四五六七八九十]+[A-Za-zＡ-Ｚａ-ｚ\d\.\(（\)）\-‐－―ーｰ]*\s*[】\.．・;；:：…]*\s*"

    Public Const ASSEMBLY_PATSTORY_CW As String = "PatStoryCW"
    Public Const ASSEMBLY_PATSTORY_CWN As String = "PatStoryCWn"
    Public Const ASSEMBLY_PATSTORY_CWX As String = "PatStoryCWx"

    Public Const SERIES_NAME_APP_CCHK As String = "Word插件版"
    Public Const SERIES_NAME_APP_CEX As String = "Word插件版Extra"

    Public Const APP_ID_APP_CCHK As String = "C00"
    Public Const APP_ID_APPC As String = "C01"
    Public Const APP_ID_APP_CN As String = "C0N"
    Public Const APP_ID_CHK_CS As String = "C02"
    Public Const APP_ID_CHK_CGS As String = "C03"
    Public Const APP_ID_APPCCHK_CS As String = "C12"
    Public Const APP_ID_APPCCHK_CGS As String = "C13"
    Public Const APP_NAME_APPC As String = "type C-ALL"
    Public Const APP_NAME_APP_CN As String = "type C-NEX"
    Public Const APP_NAME_CHK_CS As String = "type C-PRO"
    Public Const APP_NAME_CHK_CGS As String = "type C-PRO"
    Public Const APP_NAME_APPCCHK_CS As String = "type C-ALL-PRO"
    Public Const APP_NAME_APPCCHK_CGS As String = "type C-ALL-PRO"

    Private Const ADDIN_MNG_EXE As String = "DRALARAAddInMng.exe"
    Private Const TAG_PTN As String = "<[^>]+>"

    ''' <summary>
    ''' Only these four IDs get the series suffix. Any other ID, including C00, C12 and C13, returns
    ''' the prefix alone.
    ''' </summary>
    Public Shared Function GetPatStorySeriesName(ByVal strAppID As String) As String
        Dim strTypeName As String = ""
        Select Case strAppID
            Case APP_ID_APPC, APP_ID_APP_CN, APP_ID_CHK_CS, APP_ID_CHK_CGS
                strTypeName = SERIES_NAME_APP_CCHK
        End Select
        Return String.Concat("『PATSTORY』", strTypeName)
    End Function

    ''' <summary>
    ''' Unknown IDs return "". C02 and C03 map to the same display name, as do C12 and C13, so the
    ''' returned name cannot tell those pairs apart.
    ''' </summary>
    Public Shared Function GetPatStoryAppTypeName(ByVal strAppID As String) As String
        Dim strTypeName As String = ""
        Select Case strAppID
            Case APP_ID_APPC
                strTypeName = APP_NAME_APPC
            Case APP_ID_APP_CN
                strTypeName = APP_NAME_APP_CN
            Case APP_ID_CHK_CS
                strTypeName = APP_NAME_CHK_CS
            Case APP_ID_CHK_CGS
                strTypeName = APP_NAME_CHK_CGS
            Case APP_ID_APPCCHK_CS
                strTypeName = APP_NAME_APPCCHK_CS
            Case APP_ID_APPCCHK_CGS
                strTypeName = APP_NAME_APPCCHK_CGS
        End Select

        Return strTypeName

    End Function

    Public Const PRINT_MARGIN_INCH_BY_15MM As Integer = 59

    Public Shared m_strFontName As String = ""
    Public Shared m_sglFonSize As Single = 10.0F

    ''' <summary>
    ''' Nothing means not yet looked up. "" means looked up and not found, so a failed search is not
    ''' repeated on every access.
    ''' </summary>
    Private Shared m_strGSExePath As String = Nothing
    Public Shared ReadOnly Property GSExePath() As String
        Get
            If m_strGSExePath Is Nothing Then m_strGSExePath = GetGsPath()
            Return m_strGSExePath
        End Get
    End Property

    ''' <summary>
    ''' True only when GetGsPath found an executable file that exists on disk.
    ''' </summary>
    Public Shared Function IsAvailableGS() As Boolean
        Return GSExePath <> ""
    End Function 'IsAvailableGS

    ''' <summary>
    ''' Writes the request ParaInfo to a temporary XML file and runs the manager exe from the base
    ''' path with that quoted XML path as its argument. It then blocks until the process exits. Exit
    ''' code 0 builds a UserInfo from the result file whose path was passed in ResultPath. Any other
    ''' exit code returns Nothing.
    ''' </summary>
    Public Shared Function AuthProduct(ByVal typ As REQ_TYPE, Optional ByVal frmOwner As Form = Nothing) As UserInfo

        Dim info As ApplicationServices.AssemblyInfo = My.Application.Info
        Dim usr As UserInfo = Nothing
        Dim strOutInfo As String
        Dim inf As ParaInfo = New ParaInfo()
        inf.ReqType = typ
        inf.Language = LANG_TYPE.CN
        inf.Series = info.AssemblyName

        If frmOwner IsNot Nothing Then
            ' Passing the owner form's handle lets the manager parent its window to the caller's
            ' form.
            inf.OwnerHandle = frmOwner.Handle
        End If

        ' The result file's path must be known before SaveXml, because it is written into the
        ' request itself.
        Using objTF As TempFile = New TempFile("", False)
            strOutInfo = objTF.FileName
            inf.ResultPath = strOutInfo
            Using tf As TempFile = New TempFile("", False)
                Dim xml As String = tf.FileName
                inf.SaveXml(xml)
                Dim exe As String = System.IO.Path.Combine(GetBasePath, ADDIN_MNG_EXE)
                Dim sti As ProcessStartInfo = New ProcessStartInfo(exe)
                sti.Arguments = String.Format(""""c & "{0}" & """"c, xml)
                Dim wst As ProcessWindowStyle = Diagnostics.ProcessWindowStyle.Hidden
                If typ = REQ_TYPE.Regist Then
                    wst = Diagnostics.ProcessWindowStyle.Normal
                End If
                wst = Diagnostics.ProcessWindowStyle.Normal
                sti.WindowStyle = wst
                Dim prc As Process = Process.Start(sti)
                ' Blocks the calling thread, and so the Word UI, until the manager process closes.
                prc.WaitForExit()
                Dim ret As Integer = prc.ExitCode
                If ret = 0 Then
                    usr = New UserInfo(strOutInfo)
                End If
            End Using
        End Using

        Return usr

    End Function

    ''' <summary>文書全体をHtml形式でファイルに保存する。</summary>
    ''' <param name="oWin">対象の文書のWindowオブジェクト</param>
    ''' <param name="strDocFile">保存するHTMLファイル名</param>
    ''' <param name="strSaveHtml">HTMLファイル保存フォルダ名</param>
    ''' <remarks></remarks>
    Public Shared Sub SaveDocToHtml( _
                                    ByVal oWin As Window, _
                                    ByVal strDocFile As String, ByVal strSaveHtml As String)
        'wordオブジェクト
        Dim oApp As Word.Application = oWin.Application
        'アラートを表示しないように設定
        Dim wlAlt As WdAlertLevel = oApp.DisplayAlerts
        ' The previous alert level is saved and restored in Finally, even if opening, inserting or
        ' saving throws.
        oApp.DisplayAlerts = WdAlertLevel.wdAlertsNone

        Try
            Using tf As TempFolder = New TempFolder
                Dim strDocName As String
                ' The source is copied into the temporary folder under a name built from the
                ' folder ID. That copy is then inserted into a new blank document, so the file at
                ' strDocFile is never opened itself.
                strDocName = tf.CopyFile(strDocFile, tf.ID & IO.Path.GetExtension(strDocFile))
                'オープン
                Dim oDoc As Document = _
                    oApp.Documents.Add()

                Dim oWin2 As Window = oDoc.ActiveWindow
                Dim oSel As Selection = oWin2.Selection
                '文書を挿入
                oSel.InsertFile(strDocName)

                Dim oRng As Word.Range = oDoc.Content
                Dim fnt As Word.Font = oRng.Font
                ' Setting Position to 0 removes raised or lowered character offsets across the
                ' whole content before the HTML is written.
                fnt.Position = 0

                Dim d2 As Document = oDoc
                'HTMLで保存
                d2.SaveAs(strSaveHtml, WdSaveFormat.wdFormatHTML)

                Dim aView As Word.View
                Dim aPane As Pane
                Dim vMain As Word.View
                aView = oWin2.View
                aPane = oWin2.ActivePane
                vMain = aPane.View

                ' After saving, the view switches to print layout. When the window is not split,
                ' the active pane's view is changed; otherwise the window's view is. The document
                ' then closes without saving, since the HTML has already been written.
                If aView.SplitSpecial = WdSpecialPane.wdPaneNone Then
                    vMain.Type = WdViewType.wdPrintView
                Else
                    aView.Type = WdViewType.wdPrintView
                End If

                'ドキュメントを閉じる
                Dim myDoc As Document = oDoc
                myDoc.Close(WdSaveOptions.wdDoNotSaveChanges)
            End Using
        Finally
            'アラートを表示するように設定
            oApp.DisplayAlerts = wlAlt
        End Try
    End Sub

    ''' <summary>
    ''' Maps a section ID to its Chinese section title. Unknown IDs return "".
    ''' </summary>
    Public Shared Function GetDocName(ByVal strDocID As String) As String
        Dim strDN As String = ""
        Select Case strDocID
            Case "SPECIFICATION"
                strDN = "说明书"
            Case "CLAIM"
                strDN = "权利要求书"
            Case "SUMMARY"
                strDN = "说明书摘要"
            Case "SUMMARYFIG"
                strDN = "摘要附图"
            Case "FIGURE"
                strDN = "说明书附图"
        End Select
        Return strDN
    End Function

    ''' <summary>
    ''' Row ID 0 ("自动调整") comes first, then one row per ratio, giving IDs 0, 25, 50, 75, 100, 150,
    ''' 200 and 400. An intID not in the list, such as 30, leaves SelectedIndex at -1, so the first
    ''' row is selected. The default of -1 leaves the selection untouched.
    ''' </summary>
    Public Shared Sub SetImageZoomCombo(ByVal cbo As ComboBox, Optional ByVal intID As Integer = -1)

        Dim dt As DataTable = New DataTable
        Dim idx As Integer
        Dim rto As Integer
        dt.Columns.Add("ID", GetType(Integer))
        dt.Columns.Add("TEXT", GetType(String))
        With dt.Rows
            .Add(New Object() {0, "自动调整"})
            Dim lst As List(Of Integer) = GetFigureZoomRatioList()
            For idx = 0 To lst.Count - 1
                rto = lst(idx)
                .Add(New Object() {rto, (rto).ToString + "%"})
            Next
        End With
        dt.AcceptChanges()

        cbo.DataSource = dt
        cbo.ValueMember = "ID"
        cbo.DisplayMember = "TEXT"

        If intID >= 0 Then
            cbo.SelectedValue = intID
            ' Setting SelectedValue to an absent value gives no selection, hence this fallback.
            If cbo.SelectedIndex < 0 Then
                cbo.SelectedIndex = 0
            End If
        End If

    End Sub

    ''' <summary>
    ''' The parent must be an ExToolStripMenuItem (items go into DropDownItems) or a
    ''' ContextMenuStrip; any other type adds nothing. The automatic item (Value 0) and a separator
    ''' come first, then one item per ratio. Every item gets the same handler, which tells them
    ''' apart by the sender's Value.
    ''' </summary>
    Public Shared Sub SetImageZoomMenu(ByVal objParent As Object, _
                                     ByVal evh As System.EventHandler)

        Dim mhd As ExToolStripMenuItem = Nothing
        Dim mcon As ContextMenuStrip = Nothing
        Dim idx As Integer
        Dim rto As Integer
        Dim lst As List(Of Integer) = GetFigureZoomRatioList()

        If TypeOf (objParent) Is ExToolStripMenuItem Then
            mhd = CType(objParent, ExToolStripMenuItem)
        ElseIf TypeOf (objParent) Is ContextMenuStrip Then
            mcon = CType(objParent, ContextMenuStrip)
        Else
            Return
        End If

        Dim strText As String
        Dim mhdRto As ExToolStripMenuItem

        mhdRto = New ExToolStripMenuItem
        mhdRto.Text = "自动调整"
        mhdRto.Value = 0
        If evh IsNot Nothing Then
            AddHandler mhdRto.Click, evh
        End If

        If mhd Is Nothing Then
            mcon.Items.Add(mhdRto)
            mcon.Items.Add(New ToolStripSeparator)
        Else
            mhd.DropDownItems.Add(mhdRto)
            mhd.DropDownItems.Add(New ToolStripSeparator)
        End If

        For idx = 0 To lst.Count - 1
            rto = lst(idx)
            strText = rto.ToString + "%"
            mhdRto = New ExToolStripMenuItem
            mhdRto.Text = strText
            mhdRto.Value = rto
            If evh IsNot Nothing Then
                AddHandler mhdRto.Click, evh
            End If
            If mhd Is Nothing Then
                mcon.Items.Add(mhdRto)
            Else
                mhd.DropDownItems.Add(mhdRto)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Checks the item whose Value equals intRatio and unchecks the rest, so 0 checks the automatic
    ''' item. The exact type test skips separators, but it would also skip subclasses of
    ''' ExToolStripMenuItem.
    ''' </summary>
    Public Shared Sub SetImageZoomMenuChecked(ByVal objParent As Object, _
                                            ByVal intRatio As Integer)

        Dim mhdRto As ExToolStripMenuItem
        Dim itms As ToolStripItemCollection
        If TypeOf (objParent) Is ExToolStripMenuItem Then
            itms = CType(objParent, ExToolStripMenuItem).DropDownItems
        ElseIf TypeOf (objParent) Is ContextMenuStrip Then
            itms = CType(objParent, ContextMenuStrip).Items
        Else
            Return
        End If

        Dim itm As Object
        For Each itm In itms
            If itm.GetType() Is GetType(ExToolStripMenuItem) Then
                mhdRto = CType(itm, ExToolStripMenuItem)
                If intRatio = mhdRto.Value Then
                    mhdRto.Checked = True
                Else
                    mhdRto.Checked = False
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Walks each version subkey and takes its GS_DLL path. Entries whose GS_LIB contains "kanji"
    ''' (case-insensitive) go to one slot and the rest to the other. A later subkey overwrites an
    ''' earlier one in the same slot. The kanji entry is preferred, and the exe is expected next to
    ''' the DLL; otherwise "" is returned.
    ''' </summary>
    Private Shared Function GetGsPath() As String

        Dim strKanjiDllPath As String = ""
        Dim strHosokuDllPath As String = ""
        Dim strDllPath As String
        Dim strGsLib As String
        Dim strGsExePath As String = ""

        Dim rkBase As Microsoft.Win32.RegistryKey = GetHKLM3264RegKey(GS_REG_PATH_BASE)
        If rkBase IsNot Nothing Then
            Dim rk As Microsoft.Win32.RegistryKey
            For Each strRegGSVersion As String In rkBase.GetSubKeyNames
                rk = rkBase.OpenSubKey(strRegGSVersion)
                strDllPath = _
                        String.Concat("", DirectCast(rk.GetValue(GS_DLL_KEY), String))
                If strDllPath <> "" Then
                    strGsLib = _
                           String.Concat("", DirectCast(rk.GetValue(GS_LIB_KEY), String))
                    If Regex.IsMatch( _
                        String.Concat("", strGsLib), _
                        "kanji", RegexOptions.IgnoreCase) Then
                        strKanjiDllPath = strDllPath
                    Else
                        strHosokuDllPath = strDllPath
                    End If
                End If
            Next
            If strKanjiDllPath <> "" Then
                strDllPath = strKanjiDllPath
            Else
                strDllPath = strHosokuDllPath
            End If
            If strDllPath <> "" Then
                strGsExePath = _
                    System.IO.Path.Combine( _
                        System.IO.Path.GetDirectoryName(strDllPath), _
                        GS_EXE_FILE_NAME)
                If Not IO.File.Exists(strGsExePath) Then
                    strGsExePath = ""
                End If
            End If
        End If

        Return strGsExePath

    End Function 'GetGsPath

    ''' <summary>
    ''' Tries the 32-bit registry view first, then the 64-bit view. Returns Nothing if neither
    ''' contains the key.
    ''' </summary>
    Private Shared Function GetHKLM3264RegKey(ByVal strKeyName As String) As Microsoft.Win32.RegistryKey
        Dim rk As Microsoft.Win32.RegistryKey
        rk = _
            Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry32)
        rk = rk.OpenSubKey(strKeyName)
        If rk Is Nothing Then
            rk = Microsoft.Win32.RegistryKey _
                .OpenBaseKey( _
                Microsoft.Win32.RegistryHive.LocalMachine, _
                Microsoft.Win32.RegistryView.Registry64)
            Return rk.OpenSubKey(strKeyName)
        Else
            Return rk
        End If

    End Function 'GetHKLM3264RegKey

    ''' <summary>
    ''' A new list is built on each call, so callers cannot change the shared set of ratios.
    ''' </summary>
    Private Shared Function GetFigureZoomRatioList() As List(Of Integer)
        Dim lst As List(Of Integer) = New List(Of Integer)
        lst.Add(25)
        lst.Add(50)
        lst.Add(75)
        lst.Add(100)
        lst.Add(150)
        lst.Add(200)
        lst.Add(400)
        Return lst
    End Function

    ''' <summary>自動番号、自動箇条書きをテキストに変換する</summary>
    ''' <param name="oWin">対象文書のWindowオブジェクト</param>
    Public Shared Sub ReplaceAutoParFmtToText(ByVal oWin As Window)
        ' Runs three passes over the document: unlink SEQ fields, write list numbers in as text
        ' and then strip the numbering, and turn manual line breaks after closing brackets into
        ' paragraph breaks.
        Dim doc As Document = oWin.Document
        ' Iterates backwards because Unlink removes the field from the collection, which would
        ' shift the indices of later fields.
        For intFld As Integer = doc.Fields.Count To 1 Step -1
            Dim Field As Field = doc.Fields.Item(intFld)
            Dim objRng As Word.Range = Field.Result
            If Field.Type = WdFieldType.wdFieldSequence Then
                Field.Unlink()
            End If
        Next
        '自動設定の番号をテキストに変換
        Dim strListStr As String
        ' The list string is inserted as text before numbering is removed in the next loop. Once
        ' numbering is gone, ListString no longer returns it.
        For Each para As Paragraph In doc.Paragraphs
            strListStr = TrimMultiLine(para.Range.ListFormat.ListString)
            If strListStr <> "" Then
                Dim rng = para.Range
                Dim strR = rng.Text
                Dim bln As Boolean = True
                ' A paragraph that is only a page-break character (form feed, &HC) gets no number
                ' text inserted.
                If strR.Length = 1 AndAlso AscW(strR) = &HC Then
                    bln = False
                End If
                If bln Then
                    rng.InsertBefore(strListStr)
                End If
            End If
        Next
        '自動設定の番号を解除する
        For Each para As Paragraph In doc.Paragraphs
            ' Re-reads ListString after the insertion pass, and strips numbering only from
            ' paragraphs that still have it.
            strListStr = TrimMultiLine(para.Range.ListFormat.ListString)
            If strListStr <> "" Then
                para.Range.ListFormat.RemoveNumbers()
            End If
        Next

        Dim xmlDoc = doc.Content.Text
        ' Captures a closing bracket 】, ］ or ] plus any spaces, ideographic spaces or tabs before
        ' a manual line break (\x0b). Example: "【0001】" then a line break gives the key "】".
        Dim mcol As MatchCollection = Regex.Matches("" + xmlDoc, "([】］\]][ \u3000\t]*?)\x0b")
        Dim lstS As List(Of String) = New List(Of String)
        For Each m As Match In mcol
            lstS.Add(m.Groups(1).Value)
        Next
        ' Distinct ensures each replace-all runs only once per bracket-and-spacing form.
        lstS = lstS.Distinct.ToList

        For Each str As String In lstS
            Dim sch As Find = doc.Content.Find
            sch.Forward = True
            ' In Word Find, ^l is a manual line break and ^p a paragraph mark, so the break after
            ' the bracket becomes a real paragraph end.
            sch.Text = str + "^l"
            sch.Replacement.Text = str + "^p"
            sch.Execute(Replace:=WdReplace.wdReplaceAll)
        Next
    End Sub

    ''' <summary>
    ''' Targets are specification items that pass CheckCpDefine2, every claim, and summary items
    ''' that pass CheckCpDefine3. Each target yields sign and word pairs, and every pair adds to a
    ''' DocWordData, one per sign. strSepSignName and strEachSignsSeparator are returned by
    ''' reference from the first SIGN item whose parse yields entries.
    ''' </summary>
    Public Shared Function GetSignNameData(ByVal spe As SpecificationData, _
                                           ByVal clm As ClaimData, _
                                           ByVal smr As SummaryData, _
                                           ByVal blnGetFlg As Boolean, ByVal oWin As Window, ByVal rbn As rbnCW, _
                                           Optional ByVal twlAll As TextWordList = Nothing, _
                                           Optional ByRef strSepSignName As String = "　", _
                                           Optional ByRef strEachSignsSeparator As String = vbCrLf) _
                                           As List(Of DocWordData)
        Dim lst As List(Of DocWordData) = New List(Of DocWordData)
        Dim targetItemList As List(Of clsPatStory_DocCommon_CW.PSItemData) = New List(Of clsPatStory_DocCommon_CW.PSItemData)
        ' 処理対象リストを作成
        If spe IsNot Nothing Then
            targetItemList.AddRange(spe.SpecificationItemList.FindAll(AddressOf CheckCpDefine2))
        End If
        If clm IsNot Nothing Then
            targetItemList.AddRange(clm.ClaimList)
        End If
        If smr IsNot Nothing Then
            targetItemList.AddRange(smr.SummaryList.FindAll(AddressOf CheckCpDefine3))
        End If

        ' 一番上に来る項目をつけ直し。
        Dim objT = targetItemList.Find(AddressOf CheckCpItemData3)
        If objT IsNot Nothing Then
            targetItemList.Remove(objT)
            targetItemList.Insert(0, objT)
        End If

        Dim lstSignNames As List(Of SignNameInfo) = New List(Of SignNameInfo)

        ' twlの用意
        Dim lstWord As List(Of String) = New List(Of String)()
        If twlAll IsNot Nothing Then
            lstWord.AddRange(twlAll.WordList.FindAll(AddressOf lambdaFirstIsNot))
        End If

        Dim cwi As clsPatStory_Common_CW_BL.ClaimWordsInfo = New clsPatStory_Common_CW_BL.ClaimWordsInfo(True)
        Dim lstDocC As List(Of clsPatStory_Common_CW_BL.SignWord)
        ' リスト数分処理
        For Each target In targetItemList
            Dim strDocid As String = target.DocID
            Dim strItemId As String = target.ID ' 項目名
            Dim strText As String = target.Text
            ' Whitespace between a CJK ideograph and a letter or digit becomes @, so "装置 10"
            ' becomes "装置@10".
            strText = Regex.Replace("" + strText, "(\p{IsCJKUnifiedIdeographs})\s+([A-Za-z\d])", "$1@$2")
            lstDocC = Nothing
            ' A SIGN item is parsed from its item name plus text. Each parsed pair is added twice,
            ' once as is and once with trailing whitespace trimmed, so both forms of the word get
            ' counted.
            If strItemId = "SIGN" Then
                lstDocC = New List(Of clsPatStory_Common_CW_BL.SignWord)()
                Dim objTAll As SignExplainInfo = New SignExplainInfo(String.Concat(target.ItemName, vbLf, target.Text), False)
                Dim lstSn = objTAll.GetSignNameList(True)
                If lstSn.Count > 0 Then
                    strSepSignName = objTAll.SignNameSeparator
                    strEachSignsSeparator = objTAll.EachSignsSeparator
                    ' If either detected separator is empty, both are reset to the defaults so
                    ' they stay consistent as a pair.
                    If strSepSignName = "" OrElse strEachSignsSeparator = "" Then
                        strSepSignName = "　"
                        strEachSignsSeparator = vbCrLf
                    End If
                    For Each obj In lstSn
                        lstDocC.Add(New clsPatStory_Common_CW_BL.SignWord(obj.Value, obj.Key))
                        Dim strSign2 As String = obj.Key
                        Dim strWord2 As String = Regex.Replace("" + obj.Value, "\s+$", "")
                        lstDocC.Add(New clsPatStory_Common_CW_BL.SignWord(strWord2, strSign2))
                        lstWord.Add(obj.Value)
                    Next
                End If
            Else
                ' 定義書きリストｃの作成
                lstDocC = GetSignListFromDocC(cwi, blnGetFlg, oWin, rbn, strText)
            End If

            ' 定義書きリストｃの数分（重複可）
            For Each objC In lstDocC
                Dim strW As String = objC.Word
                If strW <> "" Then
                    ' The sign is joined to a dummy word and run through ListSignData with LF and
                    ' ideographic-space separators. Each sign it produces that passes
                    ' lambdaFirstIs then adds to the results.
                    Dim da As ListSignData = New ListSignData(String.Concat(objC.Sign, "　ダミー"), vbLf, "　", False)
                    Dim objS = From o In da.List Where lambdaFirstIs(o.Sign)
                    For Each objS0 In objS
                        Dim objSn As DocWordData
                        objSn = New DocWordData(strW, objC.Count, objS0.Sign)
                        ' An entry that CompareSign finds is only incremented by this word count,
                        ' so each sign keeps a single entry across all targets.
                        Dim objDocWordData = lst.Find(AddressOf objSn.CompareSign)
                        If objDocWordData Is Nothing Then
                            lst.Add(objSn)
                        Else
                            objDocWordData.AddCount(objSn.WordCount)
                        End If
                        ' 記号名用リスト
                        AddSignName(lstSignNames, target.DocID, objS0.Sign, strW, objC.Sign)
                    Next
                End If
            Next
        Next

        Return lst
    End Function

    Public Shared Function GetSignListFromDocC(ByVal objCWInfo As clsPatStory_Common_CW_BL.ClaimWordsInfo, _
                                               ByVal blnGetFlg As Boolean, _
                                               ByVal oWin As Window, ByVal rbn As rbnCW, _
                                               Optional ByVal strText As String = "") _
                                           As List(Of clsPatStory_Common_CW_BL.SignWord)
        ' The text is passed on with the last argument fixed to Nothing. When strText is omitted,
        ' it defaults to "".
        Return GetSignListFromDocTextC(strText, objCWInfo, blnGetFlg, oWin, rbn, Nothing)
    End Function

End Class
