Imports System.Text.RegularExpressions
Imports System.Web

Imports itextsharp.text

Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Word

Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Class clsPatStory_DocCommon_CW

#Region "Datas内"

    Partial Public Class DocData
        Implements IDisposable

#Region "クラス内定数"
#End Region

#Region "書類内容保存クラス"

#Region "私有関数(参照共通関数)"

        'Delete images src
        Private Function RemoveImgTag(ByVal strBody As String) As String

            'Remove image
            Dim strOutputText As String = Regex.Replace("" & strBody, "(<img(\s+[^>]*)?>)\n*", "", RegexOptions.IgnoreCase)
            ' The backreference makes the closing tag match the opening one, so only a sub or sup
            ' pair holding nothing but whitespace is dropped; pairs with text stay.
            strOutputText = Regex.Replace("" & strOutputText, "<su([bp])(\s+[^>]*)?>\s*</su\1(\s+[^>]*)?>", "", RegexOptions.IgnoreCase)

            Return strOutputText
        End Function

        'Get txt of body
        Private Function GetDocTextFromBody(ByVal strBody As String) As String

            'Remove enter code from the body
            Dim strOutputText As String = Regex.Replace("" & strBody, "[\r\n]", "")
            'Change paragraph to the enter code
            strOutputText = Regex.Replace("" & strOutputText, "<p(\s+[^>]*)?>", vbLf, RegexOptions.IgnoreCase)
            ' The opening p tag already became the line break, so the closing tag is simply
            ' dropped. Entities are decoded only after all tag rewrites, so an escaped &lt;p&gt;
            ' in the text stays literal.
            strOutputText = Regex.Replace("" & strOutputText, "</p(\s+[^>]*)?>", "", RegexOptions.IgnoreCase)
            'Change br to enter code
            strOutputText = Regex.Replace("" & strOutputText, "<br(\s+[^>]*)?/?>", vbLf, RegexOptions.IgnoreCase)
            'Delete multiple enter code
            strOutputText = clsUtil_CW.TrimMultiLine(HttpUtility.HtmlDecode(strOutputText))

            Return strOutputText
        End Function

        ' 特許用キーワードに置換
        ' 指定された文字列の特許以外のキーワードを特許のキーワードに変更する
        ' 戻り値：置換後の文字列
        ' 引数：strBody 変換元の文字列
        ' blnIsTokkyo 特許かどうか
        Private Function ReplaceTokuJitsuKeyWordSub(ByVal strBody As String, ByVal blnIsTokkyo As Boolean) As String

            ' メンバから変換テーブルを作成
            Dim lstTokujitsuKeyWord As List(Of KeyValuePair(Of String, String)) = TokujitsuKeyWordList

            ' 置換元文字列に書誌キーワードを設定
            Dim strRet As String = strBody
            '　文献　だけは置換してはいけない
            strRet = Replace(strRet, "【专利文献", "【＠％文献", 1, -1, vbBinaryCompare)


            ' キーワードから対象文字列を取得
            For Each deTarget As KeyValuePair(Of String, String) In lstTokujitsuKeyWord

                Dim strBeforeKeyWord As String = ""
                Dim strAfterKeyWord As String = ""

                ' When blnIsTokkyo is True each Key is replaced by its Value; otherwise the pair
                ' runs in reverse, Value to Key.
                If blnIsTokkyo Then

                    strBeforeKeyWord = deTarget.Key
                    strAfterKeyWord = deTarget.Value
                Else
                    strBeforeKeyWord = deTarget.Value
                    strAfterKeyWord = deTarget.Key

                End If

                ' 対象のキーワードを変換元文字列から取得
                Dim lstKeyPare As List(Of KeyValuePair(Of String, String)) =
                             GetReplTargetList(strBody, strBeforeKeyWord, strAfterKeyWord)

                ' 全て置換
                For Each deKeyWordTarget As KeyValuePair(Of String, String) In lstKeyPare

                    ' Targets come from the unchanged strBody, but each Replace works on the
                    ' accumulated strRet, so a later pair can rewrite what an earlier pair
                    ' produced and the list order matters.
                    strRet = Replace(strRet, deKeyWordTarget.Key, deKeyWordTarget.Value, , , vbBinaryCompare)

                Next

            Next

            ' 書誌キーワードを特許キーワードに戻す
            strRet = Replace(strRet, "【＠％文献", "【专利文献", 1, -1, vbBinaryCompare)

            Return strRet

        End Function
#End Region


#Region "公開関数(参照共通関数)"

        ' Wrap in paragraph tag
        Private Shared Function AddParagraphTag(ByVal strHtml As String)

            Dim strText As String
            Dim strOutputHTML As String = "<p>"

            'Remove tags
            strText = Regex.Replace("" & strHtml, "<[^>]+>", "")
            strText = clsUtil_CW.TrimMultiLine(strText)
            ' Text is tested with tags stripped, but the markup is kept: "<img src=a>" becomes
            ' "<p>&nbsp;<img src=a></p>", so the paragraph is never left without text.
            If strText = "" Then

                'Add to new line
                strOutputHTML &= "&nbsp;"
            End If
            strOutputHTML &= strHtml & "</p>"
            Return strOutputHTML

        End Function

        'SPAN Tag is deleted
        Private Function RemoveAttrTag(ByVal strBody As String) As String

            ' Opening and closing span tags go in any letter case, while the text between them
            ' stays.
            Dim strOutputText As String = Regex.Replace("" & strBody, "</?span(\s+[^>]*)?>", "", RegexOptions.IgnoreCase)

            Return strOutputText
        End Function

#End Region

#Region "内部関数"

        ''' <summary>
        ''' リソースを解放する
        ''' </summary>
        ''' <param name="lstDocImg"></param>
        ''' <remarks></remarks>
        Private Sub DisposeImage(ByVal lstDocImg As List(Of DocDataImage))

            ' 呼び出し
            If (Not lstDocImg Is Nothing) Then

                For Each docOne As DocDataImage In lstDocImg

                    ' 解放する
                    If (Not docOne Is Nothing) Then docOne.Dispose()
                Next
            End If

        End Sub

#End Region

#Region "公開インスタンス"

#End Region '公開インスタンス

#End Region '書類内容保存クラス

#Region "公開型、定数、変数、関数"

        ''' <summary>
        ''' キーワードとその位置情報を取得する構造体
        ''' </summary>
        ''' <remarks></remarks>
        Private Structure KEYWORD_POS

            Public Sub New(ByVal strID_In As String, ByVal strKeyWord_In As String, ByVal intPos_In As Integer)

                Me.ID = strID_In
                Me.KeyWord = strKeyWord_In
                Me.Pos = intPos_In
                Me.Text = ""

            End Sub
            Public ID As String
            Public KeyWord As String
            Public Pos As Integer
            Public Text As String

            ''' <summary>
            ''' KEYWORD_POS is a structure, so this changes only the variable it is called on and
            ''' returns a copy; on a list element the change is lost unless the returned value is
            ''' stored.
            ''' </summary>
            Public Function SetText(ByVal strText As String) As KEYWORD_POS
                Me.Text = strText
                Return Me
            End Function
        End Structure

#End Region '公開型、定数、変数、関数

    End Class

#End Region 'Datas内

End Class
