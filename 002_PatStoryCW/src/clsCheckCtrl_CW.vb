''' <summary>
''' Validates WinForms input controls and reports problems in one uniform way. Each Chk function
''' first normalizes the control's text in place, by trimming or by date formatting. It returns True
''' when the value passes and otherwise calls ShowInputErr. ShowInputErr shows a warning, brings the
''' given tab pages forward, focuses the control and returns False. Item names first pass through
''' RemoveItemSymbol, so labels ending in a colon read cleanly inside the quoted message.
''' </summary>
Public Class clsCheckCtrl_CW

    Public Enum COMBOBOX_CHECK_DATA
        VALUE
        ITEM
        TEXT
    End Enum

    '//*******************************************************************
    '// 機能   ：テキストボックスの未入力チェック
    '//-------------------------------------------------------------------
    '// 返り値  ：True      - OK、False - NG
    '//-------------------------------------------------------------------
    '// 機能説明 ：テキストボックスが未入力の場合にメッセージを表示する
    '//-------------------------------------------------------------------
    '// 引数     ：txtItem    - テキストボックス
    '//         ：strItem    - 項目名
    '//         ：atabPage   - タブページ
    '//-------------------------------------------------------------------
    '// 備考     ：
    '//*******************************************************************
    Public Shared Function ChkTextBoxNotNull(ByVal txtItem As TextBox, ByVal strItem As String,
                                             ParamArray atabPage() As TabPage) As Boolean

        Dim txt As String

        strItem = RemoveItemSymbol(strItem)

        '//  空白を除去
        txt = Trim("" & txtItem.Text)
        ' The trimmed text is written back even when the check passes, so callers see the trimmed
        ' value afterwards.
        txtItem.Text = txt
        '//  未入力チェック
        If txt = "" Then

            ' ShowInputErr always returns False, so returning its result both reports the problem
            ' and fails the check.
            Return ShowInputErr(txtItem, "必需输入""{0}""。", atabPage, strItem)

        End If

        '//  正常は返す
        Return True

    End Function

    '//*******************************************************************
    '// 機能   ：コンボボックスの未入力チェック
    '//-------------------------------------------------------------------
    '// 返り値  ：True      - OK、False - NG
    '//-------------------------------------------------------------------
    '// 機能説明 ：コンボボックスが未選択の場合にメッセージを表示する
    '//-------------------------------------------------------------------
    '// 引数     ：cboItem    - コンボボックス
    '//         ：strItem    - 項目名
    '//         ：atabPage   - タブページ
    '//-------------------------------------------------------------------
    '// 備考     ：
    '//*******************************************************************
    Public Shared Function ChkComboBoxNotNull(ByVal cboItem As ComboBox, ByVal cbcData As COMBOBOX_CHECK_DATA, ByVal strItem As String,
                                              ParamArray atabPage() As TabPage) As Boolean

        Dim strTgt As String

        strTgt = ""
        strItem = RemoveItemSymbol(strItem)

        ' cbcData chooses what counts as the entry: the selected item, the selected value or the
        ' typed text. A Nothing selection becomes an empty string through the "" prefix. Only
        ' VALUE is not trimmed, so a value made of spaces passes.
        Select Case cbcData

            Case COMBOBOX_CHECK_DATA.ITEM
                strTgt = Trim("" & cboItem.SelectedItem)

                Exit Select
            Case COMBOBOX_CHECK_DATA.VALUE
                strTgt = "" & cboItem.SelectedValue

                Exit Select
            Case COMBOBOX_CHECK_DATA.TEXT
                strTgt = Trim("" & cboItem.Text)
                Exit Select
        End Select

        If strTgt = "" Then
            ' Typed text gets the enter message, while an empty selected item or value gets the
            ' select message.
            If cbcData = COMBOBOX_CHECK_DATA.TEXT Then
                Return ShowInputErr(cboItem, "必需输入""{0}""。", atabPage, strItem)

            Else
                Return ShowInputErr(cboItem, "请选择""{0}""。", atabPage, strItem)

            End If
        End If

        Return True

    End Function

    '//*******************************************************************
    '// 機能   ：テキストボックスの数値チェック
    '//-------------------------------------------------------------------
    '// 返り値  ：True      - OK、False - NG
    '//-------------------------------------------------------------------
    '// 機能説明 ：テキストボックスに数値以外、あるいは範囲を超えた数値
    '//         ：が入力されている場合にメッセージを表示する
    '//-------------------------------------------------------------------
    '// 引数     ：txtItem    - テキストボックス
    '//         ：strItem    - 項目名
    '//         ：atabPage   - タブページ
    '//-------------------------------------------------------------------
    '// 備考     ：
    '//*******************************************************************
    Public Shared Function ChkTextBoxNumeric(ByVal txtItem As TextBox,
                                             ByVal blnIgnoreNull As Boolean,
                                             ByVal decMinLimit As Decimal,
                                             ByVal decMaxLimit As Decimal,
                                             ByVal intDigits As Integer,
                                             ByVal blnCurrency As Boolean,
                                             ByVal strItem As String,
                                             ParamArray atabPage() As TabPage) As Boolean

        Dim strTxt As String
        Dim decVal As Decimal
        Dim objtemp As Object

        strTxt = ""

        Try

            strItem = RemoveItemSymbol(strItem)

            '//----------------------------------------
            '//  空白を削除する
            '//----------------------------------------
            strTxt = Trim("" & txtItem.Text)
            txtItem.Text = strTxt

            '//----------------------------------------
            '//  確認フラグに応じて空の場合
            '//  トリムの結果も反映して正常終了するか、
            '//  未入力チェックを行う
            '//----------------------------------------
            If blnIgnoreNull Then
                ' With blnIgnoreNull an empty box passes without any range check. Otherwise
                ' emptiness is reported as an error by ChkTextBoxNotNull.
                If strTxt = "" Then Return True
            Else
                If Not ChkTextBoxNotNull(txtItem, strItem, atabPage) Then Return False
            End If

            '//----------------------------------------
            '//  数値以外はエラー
            '//----------------------------------------
            If IsNumeric(strTxt) Then

                '//  数値の取り出し
                objtemp = CDbl(strTxt) - 0

                '//  下限チェック
                If objtemp < decMinLimit Then
                    ' Limits are inclusive: a value equal to decMinLimit or decMaxLimit passes.
                    Return ShowInputErr(txtItem, "输入""{0}""时，按照{1}以上的数值输入。", atabPage, strItem, decMinLimit)
                End If

                '//  上限チェック
                If objtemp > decMaxLimit Then
                    Return ShowInputErr(txtItem, "输入""{0}""时，按照{1}以下的数值输入。", atabPage, strItem, decMaxLimit)
                End If

                '//  小数点除法指定があれば、小数点取得処理
                decVal = clsUtil_CW.Round(objtemp, intDigits)
                ' Rebuilds the displayed text from the rounded value. blnCurrency adds thousands
                ' grouping and intDigits fixes the decimal places, so with intDigits 2 and
                ' blnCurrency True a rounded value of 1234.5 is shown as 1,234.50.
                Dim strFormat As String
                If blnCurrency Then
                    strFormat = "#,##0"
                Else
                    strFormat = "0"
                End If
                If intDigits > 0 Then
                    strFormat += "." & New String("0"c, intDigits)
                End If
                strTxt = Format(decVal, strFormat)
                txtItem.Text = strTxt

                Return True

            Else

                Return ShowInputErr(txtItem, "输入""{0}""时，按照数值输入。", atabPage, strItem)

            End If

        Catch ex As OverflowException
            ' Only OverflowException is caught, from the conversion, comparisons or rounding, and
            ' it is reported as an overflow of the item. Any other exception reaches the caller.
            Return ShowInputErr(txtItem, """{0}""已溢出。", atabPage, strItem)
        End Try

    End Function

    '//*******************************************************************
    '// 機能   ：テキストボックスの日付チェック
    '//-------------------------------------------------------------------
    '// 返り値  ：True      - OK、False - NG
    '//-------------------------------------------------------------------
    '// 機能説明 ：テキストボックスに空ではない日付として
    '//         ：認識不能な値が設定されている場合にメッセージを表示する
    '//-------------------------------------------------------------------
    '// 引数     ：
    '//-------------------------------------------------------------------
    '// 備考     ：
    '//*******************************************************************
    Public Shared Function ChkTextBoxDate(ByVal txtItem As TextBox, ByVal strFmt As String, ByVal blnIgnoreNull As Boolean, ByVal strItem As String,
                                          ParamArray atabPage() As TabPage) As Boolean

        Dim strTxt As String

        strTxt = ""

        strItem = RemoveItemSymbol(strItem)

        '//  日付変換
        strTxt = clsUtil_CW.GetFormatDate(txtItem.Text, strFmt, False, False)
        ' The box shows the converted date text before any check, so an empty conversion result is
        ' treated as no input by the checks that follow.
        txtItem.Text = strTxt

        '//----------------------------------------
        '//  確認フラグに応じて空の場合
        '//  トリムの結果も反映して正常終了するか、
        '//  未入力チェックを行う
        '//----------------------------------------
        If blnIgnoreNull Then
            If strTxt = "" Then Return True
        Else
            ' The date test is reached only with non-empty text, which must then satisfy
            ' clsUtil_CW.IsDateValue.
            If Not ChkTextBoxNotNull(txtItem, strItem, atabPage) Then Return False
        End If

        '//  日付変換
        If clsUtil_CW.IsDateValue(strTxt) Then
            Return True
        Else
            Return ShowInputErr(txtItem, """{0}""无法被识别为日期。", atabPage, strItem)
        End If

    End Function

    '//*******************************************************************
    '// 機能   ：入力エラー時のメッセージ表示とフォーカス設定
    '//-------------------------------------------------------------------
    '// 返り値  ：
    '//-------------------------------------------------------------------
    '// 機能説明 ：
    '//-------------------------------------------------------------------
    '// 引数     ：
    '//-------------------------------------------------------------------
    '// 備考     ：
    '//*******************************************************************
    Private Shared Function ShowInputErr(ByVal ctrItem As Control, ByVal strMsg As String,
                                         ByVal atabPage() As TabPage, ParamArray args As String()) As Boolean

        ' The warning is shown against the control's form, with args filling the placeholders: {0}
        ' is the item name and {1} a limit where one is given.
        clsPatStory_Msg_CW.ShowMsg(ctrItem.FindForm(), clsPatStory_Msg_CW.MSG_TYPE.WAR, "输入错误", strMsg, args)

        ' Selects each tab page in its parent TabControl in the order given, so outer pages should
        ' come before nested ones. Every page's Parent must be a TabControl, or CType throws.
        For i = 0 To atabPage.Length - 1
            CType(atabPage(i).Parent, TabControl).SelectedTab = atabPage(i)
        Next

        ctrItem.Focus()

        ' Only an exact TextBox gets its text selected, because the type test excludes subclasses.
        ' A ComboBox is only focused.
        If ctrItem.GetType() Is GetType(TextBox) Then
            CType(ctrItem, TextBox).SelectAll()
        End If

        Return False

    End Function

    '' ' /* ************************************************************************** */
    '' ' /*    機能     : 項目名末尾の":"、"："を取り除く。                           */
    '' ' /* ************************************************************************** */
    Public Shared Function RemoveItemSymbol(ByVal strItem As String) As String
        Dim strTgt As String

        ' Removes CR and LF anywhere, then a trailing ASCII or full-width colon plus any
        ' whitespace after it. For example, "Name：" becomes "Name", and a Nothing item becomes an
        ' empty string.
        strTgt = System.Text.RegularExpressions.Regex.Replace("" + strItem, "[\r\n]", "")
        Return System.Text.RegularExpressions.Regex.Replace("" + strTgt, "[:：]\s*$", "")
    End Function

End Class
