' Removes a fixed list of words from ClaimWordsInfo by passing each one to DelExceptWord, always
' with the arguments 3 and True. The list is mostly position words and units of measure, plus
' three key constants.
Option Strict OFF
Option Explicit ON
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms

Partial Public Class clsPatStory_Common_CW_BL

    Partial Public Class ClaimWordsInfo

        ''' <summary>
        ''' Every call has the same shape. To add a word, add one more call with 3 and True. If
        ''' those arguments change, change them on every line.
        ''' </summary>
        Private Sub DelSystemExceptWord()
            '-------手动添加，系统运行是不应该有的一类符号
            Call DelExceptWord("次", 3, True)
            ' The key constants go through the same call as the literal words, so whatever values
            ' they hold are removed.
            Call DelExceptWord(CLAIM_KEY, 3, True)
            Call DelExceptWord(PATENT_DOC_KEY, 3, True)
            Call DelExceptWord("特征", 3, True)
            Call DelExceptWord("上方", 3, True)
            Call DelExceptWord("下方", 3, True)
            Call DelExceptWord("上部", 3, True)
            Call DelExceptWord("下部", 3, True)
            Call DelExceptWord("立方厘米", 3, True)
            Call DelExceptWord("平方米", 3, True)
            Call DelExceptWord(EXAMPLE_KEY, 3, True)
            Call DelExceptWord("重量", 3, True)
            Call DelExceptWord("体积", 3, True)
            '-----------------------------

            Call DelExceptWord("东边", 3, True)
            Call DelExceptWord("东面", 3, True)
            Call DelExceptWord("公尺", 3, True)
            Call DelExceptWord("公分", 3, True)
            Call DelExceptWord("公斤", 3, True)
            Call DelExceptWord("公升", 3, True)
            Call DelExceptWord("后面", 3, True)
            Call DelExceptWord("后天", 3, True)
            Call DelExceptWord("厘米", 3, True)
            Call DelExceptWord("南边", 3, True)
            Call DelExceptWord("南面", 3, True)
            Call DelExceptWord("内边", 3, True)
            Call DelExceptWord("内面", 3, True)
            Call DelExceptWord("前边", 3, True)
            Call DelExceptWord("前面", 3, True)
            Call DelExceptWord("前头", 3, True)
            Call DelExceptWord("上边", 3, True)
            Call DelExceptWord("上面", 3, True)
            Call DelExceptWord("上头", 3, True)
            Call DelExceptWord("外面", 3, True)
            Call DelExceptWord("外头", 3, True)
            Call DelExceptWord("西边", 3, True)
            Call DelExceptWord("西面", 3, True)
            Call DelExceptWord("下边", 3, True)
            Call DelExceptWord("下面", 3, True)
            Call DelExceptWord("下头", 3, True)
            Call DelExceptWord("右边", 3, True)
            Call DelExceptWord("右面", 3, True)
            Call DelExceptWord("北面", 3, True)
            Call DelExceptWord("左面", 3, True)
            Call DelExceptWord("乒乓", 3, True)
            ' This single-character entry, like 次 at the top, uses the same arguments as the
            ' two-character words.
            Call DelExceptWord("页", 3, True)

        End Sub


    End Class

End Class
