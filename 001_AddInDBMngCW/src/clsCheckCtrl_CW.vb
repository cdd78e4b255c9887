''' <summary>
''' Validates WinForms input controls during Validating and, when input is missing, not numeric, out
''' of range or not a date, shows a warning and returns False. Each Chk function first cleans the
''' caption with RemoveItemSymbol, then trims or reformats the control's text and writes it back
''' before testing it. Every failure goes through ShowInputErr. ShowInputErr shows the message,
''' brings each given TabPage to the front in the order passed, focuses the control and selects a
''' TextBox's text. The numeric and date checks reuse ChkTextBoxNotNull when a value is required.
''' </summary>
Public Class clsCheckCtrl_CW
    ''' <summary>
    ''' TextboxのValidating用のNullCheck関数
    ''' </summary>
    ''' <param name="txtItem">TextBoxオブジェクト</param>
    ''' <param name="strItem">エラーの場合ダイアログに表示される「項目名」</param>
    ''' <param name="atabPage">項目名が属するTabPageオブジェクトの配列</param>
    ''' <returns>入力済:True, 未入力:False</returns>
    ''' <remarks></remarks>
    Public Shared Function ChkTextBoxNotNull(ByVal txtItem As TextBox, ByVal strItem As String, ByVal ParamArray atabPage() As TabPage) As Boolean
        ' The caption is cleaned first, so the message shows "Name" rather than "Name:".
        strItem = RemoveItemSymbol(strItem)
        ' Concatenating with "" turns a Nothing Text into an empty string before Trim. The trimmed
        ' value is written back, so the box keeps it even when the check fails.
        Dim strWget As String = Trim("" & txtItem.Text)   '入力値の取得用
        txtItem.Text = strWget

        ' Whitespace-only input counts as empty here, because the value was trimmed above.
        If strWget = "" Then
            ' ShowInputErr always returns False, so this returns False after the warning.
            Return ShowInputErr(txtItem, "必需输入""{0}""。", atabPage, strItem)
        End If

        Return True

    End Function

    ''' <summary>
    ''' ComboBoxのValidating用のCheck値の列挙体
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum COMBOBOX_CHECK_DATA
        ''' <summary>
        ''' VALUE reads SelectedValue, ITEM reads SelectedItem and TEXT reads the typed Text. The
        ''' choice decides which message an empty result gets.
        ''' </summary>
        VALUE
        ITEM
        TEXT
    End Enum

    ''' <summary>
    ''' ComboBoxのValidating用のCheck関数
    ''' </summary>
    ''' <param name="cboItem">ComboBoxオブジェクト</param>
    ''' <param name="cbcData">Check項目</param>
    ''' <param name="strItem">エラーの場合ダイアログに表示される「項目名」</param>
    ''' <param name="atabPage">項目名が属するTabPageオブジェクトの配列</param>
    ''' <returns>選択済:True, 未選択:False</returns>
    ''' <remarks></remarks>
    Public Shared Function ChkComboBoxNotNull(ByVal cboItem As ComboBox, ByVal cbcData As COMBOBOX_CHECK_DATA, ByVal strItem As String, ByVal ParamArray atabPage() As TabPage) As Boolean
        Dim strValue As String = ""   'ComboBoxの選択されている項目を取得する変数
        strItem = RemoveItemSymbol(strItem)

        'ComboBoxの選択されている値を取得する
        Select Case cbcData
            Case COMBOBOX_CHECK_DATA.ITEM   '文字列
                strValue = Trim("" & cboItem.SelectedItem)
            Case COMBOBOX_CHECK_DATA.VALUE
                ' Unlike the other two cases, SelectedValue is not trimmed. A Nothing value still
                ' becomes an empty string through the concatenation.
                strValue = "" & cboItem.SelectedValue
            Case COMBOBOX_CHECK_DATA.TEXT   '文字列
                strValue = Trim("" & cboItem.Text)
        End Select

        If strValue = "" Then
            ' Free-typed text gets the "must enter" message. The two selection modes get the
            ' "please select" message instead.
            If cbcData = COMBOBOX_CHECK_DATA.TEXT Then
                Return ShowInputErr(cboItem, "必需输入""{0}""。", atabPage, strItem)
            End If
            Return ShowInputErr(cboItem, "请选择""{0}""。", atabPage, strItem)
        End If

        Return True

    End Function

    ''' <summary>
    ''' 数値TextboxのValidating用のCheck関数.
    ''' </summary>
    ''' <param name="txtItem">TextBoxオブジェクト.</param>
    ''' <param name="blnIgnoreNull">Null許可：True, Null不許可：False.</param>
    ''' <param name="decMinLimit">下限値("Null"設定は無効).</param>
    ''' <param name="decMaxLimit">上限値("Null"設定は無効).</param>
    ''' <param name="intDigits">小数点以下の桁数.</param>
    ''' <param name="blnCurrency">Currency形式.</param>
    ''' <param name="strItem">エラーの場合の項目名（日本語）.</param>
    ''' <param name="atabPage">項目名が属するTabPageオブジェクトの配列.</param>
    ''' <returns>数値に変換できる場合：True, できない場合：False.</returns>
    ''' <remarks></remarks>
    Public Shared Function ChkTextBoxNumeric(ByVal txtItem As TextBox, ByVal blnIgnoreNull As Boolean, _
                                             ByVal decMinLimit As Decimal, ByVal decMaxLimit As Decimal, ByVal intDigits As Integer, ByVal blnCurrency As Boolean, _
                                             ByVal strItem As String, ByVal ParamArray atabPage() As TabPage) As Boolean
        Dim strWget As String = ""    '入力値の取得用
        Dim decRound As Decimal       '四捨五入後の値を格納する変数
        Dim varCheck As Object        '数字チェック（オーバーフロー）で仮変数として使用する変数
        Dim ex As OverflowException   'オーバーフローチェックで仮変数として使用する例外
        Dim strFmt As String          'Format仮変数
        Try
            strItem = RemoveItemSymbol(strItem)
            strWget = Trim("" & txtItem.Text) '入力値を取得
            txtItem.Text = strWget

            'NULL値チェック
            If blnIgnoreNull Then
                If strWget = "" Then Return True
            Else
                ' When a value is required, an empty box is reported by ChkTextBoxNotNull with its
                ' own message, and the numeric message never follows it.
                If ChkTextBoxNotNull(txtItem, strItem, atabPage) = False Then Return False
            End If

            '選択された値が数値かチェック
            If IsNumeric(strWget) Then
                '数字チェック（オーバーフロー）
                varCheck = CDbl(strWget) - 0
                ' The limits are inclusive. With decMinLimit 0 and decMaxLimit 100, the inputs 0
                ' and 100 pass, while -1 and 101 are rejected and the breached limit appears as
                ' {1} in the message.
                If varCheck < decMinLimit Then
                    Return ShowInputErr(txtItem, "输入""{0}""时，按照{1}以上的数值输入。", atabPage, strItem, CStr(decMinLimit))
                ElseIf varCheck > decMaxLimit Then
                    Return ShowInputErr(txtItem, "输入""{0}""时，按照{1}以下的数值输入。", atabPage, strItem, CStr(decMaxLimit))
                Else
                    '四捨五入
                    decRound = clsUtil_CW.Round(CDec(varCheck), intDigits)

                    'フォーマットを設定する。
                    If blnCurrency = True Then
                        strFmt = "#,##0"
                    Else
                        strFmt = "0"
                    End If
                    ' The format is built from two choices. Currency with intDigits 2 gives
                    ' "#,##0.00", so 1234.5 shows as 1,234.50. Non-currency with intDigits 0 gives
                    ' "0".
                    If intDigits > 0 Then
                        strFmt = strFmt & "." & New String("0"c, intDigits)
                    End If
                    ' The text is formatted from decRound, the value rounded by clsUtil_CW.Round
                    ' to intDigits places, not from the raw input.
                    strWget = Format(decRound, strFmt)

                    '表示を戻す
                    txtItem.Text = strWget

                    ' True is returned only after the reformatted text has replaced the user's
                    ' input.
                    Return True
                End If
            Else
                ' Anything IsNumeric rejects, such as "abc", ends here.
                Return ShowInputErr(txtItem, "输入""{0}""时，按照数值输入。", atabPage, strItem)
            End If
        Catch ex
            ' Only OverflowException is caught, raised by the numeric conversions inside the Try.
            ' Any other exception reaches the caller.
            Return ShowInputErr(txtItem, """{0}""已溢出。", atabPage, strItem)
        End Try

    End Function

    ''' <summary>
    ''' ちゃんとした日付であることをチェック.
    ''' </summary>
    ''' <param name="txtItem">TextBoxオブジェクト.</param>
    ''' <param name="strFmt">表示Format.</param>
    ''' <param name="blnIgnoreNull">Null許可.</param>
    ''' <param name="strItem">エラーの場合の項目名（日本語）.</param>
    ''' <param name="atabPage">項目名が属するTabPageオブジェクトの配列.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ChkTextBoxDate(ByVal txtItem As TextBox, ByVal strFmt As String, _
                                          ByVal blnIgnoreNull As Boolean, ByVal strItem As String, _
                                          ByVal ParamArray atabPage() As TabPage) As Boolean
        Dim strWget As String = ""
        strItem = RemoveItemSymbol(strItem)
        ' The raw text is normalised with strFmt and written back before the Null check, so the
        ' Null check and IsDateValue both see the formatted value.
        strWget = clsUtil_CW.GetFormatDate(txtItem.Text, strFmt, False, False)
        txtItem.Text = strWget

        'NULL値チェック
        If blnIgnoreNull Then
            If strWget = "" Then Return True
        Else
            If ChkTextBoxNotNull(txtItem, strItem, atabPage) = False Then Return False
        End If

        ' Validity is decided by clsUtil_CW.IsDateValue on the formatted text, not on what the
        ' user typed.
        If clsUtil_CW.IsDateValue(strWget) Then Return True
        Return ShowInputErr(txtItem, """{0}""被识别为一个日期。", atabPage, strItem)

    End Function

    ''' <summary>
    ''' 入力エラー表示用処理
    ''' </summary>
    ''' <param name="ctrItem">焦点</param>
    ''' <param name="strMsg">メッセージのFormat</param>
    ''' <param name="atabPage">TabPage配列</param>
    ''' <param name="args">項目名.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function ShowInputErr(ByVal ctrItem As Control, ByVal strMsg As String, ByVal atabPage() As TabPage, ByVal ParamArray args() As String) As Boolean
        ' The args fill the {0} and {1} placeholders of strMsg. The dialog is owned by the
        ' control's form.
        clsPatStory_Msg_CW.ShowMsg(ctrItem.FindForm, clsPatStory_Msg_CW.MSG_TYPE.WAR, "输入错误", strMsg, args)
        ' An empty atabPage array skips tab switching. Each page's Parent is cast to TabControl,
        ' so every page passed must sit directly inside a TabControl.
        For i As Integer = 0 To atabPage.Length - 1
            CType(atabPage(i).Parent, TabControl).SelectedTab = atabPage(i)
        Next
        ctrItem.Focus()
        ' This is an exact type comparison, so a control of a class derived from TextBox is
        ' focused but not given SelectAll.
        If ctrItem.GetType Is GetType(TextBox) Then
            CType(ctrItem, TextBox).SelectAll()
        End If
        ' Always False, so callers can return this call's result directly.
        Return False
    End Function

    ''' <summary>
    ''' 文字列の後ろに記号を削除する.
    ''' </summary>
    ''' <param name="strItem">項目名.</param>
    ''' <returns>記号削除した項目名.</returns>
    ''' <remarks></remarks>
    Public Shared Function RemoveItemSymbol(ByVal strItem As String) As String 'コロンやスペース等を削除する
        ' Line breaks are removed anywhere in the string first. Then one trailing ASCII or
        ' full-width colon, plus any whitespace after it, is dropped. For example, "Item\r\nName：
        ' " becomes "ItemName", but "Name :" keeps its space and becomes "Name ".
        Dim strReturn As String = System.Text.RegularExpressions.Regex.Replace("" & strItem, "[\r\n]", "")
        Return System.Text.RegularExpressions.Regex.Replace("" & strReturn, "[:：]\s*$", "")
    End Function

End Class
