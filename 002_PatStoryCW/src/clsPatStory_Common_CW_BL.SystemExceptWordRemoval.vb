' Passes a fixed list of terms one at a time to DelExceptWord inside the nested ClaimWordsInfo
' class, with the same two trailing arguments on every call. The list mixes three class constants
' with literal Chinese words such as direction and position words, measurement units and a few
' others.
Partial Public Class clsPatStory_Common_CW_BL

    Partial Public Class ClaimWordsInfo

#Region "系统相关删除"
        '删除无关于权利要求分析 的词汇
        Private Sub DelSystemExceptWord()
            ' CStr(3) passes the text "3", not a number, so the second parameter of DelExceptWord
            ' takes a string.
            DelExceptWord("次", CStr(3), True)
            ' CLAIM_KEY, PATENT_DOC_KEY and EXAMPLE_KEY are passed by name, so the words removed
            ' for them follow whatever those constants hold.
            DelExceptWord(CLAIM_KEY, CStr(3), True)
            DelExceptWord(PATENT_DOC_KEY, CStr(3), True)
            DelExceptWord("特征", CStr(3), True)
            ' Position words begin here; compass and side words follow further down.
            DelExceptWord("上方", CStr(3), True)
            DelExceptWord("下方", CStr(3), True)
            DelExceptWord("上部", CStr(3), True)
            DelExceptWord("下部", CStr(3), True)
            ' Measurement units and quantity words start here.
            DelExceptWord("立方厘米", CStr(3), True)
            DelExceptWord("平方米", CStr(3), True)
            DelExceptWord(EXAMPLE_KEY, CStr(3), True)
            DelExceptWord("重量", CStr(3), True)
            DelExceptWord("体积", CStr(3), True)
            DelExceptWord("东边", CStr(3), True)
            DelExceptWord("东面", CStr(3), True)
            DelExceptWord("公尺", CStr(3), True)
            DelExceptWord("公分", CStr(3), True)
            DelExceptWord("公斤", CStr(3), True)
            DelExceptWord("公升", CStr(3), True)
            DelExceptWord("后面", CStr(3), True)
            DelExceptWord("后天", CStr(3), True)
            DelExceptWord("厘米", CStr(3), True)
            DelExceptWord("南边", CStr(3), True)
            DelExceptWord("南面", CStr(3), True)
            DelExceptWord("内边", CStr(3), True)
            DelExceptWord("内面", CStr(3), True)
            DelExceptWord("前边", CStr(3), True)
            DelExceptWord("前面", CStr(3), True)
            DelExceptWord("前头", CStr(3), True)
            DelExceptWord("上边", CStr(3), True)
            DelExceptWord("上面", CStr(3), True)
            DelExceptWord("上头", CStr(3), True)
            DelExceptWord("外面", CStr(3), True)
            DelExceptWord("外头", CStr(3), True)
            DelExceptWord("西边", CStr(3), True)
            DelExceptWord("西面", CStr(3), True)
            DelExceptWord("下边", CStr(3), True)
            DelExceptWord("下面", CStr(3), True)
            DelExceptWord("下头", CStr(3), True)
            DelExceptWord("右边", CStr(3), True)
            DelExceptWord("右面", CStr(3), True)
            DelExceptWord("北面", CStr(3), True)
            DelExceptWord("左面", CStr(3), True)
            ' To cover another word, add one more call in the same form.
            DelExceptWord("乒乓", CStr(3), True)
            DelExceptWord("页", CStr(3), True)
        End Sub
#End Region
    End Class


End Class
