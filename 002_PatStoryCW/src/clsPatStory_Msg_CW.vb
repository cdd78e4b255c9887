' Holds the program's fixed dialog texts and shows them through Windows Forms message boxes. A
' caller picks a MSG_TYPE, a title constant and a message template. ShowMsg fills the template
' from its trailing arguments, maps the type to buttons, icon and default button, and shows the
' box against an owner window when one is usable. ShowErr sits on top of ShowMsg: it turns an
' exception into a dialog, picks the title by the exception's exact type, and writes only
' unrecognised exceptions to the log through clsLog_CW. Every member is Shared, so no instance and
' no order of calls is needed.
Imports System.Windows.Forms

Public Class clsPatStory_Msg_CW
    '利用する種類は全て同じメソッドで対応する
    Public Enum MSG_TYPE
        ''' <summary>
        ''' The base members take the implicit values 0 to 6 in declaration order: INF 0, QUERY 1,
        ''' QUERY_YN 2, QUERY_YNC 3, WAR 4, ERR 5 and WQUERY 6. ShowMsg's Select Case keys on these
        ''' numbers.
        ''' </summary>
        INF                         '確認なし
        QUERY                       'はい/キャンセル
        QUERY_YN                    'はい/いいえ
        QUERY_YNC                   'はい/いいえ/キャンセル
        ''' <summary>
        ''' WAR shows a single OK button with the warning icon, so it informs rather than asks.
        ''' WQUERY is the warning-icon variant that offers OK and Cancel.
        ''' </summary>
        WAR
        ''' <summary>
        ''' ERR has no Case of its own in ShowMsg and reaches Case Else, which gives the error icon
        ''' with a single OK button.
        ''' </summary>
        ERR
        WQUERY
        '以下は同じ種類の別名
        OK = INF
        Info = INF
        Information = INF
        MsgInfo = INF
        I_INFO = INF
        MSG = INF
        NONE = INF
        Q = QUERY
        MsgQuestion = QUERY
        QES_OC = QUERY
        Q_YESNO = QUERY
        Abort = WAR
        MT_UserErr = WAR
        W_ERR = WAR
        entr = WAR
        check = WAR
        Asterisk = WAR
        MsgExclamation = WAR
        ''' <summary>
        ''' ERR_MUST equals ERR, so it also ends in Case Else with the error icon.
        ''' </summary>
        ERR_MUST = ERR
    End Enum
    ''' <summary>
    ''' The letter after the prefix groups the constants into I, Q, W and E sets, each with its own
    ''' titles. A TITLE_ constant goes in the title bar and a MSG_ constant is the body template
    ''' passed to ShowMsg, as ShowErr does with TITLE_E9999 and MSG_E9999.
    ''' </summary>
    Public Const TITLE_I0000 As String = "完成"
    Public Const TITLE_I0001 As String = "结果"
    Public Const TITLE_I1001 As String = "信息"
    Public Const TITLE_I9001 As String = "通知"
    ''' <summary>
    ''' {0}, {1} and so on mark where ShowMsg's trailing arguments go. The template and those
    ''' arguments are handed to clsUtil_CW.GetStringFormat, so a caller supplies values in slot
    ''' order. MSG_I0005, for example, needs two values: the first for {0} and the second for {1}.
    ''' </summary>
    Public Const MSG_I0000 As String = "{0}已完成。"
    Public Const MSG_I0001 As String = "输出{0}。"
    Public Const MSG_I0002 As String = "已处理为{0}。"
    Public Const MSG_I0003 As String = "{0}的下载已完成。"
    Public Const MSG_I0004 As String = "{0}的读取已完成。"
    Public Const MSG_I0005 As String = "{0}件{1}已完成。"
    Public Const MSG_I0006 As String = "保存{0}"

    ''' <summary>
    ''' MSG_I0100 to MSG_I0103 contain no slot, so they need no trailing arguments.
    ''' </summary>
    Public Const MSG_I0100 As String = "处理中．．．"
    Public Const MSG_I0101 As String = "从附图中抽出符号．．．"
    Public Const MSG_I0102 As String = "请稍等。"
    Public Const MSG_I0103 As String = "从表中抽出数值．．．"

    Public Const MSG_I0200 As String = "转换文档文件．．．"
    Public Const MSG_I0201 As String = "转换旧版本的文档文件．．．"
    Public Const MSG_I0202 As String = "转变旧版本的说明书列文以及用语数据库．．．"
    Public Const MSG_I0203 As String = "转换图像．．．"
    Public Const MSG_I0204 As String = "添加新的图像．．．"

    Public Const MSG_I0301 As String = "正在查询{0}．．．"
    Public Const MSG_I0302 As String = "下载{0}．．．"
    Public Const MSG_I0303 As String = "创建对比文件的链接．．．"
    Public Const MSG_I0304 As String = "创建现有技术文献的链接．．．"
    Public Const MSG_I0305 As String = "读取文件{0}．．．"

    Public Const MSG_I1000 As String = "输出文档．．．"
    Public Const MSG_I1001 As String = "更新预览．．．"
    Public Const MSG_I1002 As String = "读取附图．．．"
    Public Const MSG_I1003 As String = "读取图像．．．"
    Public Const MSG_I1100 As String = "下载了{0}。"
    ''' <summary>
    ''' vbCrLf splits the text into separate lines in the message box. Here {0} fills the second
    ''' line and {1} the third.
    ''' </summary>
    Public Const MSG_I1101 As String = "已改变被链接的引用文献。" & vbCrLf & "变更前：{0}" & vbCrLf & "变更后：{1}"
    Public Const MSG_I2000 As String = "无警告信息。"
    Public Const MSG_I2001 As String = "有警告信息。请检查以下内容。"
    Public Const MSG_I2002 As String = "因有警告消息，请确认。"
    Public Const MSG_I2003 As String = "※注意" & vbCrLf & "申请时请确认"
    Public Const MSG_I2004 As String = "※警告消息中不包括一次性检查结果。"
    Public Const MSG_I2005 As String = "※警告消息中不包括读取文件时的书目事项检查结果。"
    Public Const MSG_I2006 As String = "※警告消息中不包括读取文件时的书目事项检查结果和一次性检查结果。"
    Public Const MSG_I2007 As String = "※警告消息中包括一次性检查结果。"
    Public Const MSG_I2008 As String = "※只显示读取文件的警告消息（包括书目事项检查结果）。"
    Public Const MSG_I2500 As String = "{0}件的转换已完成。"

    Public Const MSG_I3000 As String = "正在检查读取数据．．．"
    Public Const MSG_I3001 As String = "正在制作读取数据的一览．．．"
    Public Const MSG_I3002 As String = "正在追加读取数据．．．"
    ''' <summary>
    ''' Every piece joined with &amp; is itself constant, so the whole multi-line notice is still a
    ''' compile-time Const.
    ''' </summary>
    Public Const MSG_I3500 As String = "本申请的读取已完成。" & vbCrLf & "※已读取的本申请的书写格式与申请时的书写格式不一致时" & vbCrLf & "  有可能不显示修正后的申请内容。" & vbCrLf & "  例）读取完公开公报的文本内容时，等等"

    Public Const MSG_I8000 As String = "确认最新版本软件．．．"
    Public Const MSG_I8001 As String = "下载最新版本软件．．．"
    Public Const MSG_I8002 As String = "不存在可利用的最新版本软件。"
    Public Const MSG_I8003 As String = "正在验证已下载的最新版本软件．．．"
    Public Const MSG_I8004 As String = "已完成最新版本软件的下载。"
    Public Const MSG_I8005 As String = "无法下载最新版本软件。"

    Public Const MSG_I9001 As String = "{0}天以后才能利用。" & vbCrLf & "若继续使用，请联系我们。" & vbCrLf & "Example Soft株式会社" & vbCrLf & "电子邮件：trial@trial.example"
    Public Const TITLE_Q0000 As String = "确认"
    Public Const TITLE_Q9001 As String = "结束"

    Public Const MSG_Q0000 As String = "是否将内容保存到{0}？"
    Public Const MSG_Q0001 As String = "内容已变更。" & vbCrLf & "是否保存？"
    Public Const MSG_Q0002 As String = "已被指定的文件夹中存在要制作的文件。" & vbCrLf & "是否要覆盖？"
    Public Const MSG_Q0003 As String = "{0}しますか？"
    Public Const MSG_Q0004 As String = "删除选择行的内容。" & vbCrLf & "（如果被删除就无法恢复）" & vbCrLf & "是否可以？"
    Public Const MSG_Q0005 As String = "删除{0}。" & vbCrLf & "（被删除就无法恢复）。" & vbCrLf & "是否可以？"
    ''' <summary>
    ''' A doubled quote inside a Visual Basic string literal yields one quote character, so the slot
    ''' value appears wrapped in quotes in the dialog.
    ''' </summary>
    Public Const MSG_Q0006 As String = "是否删除""{0}""？"
    Public Const MSG_Q0007 As String = "是否删除这些{0}个文件？"
    Public Const MSG_Q0008 As String = "是否保存正在编辑的内容？"
    Public Const MSG_Q0009 As String = "是否删除{0}？"
    Public Const MSG_Q0010 As String = "清除{0}。" & vbCrLf & "是否可以？"
    Public Const MSG_Q0011 As String = "是否读取附图，表格，数学公式，图像？"
    Public Const MSG_Q0012 As String = "编辑中的所有文件将被删除。" & vbCrLf & "（读入对象以外的文档数据也被删除。）" & vbCrLf & "是否可以？"
    Public Const MSG_Q0013 As String = "编辑中的所选文件将被顶替。" & vbCrLf & "是否可以？"

    ''' <summary>
    ''' MSG_Q0050 takes two values: {0} is placed before the quoted {1}.
    ''' </summary>
    Public Const MSG_Q0050 As String = "是否打开{0}""{1}""？"
    Public Const MSG_Q0100 As String = "文档文件的说明书中包括段落号。" & vbCrLf & "段落号是否读取到正文中？"
    Public Const MSG_Q0101 As String = "是否检查文档文件中的基本项目？"
    Public Const MSG_Q0200 As String = "是否覆盖已输入的内容？" & vbCrLf & "选择""否""时，输入内容的后面追加抽取结果。"
    Public Const MSG_Q0300 As String = "下载以下文献，在选择位置上设定此文献的链接。" & vbCrLf & "是否可以？" & vbCrLf & "  {0}"
    Public Const MSG_Q0301 As String = "是否也下载{0}？"
    Public Const MSG_Q0302 As String = "读取以下文献，在选择位置上设定此文献的链接。" & vbCrLf & "是否可以？" & vbCrLf & "  {0}"
    Public Const MSG_Q0400 As String = "是否要覆盖{0}？"
    ''' <summary>
    ''' Three slots: {0} and {1} give the entry already registered and {2} the proposed new name.
    ''' The caller must pass all three in that order.
    ''' </summary>
    Public Const MSG_Q0500 As String = "符号""{0}""中已登录名称""{1}""。" & vbCrLf & "是否变更为新的名称 ""{2}""？"
    ''' <summary>
    ''' {0} appears twice in this template, so one argument fills both places.
    ''' </summary>
    Public Const MSG_Q0501 As String = "该附图上符号「{0}」表示为名称「{1}」" & vbCrLf & "是否替换为新的符号标签""{0} {2}""？"
    Public Const MSG_Q0600 As String = "是否自动抽取附图中的符号？"
    Public Const MSG_Q0601 As String = "存在未抽取符号的附图。" & vbCrLf & "是否自动抽取附图中的符号？"
    Public Const MSG_Q0602 As String = "存在未抽取符号的附图。" & vbCrLf & "是否自动抽取附图中的符号？"
    Public Const MSG_Q0700 As String = "暂停处理。" & vbCrLf & "是否可以？"
    Public Const MSG_Q8000 As String = "有最新版本软件。是否下载？" & vbCrLf & "※下载状态显示在状态栏上。" & vbCrLf & "下次启动时，进行安装。"
    Public Const MSG_Q8001 As String = "已下载完最新版本软件。" & vbCrLf & "是否安装？"
    Public Const MSG_Q8002 As String = "下载完成最新版本软件。" & vbCrLf & "是否终止？"
    Public Const MSG_Q9001 As String = "退出该工具" & vbCrLf & "是否可以？"

    ''' <summary>
    ''' TITLE_W0000 is also the title ShowErr uses when it receives a locked-database exception.
    ''' </summary>
    Public Const TITLE_W0000 As String = "正在使用数据库" '警告タイトル0000
    Public Const TITLE_W0001 As String = "输入错误" '警告タイトル0001
    Public Const TITLE_W0002 As String = "转换错误" '警告タイトル0002
    Public Const TITLE_W0003 As String = "数量超过上限" '警告タイトル0003
    Public Const TITLE_W0050 As String = "未注册" '警告タイトル0050
    Public Const TITLE_W0080 As String = "无检测数据" '警告タイトル0080
    Public Const TITLE_W0100 As String = "无对象文件" '警告タイトル0100
    Public Const TITLE_W0200 As String = "输入内容有变化" '警告タイトル0200
    Public Const TITLE_W1000 As String = "中断" '警告タイトル1000
    Public Const TITLE_W2000 As String = "数据库未注册" '警告タイトル2000
    Public Const TITLE_W8000 As String = "确认" '警告タイトル8000
    Public Const TITLE_W9001 As String = "试用期限结束" '警告タイトル9001
    Public Const TITLE_W9003 As String = "利用期限结束" '警告タイトル9003

    Public Const MSG_W0000 As String = "数据库正在使用中。" '警告メッセージ0000
    ''' <summary>
    ''' Most warning templates take a field name as {0}. MSG_W0003 and MSG_W0004 add the bound as
    ''' {1}, so a caller passes two values, for example the field name and then 5.
    ''' </summary>
    Public Const MSG_W0001 As String = "必需输入""{0}""。" '警告メッセージ0001
    Public Const MSG_W0002 As String = "输入""{0}""时，按照数值输入。" '警告メッセージ0002
    Public Const MSG_W0003 As String = "输入""{0}""时，按照{1}以上的数值输入。" '警告メッセージ0003
    Public Const MSG_W0004 As String = "输入""{0}""时，按照{1}以下的数值输入。" '警告メッセージ0004
    Public Const MSG_W0005 As String = """{0}""已溢出。" '警告メッセージ0005
    Public Const MSG_W0006 As String = "请选择""{0}""。" '警告メッセージ0006
    Public Const MSG_W0007 As String = """{0}""被识别为一个日期。" '警告メッセージ0007
    Public Const MSG_W0008 As String = "请输入任意的""{0}""。" '警告メッセージ0008
    Public Const MSG_W0009 As String = "请选择任意的""{0}""。" '警告メッセージ0009
    Public Const MSG_W0010 As String = """{0}""至少包括英文字母和数字。" '警告メッセージ0010
    Public Const MSG_W0011 As String = "有未输入「{0}」的行。" '警告メッセージ0011
    Public Const MSG_W0012 As String = "输入「{0}」时，在{1}文字以内输入。" '警告メッセージ0012
    Public Const MSG_W0013 As String = "请选择对应""{0}""的""{1}""。" '警告メッセージ0013
    Public Const MSG_W0014 As String = "输入「{0}」时，请输入数字、字母（大写）或者连字号（-）。" '警告メッセージ0014
    Public Const MSG_W0015 As String = "输入「{0}」时，请输入片假名。" '警告メッセージ0015
    Public Const MSG_W0016 As String = "输入""{0}""时，请输入""{1}""。" '警告メッセージ0016
    Public Const MSG_W0017 As String = "选择""{0}""时，请选择""{1}""。" '警告メッセージ0017
    Public Const MSG_W0018 As String = """{0}""中选择""{1}""时，请输入""{2}""。" '警告メッセージ0018
    Public Const MSG_W0019 As String = "电子申请时，请设定付款方式。" '警告メッセージ0019
    Public Const MSG_W0020 As String = "检索结果超过{0}。" & vbCrLf & "缩减检索条件。" '警告メッセージ0020
    Public Const MSG_W0021 As String = "已存在相同名称的文件。" '警告メッセージ0021
    Public Const MSG_W0022 As String = "如果变更扩展名，有可能不能使用该文件。" & vbCrLf & "是否变更？" '警告メッセージ0022
    Public Const MSG_W0023 As String = "文件名中包括不可使用的字符。" '警告メッセージ0023
    Public Const MSG_W0024 As String = "{0}格式不正确。" '警告メッセージ0024
    Public Const MSG_W0025 As String = "{0}没有被选择。" '警告メッセージ0025
    ''' <summary>
    ''' Two slots: {0} on the first line and {1} in parentheses on the second.
    ''' </summary>
    Public Const MSG_W0026 As String = "{0}重复。" & vbCrLf & "（{1}）" '警告メッセージ0026
    Public Const MSG_W0027 As String = "有超过{0}字符的句子。" & vbCrLf & """{1}...""（{2}个字符）" '警告メッセージ0027
    Public Const MSG_W0028 As String = "输入「{0}」时，在{1}件以内输入。" '警告メッセージ0028
    Public Const MSG_W0029 As String = "{0}是以数字开始，只能使用英文字母和数字・句号・括号""（）""・ 短线符号。" '警告メッセージ0029
    Public Const MSG_W0030 As String = "{0}的分支编号中，包含一个长音符号「-」。" & vbCrLf & "（自动变更为短线符号"" - ""。）" '警告メッセージ0030
    Public Const MSG_W0031 As String = "在""{0}""的右侧，请输入左侧以上的数值。" '警告メッセージ0031
    Public Const MSG_W0032 As String = "请输入附图符号。" '警告メッセージ0032

    Public Const MSG_W0050 As String = """{0}""未注册。" '警告メッセージ0050
    Public Const MSG_W0080 As String = "附图中未检测符号。" '警告メッセージ0080
    Public Const MSG_W0081 As String = "无法抽取{0}。" '警告メッセージ0081
    Public Const MSG_W0100 As String = "没有登录已记载的{0}的附图。" '警告メッセージ0100
    Public Const MSG_W0101 As String = """说明书""中未记载说明。" '警告メッセージ0101
    Public Const MSG_W0102 As String = """{0}""尚未输入。" '警告メッセージ0102
    Public Const MSG_W0103 As String = "未设置""{0}""。" '警告メッセージ0103
    Public Const MSG_W0104 As String = """{0}""和""{1}""尚未输入。" '警告メッセージ0104
    Public Const MSG_W0105 As String = "没有登录已选附图号的附图。" '警告メッセージ0105
    Public Const MSG_W0106 As String = "本文中尚未使用{0}。" '警告メッセージ0106
    Public Const MSG_W0107 As String = "已记载的{0}的图象尚未登录。" '警告メッセージ0107
    ''' <summary>
    ''' Three slots: {0} and {1} are the allowed range and {2} is the current count, shown on a
    ''' second line.
    ''' </summary>
    Public Const MSG_W0108 As String = "摘要，需要在{0}〜{1}个字符范围中制作。" & vbCrLf & "（{2}字符）" '警告メッセージ0108
    Public Const MSG_W0109 As String = "{0}图像未注册。" '警告メッセージ0109
    Public Const MSG_W0110 As String = "输入了专利局规定以外的字符。" & vbCrLf & "（{0}）" '警告メッセージ0110
    Public Const MSG_W0111 As String = "角括号（""[""或""]""）输入的不正确。" & vbCrLf & "（{0}）" '警告メッセージ0111
    Public Const MSG_W0112 As String = "{0}的顺序不正确。" '警告メッセージ0112
    Public Const MSG_W0113 As String = "重复使用相同符号。" & vbCrLf & "（{0}）" '警告メッセージ0113
    Public Const MSG_W0114 As String = "附图中无法检测符号""{0}""。" '警告メッセージ0114
    Public Const MSG_W0115 As String = "本文中无法找到从附图中检测到的符号""{0}""。" '警告メッセージ0115
    Public Const MSG_W0116 As String = "不能从属于权利要求{0}。" '警告メッセージ0116
    Public Const MSG_W0117 As String = "从属权利要求的范围不正确。" & vbCrLf & "「{0}」" '警告メッセージ0117
    Public Const MSG_W0118 As String = "权利要求中记载的「{0}」的「{1}」，未在该权利要求及在前权利要求{2}中记载过。" '警告メッセージ0118
    Public Const MSG_W0119 As String = "权利要求中记载的「{0}」的「{1}」，缺乏引用基础。" '警告メッセージ0119
    Public Const MSG_W0120 As String = "未输入[权利要求{0}]。" '警告メッセージ0120
    Public Const MSG_W0121 As String = "在本文中使用了被设定为禁止语句的""{0}""。" '警告メッセージ0121
    Public Const MSG_W0122 As String = "权利要求中记载的「{0}」，未在{1}中记载过。" '警告メッセージ0122
    Public Const MSG_W0123 As String = "一个符号""{0}""出现在多个名称里。 " & vbCrLf & """{1}""" '警告メッセージ0123
    Public Const MSG_W0124 As String = "一个名称""{0}""使用多个符号。 " & vbCrLf & """{1}""" '警告メッセージ0124
    Public Const MSG_W0125 As String = "{0}的情况下，请输入{1}。" '警告メッセージ0125
    Public Const MSG_W0126 As String = "{0}的情况下，不输入{1}时，请输入{2}。" '警告メッセージ0126
    Public Const MSG_W0127 As String = "该软件不支持的语言。" '警告メッセージ0127
    Public Const MSG_W0128 As String = "不明确申请号时，请先选择申请的种类（专利/实用新型）。" '警告メッセージ0128
    Public Const MSG_W0129 As String = "权利要求未择一引用。" & vbCrLf & "「{0}」" '警告メッセージ0129
    Public Const MSG_W0130 As String = "没选择警告消息。" '警告メッセージ0130
    Public Const MSG_W0131 As String = "专利/实用新型中混合有固有语句。 " & vbCrLf & """{0}""" '警告メッセージ0131
    Public Const MSG_W0132 As String = "国内申请/日本语PCT申请中混合有固有语句。 " & vbCrLf & """{0}""" '警告メッセージ0132
    Public Const MSG_W0133 As String = "{0}是旧格式的项目名称。" '警告メッセージ0133
    Public Const MSG_W0134 As String = "因为{0}是其他文件的项目，该项目以后的文章可以忽略。" '警告メッセージ0134
    Public Const MSG_W0135 As String = "{0}之后无输入。" '警告メッセージ0135
    Public Const MSG_W0136 As String = "{0}需要记载在说明书的开头。" '警告メッセージ0136
    Public Const MSG_W0137 As String = "段落{0}的内容为空。" '警告メッセージ0137
    Public Const MSG_W0138 As String = "{0}之后需要段落号。" '警告メッセージ0138
    Public Const MSG_W0139 As String = """{0}""被输入为多数。" '警告メッセージ0139
    Public Const MSG_W0140 As String = "{0}之后输入的字符将被忽略。" '警告メッセージ0140
    Public Const MSG_W0141 As String = "项目{0}中已输入多行内容。" '警告メッセージ0141
    Public Const MSG_W0142 As String = "输入{0}时，请输入{1}。" '警告メッセージ0142
    Public Const MSG_W0143 As String = "输入{0}时，不能输入{1}。" '警告メッセージ0143
    Public Const MSG_W0144 As String = "没有记载权利要求号。" '警告メッセージ0144
    ''' <summary>
    ''' {0} takes a whole message, so the formatted text of another template can be passed in and
    ''' gets a second line appended.
    ''' </summary>
    Public Const MSG_W0145 As String = "{0}" & vbCrLf & "（中断以后的顺序检查。）" '警告メッセージ0145
    Public Const MSG_W0146 As String = "项""{0}""尚未描述。" '警告メッセージ0146
    Public Const MSG_W0147 As String = "种类「{0}」跟被引用的权利要求中{1}的种类不同。" '警告メッセージ0147
    Public Const MSG_W0148 As String = "权利要求中不存在标点符号（。）。" '警告メッセージ0148
    Public Const MSG_W0149 As String = "重复记载了句号（。）" '警告メッセージ0149

    Public Const MSG_W0150 As String = "不能转换为图像文件。" '警告メッセージ0150
    Public Const MSG_W0151 As String = "不能转换为图像文件。" '警告メッセージ0151
    Public Const MSG_W0152 As String = """{0}""中没有记载""所述""等。" & vbCrLf & "（{1}中记载了「{2}」）" '警告メッセージ0152
    Public Const MSG_W0153 As String = "因为它没有为数字{0}在这个软件识别，就被取消了这一形象的读数。" '警告メッセージ0153
    Public Const MSG_W0154 As String = "在申请的时候文件名称不能被发现。" '警告メッセージ0154
    Public Const MSG_W0155 As String = "（文件名会自动插入。）" '警告メッセージ0155
    Public Const MSG_W0156 As String = "请填写如""前三个从第一年的价值年""。" '警告メッセージ0156
    Public Const MSG_W0157 As String = "项{0}或{1}尚未描述。" '警告メッセージ0157
    Public Const MSG_W0158 As String = "该软件，因为它包含不被支持的措辞，你不能编辑此功能的应用程序。" '警告メッセージ0158
    Public Const MSG_W0159 As String = "没有记载种类" '警告メッセージ0159
    Public Const MSG_W0162 As String = "本权利要求和被引用的权利要求{0}是引用多项的权利要求，因此本权利要求是多项引用多项的权利要求。" '警告メッセージ0162
    Public Const TITLE_W1001 As String = "停止" '警告タイトル1001
    Public Const MSG_W0160 As String = "上位的权利要求的引用被记载在多个地方。" '警告メッセージ0160
    Public Const MSG_W0161 As String = "无法检测出类别。" '警告メッセージ0161
    ''' <summary>
    ''' Four slots: {0}×{1} is the limit and {2}×{3} the actual size. The caller passes width then
    ''' height for the limit first and then for the image.
    ''' </summary>
    Public Const MSG_W0164 As String = "图像尺寸是超过规定的{0}×{1}像素的（{2}×{3}），缩小图像并读入。" '警告メッセージ0164
    Public Const MSG_W0166 As String = "在读取文档中存在Word的批注。" & vbCrLf & "(在读时时删除了批注。)" '警告メッセージ0166
    Public Const MSG_W0167 As String = "在读取文档中存在包含文本的Word图形。" & vbCrLf & "（文本信息在读取时被删除。）" '警告メッセージ0167
    Public Const MSG_W0168 As String = """{0}""尚未描述。" '警告メッセージ0168
    Public Const MSG_W0169 As String = " ""或"" 和 ""{0}"" 只记载一个即可，不需要重复使用。" '警告メッセージ0169
    Public Const MSG_W0170 As String = """{0}""中没有记载""所述""等。" '警告メッセージ0170
    Public Const MSG_W0200 As String = "如果你做检查的关键字，请设置关键字两个或两个以上。" '警告メッセージ0200
    Public Const MSG_W0201 As String = "关键字""{0}""未在目标句子中。" '警告メッセージ0201
    ''' <summary>
    ''' Four slots: the two keywords as {0} and {1}, the allowed gap as {2} and the measured gap as
    ''' {3}.
    ''' </summary>
    Public Const MSG_W0202 As String = "关键字的间隔和""{0}""和""{1}""已超出{2}个字符（{3}字符）。" '警告メッセージ0202
    Public Const MSG_W0300 As String = "您确定要删除所选{0}？" '警告メッセージ0300
    Public Const MSG_W0301 As String = "你确定要删除{0}的文件封装？" & vbCrLf & "（删除文件封装的所有文件）" '警告メッセージ0301
    ''' <summary>
    ''' {0} is used three times, and each place is filled from the same first argument.
    ''' </summary>
    Public Const MSG_W0400 As String = "{0}数目不会超过{1}（{0}编号：{2}）。" & vbCrLf & "你确定吗？" '警告メッセージ0400
    Public Const MSG_W0500 As String = "目标文件不存在。" '警告メッセージ0500
    Public Const MSG_W0600 As String = "代码""{0}""未在绘图数据登记。" '警告メッセージ0600
    Public Const MSG_W0700 As String = "权利要求{0}中没有发现对象的数值范围。" '警告メッセージ0700
    Public Const MSG_W0701 As String = "未检测到说明书内的符号信息。" & vbCrLf & "只有在说明书中记录了符号信息才能和附图上的符号做比较。" '警告メッセージ0701
    Public Const MSG_W0800 As String = "编辑和校对附图上的符号信息时，把所有的符号标签显示在附图上。" '警告メッセージ0800
    Public Const MSG_W1000 As String = "（{0}行目）符号和说明之间用空格分开。" '警告メッセージ1000
    Public Const MSG_W1001 As String = "（{0}行目）符号的范围（～的部分）的设定不正确。" '警告メッセージ1001
    Public Const MSG_W1002 As String = "（{0}行目）的符号用英文和数字。" '警告メッセージ1002
    Public Const MSG_W1100 As String = "{0}的取得失败。" '警告メッセージ1100
    Public Const MSG_W1101 As String = "因错误而中断处理。" '警告メッセージ1101
    Public Const MSG_W1102 As String = "因超时而处理被中断。" '警告メッセージ1102
    Public Const MSG_W1103 As String = "因无法找到对应而数据处理被中断。" '警告メッセージ1103
    Public Const MSG_W1104 As String = "因数值不正确而处理被中断。" '警告メッセージ1104
    Public Const MSG_W1105 As String = "因网页方面的问题而处理被中断。" '警告メッセージ1105
    Public Const MSG_W1106 As String = "因相应项目不存在而处理被中断。" '警告メッセージ1106
    Public Const MSG_W1107 As String = "因无法取得对应文件而处理被中断。" '警告メッセージ1107
    Public Const MSG_W1108 As String = "因取消操作而处理被中断。" '警告メッセージ1108
    Public Const MSG_W1109 As String = "因网站工作时间之外而处理被中断。" '警告メッセージ1109
    Public Const MSG_W1110 As String = "无法找到与检索条件一致的部分" & vbCrLf & "请试一下检索内容的变更和词库的设定" '警告メッセージ1110
    Public Const MSG_W1300 As String = "无法从本申请中读取权利要求书" '警告メッセージ1300
    Public Const MSG_W1301 As String = "没有文本格式的引用文献" '警告メッセージ1301
    Public Const MSG_W1302 As String = "已变更的构成要素的权利要求分析表的内容会丢失" & vbCrLf & "确定？" '警告メッセージ1302
    Public Const MSG_W1310 As String = "本申请未被读取" '警告メッセージ1310
    Public Const MSG_W1311 As String = "把对应{0}界面显示在前面" '警告メッセージ1311
    Public Const MSG_W1400 As String = "因属性设定完的区域和设定目标关键字的区域重复，无法处理" '警告メッセージ1400
    Public Const MSG_W1500 As String = "未找到对应的HTML文件" '警告メッセージ1500
    Public Const MSG_W1501 As String = "因文件""{0}""不是对应文章，跳过" '警告メッセージ1501
    Public Const MSG_W1502 As String = "因从文件""{0}""中未找到{1}，跳过" '警告メッセージ1502
    Public Const MSG_W2000 As String = "还未设定{0} " & vbCrLf & "在任一位置上制作新的数据库文件" '警告メッセージ2000
    Public Const MSG_W2001 As String = "对应的引用文献不是文本格式" '警告メッセージ2001
    Public Const MSG_W2002 As String = "未能找到包含检索关键字的段落" '警告メッセージ2002
    Public Const MSG_W2003 As String = "未能找到" '警告メッセージ2003
    Public Const MSG_W2004 As String = "检索至{0}" '警告メッセージ2004
    ''' <summary>
    ''' Three slots spread over two lines; {1} and {2} occur only in the second line.
    ''' </summary>
    Public Const MSG_W2005 As String = "图片文档""{0}""不存在 " & vbCrLf & "对数据库文件进行移动或名称更改时，与DB文件「{1}」放在相同位置请移动""{2}""文件夹或更改名称" '警告メッセージ2005
    Public Const MSG_W2500 As String = "{0}件中的{1}件文档未能转换" '警告メッセージ2500
    Public Const MSG_W2501 As String = "{0}件中的{1}件文件，未能以文章数据读取" '警告メッセージ2501
    Public Const MSG_W3000 As String = "未输入【{0}】" '警告メッセージ3000
    Public Const MSG_W3001 As String = "被选段落无输入" '警告メッセージ3001
    Public Const MSG_W4000 As String = "在参考的Excel文件中，未能找到""{0}""" '警告メッセージ4000
    Public Const MSG_W4001 As String = "数据不存在" '警告メッセージ4001
    ''' <summary>
    ''' Built entirely from constant pieces, so it needs no arguments. It ends with a question, so
    ''' it reads as something to confirm.
    ''' </summary>
    Public Const MSG_W5000 As String = "在以下情况，有可能无法从附图中正确地提出符号" & vbCrLf & "如附图上的符号不是正方向时" & vbCrLf & "如是黑白图片" & vbCrLf & "如附图上的符号和文字不清晰时 " & vbCrLf & "如符号中含有英文小文字时" & vbCrLf & "如符号和文字太小时" & vbCrLf & "是否继续处理？" '警告メッセージ5000
    Public Const MSG_W5001 As String = "在以下场合，有可能无法从表中正确地提出符号" & vbCrLf & "如表的方向不是正方向时" & vbCrLf & "如表和图片为黑白时" & vbCrLf & "如表中的数值不清晰时" & vbCrLf & "如数值的后边有单位和记号等文字时" & vbCrLf & "如数值文字太小时" & vbCrLf & "是否继续进行处理？" '警告メッセージ5001
    Public Const MSG_W6000 As String = "未抽取符号和名称。" & vbCrLf & "确定？" '警告メッセージ6000
    Public Const MSG_W6001 As String = "对一个名称赋予多个标记。" & vbCrLf & "请检查蓝色文字的名称。" & vbCrLf & vbCrLf & "请将标记合写在一起（例如""10，20""），或者为一个名称赋予一个标记。" '警告メッセージ6001
    Public Const MSG_W8001 As String = "读取的文章中如有上标和下标文字，有可能在原文中无法正确显示。" '警告メッセージ8001
    Public Const MSG_W8002 As String = "要从黑白图像中提出符号。" & vbCrLf & "（{0}）" & vbCrLf & "如是黑白，有可能导致精度下降。" & vbLf & "是否继续进行处理？" '警告メッセージ8002
    Public Const MSG_W8500 As String = "无法连接网络。" '警告メッセージ8500
    Public Const MSG_W8501 As String = "连接网络时，出现错误。" '警告メッセージ8501
    Public Const MSG_W9001 As String = "试用期限已结束，不能继续使用。" '警告メッセージ9001
    Public Const MSG_W9003 As String = "使用期限已结束。" & vbCrLf & "如想继续使用请与本公司联系。" & vbCrLf & "Example Soft株式会社" & vbCrLf & "e-mail:info@support.example" '警告メッセージ9003
    ''' <summary>
    ''' TITLE_E0000, TITLE_E0001 and TITLE_E0002 are the titles ShowErr picks for the file-format,
    ''' file-not-found and file-in-use exceptions.
    ''' </summary>
    Public Const TITLE_E0000 As String = "文件格式不正确" 'エラータイトル0000
    Public Const TITLE_E0001 As String = "文件不存在" 'エラータイトル0001
    Public Const TITLE_E0002 As String = "使用中的文件" 'エラータイトル0002
    Public Const TITLE_E0003 As String = "文档不存在" 'エラータイトル0003
    Public Const TITLE_E5001 As String = "通信错误" 'エラータイトル5001
    Public Const TITLE_E9000 As String = "错误" 'エラータイトル9000
    Public Const TITLE_E9999 As String = "系统错误" 'エラータイトル9999

    ''' <summary>
    ''' These error templates put the detail on a second line, in parentheses, through {0}.
    ''' </summary>
    Public Const MSG_E0000 As String = "文件格式不正确。" & vbCrLf & "（{0}）" 'エラーメッセージ0000
    Public Const MSG_E0001 As String = "未发现文件。" & vbCrLf & "（{0}）" 'エラーメッセージ0001
    Public Const MSG_E0002 As String = "对文件的访问被拒绝。" & vbCrLf & "（{0}）" 'エラーメッセージ0002
    Public Const MSG_E0003 As String = "使用超时。" 'エラーメッセージ0003
    Public Const MSG_E0004 As String = "未发现文档。" & vbCrLf & "（{0}）" 'エラーメッセージ0004
    Public Const MSG_E0005 As String = "未能提取PDF中的数据。" & vbCrLf & "（{0}）" 'エラーメッセージ0005
    Public Const MSG_E0006 As String = "未能发现原文件。" & vbCrLf & "（{0}）" 'エラーメッセージ0006

    Public Const MSG_E1000 As String = "文件的制作中出现错误。" 'エラーメッセージ1000
    Public Const MSG_E4000 As String = "数据检测时出现错误。" 'エラーメッセージ4000
    Public Const MSG_E4001 As String = "数据登录时出现错误。" 'エラーメッセージ4001

    Public Const MSG_E5001 As String = "AI引擎的通信失败。无法正确提取语句。" & vbCrLf & vbCrLf & "如果再次出现同样的问题，麻烦请与我方联系。" & vbCrLf & "如果可能的话，请将所操作的内容、界面截图以及数据发送给如下邮件，以便能早日解决。" & vbCrLf & "Example Soft株式会社" & vbCrLf & "e-mail:info@support.example" 'エラーメッセージ5001
    Public Const MSG_E5002 As String = "AI引擎的通信失败。无法正确提取语句。" & vbCrLf & vbCrLf & "请确认AI引擎是否已安装并已启动。" & vbCrLf & "如果可能的话，请将所操作的内容、界面截图以及数据发送给如下邮件，以便能早日解决。" & vbCrLf & "Example Soft株式会社" & vbCrLf & "e-mail:info@support.example" 'エラーメッセージ5002
    ''' <summary>
    ''' Begins with a line break, so when appended to another message it starts on a new line.
    ''' </summary>
    Public Const MSG_E5003 As String = vbCrLf & "设置Windows防火墙了吗？" & vbCrLf & "请参照""PATSTORY系列（AI引擎注意事项）.pdf""进行设置。" 'エラーメッセージ5003

    Public Const MSG_E6001 As String = "AI engine does not exist." & vbCrLf & "Please install the AI engine." 'エラーメッセージ6001
    Public Const MSG_E6002 As String = "This will be canceled because an error has occurred in the AI engine." 'エラーメッセージ6002

    Public Const MSG_E9001 As String = "尚未安装作为AI引擎的ChineseKey。" & vbCrLf & "技术术语提取的精度不佳。" 'エラーメッセージ9001

    ''' <summary>
    ''' ShowErr shows this text for every exception it does not recognise, and also when its own
    ''' handling fails.
    ''' </summary>
    Public Const MSG_E9999 As String = "系统发生错误 。" & vbCrLf & "麻烦您请与本公司联系。" & vbCrLf & "Example Soft株式会社" & vbCrLf & "e-mail:info@support.example" 'エラーメッセージ9999
    '利用する種類は全て同じメソッドで対応する
    '引数（必要に応じて）
    '　wOwner:親ウィンドウ
    '　msgType:メッセージ表示タイプ（MSG_TYPEを設定）
    '　strTitle:タイトルバー
    '　strMsg:メッセージ内容
    '戻り値は必要に応じて
    Public Shared Function ShowMsg(ByVal msgType As MSG_TYPE, ByVal strTitle As String,
                            ByVal strMsg As String, ByVal ParamArray args() As String) As DialogResult
        ' Passes Nothing as the owner. The ParamArray values travel on as one array, so the other
        ' overload sees the same arguments in the same order.
        Return ShowMsg(Nothing, msgType, strTitle, strMsg, args)
    End Function

    Public Shared Function ShowMsg(ByVal wOwner As System.Windows.Forms.IWin32Window, ByVal msgType As MSG_TYPE, ByVal strTitle As String,
                            ByVal strMsg As String, ByVal ParamArray args() As String) As DialogResult
        'MessageBoxのボタン定数
        Dim msgButtos As MessageBoxButtons = MessageBoxButtons.OK
        'MessageBoxのアイコン定数
        Dim msgIcon As MessageBoxIcon = MessageBoxIcon.None
        'MessageBoxのデフォルトボタン
        Dim msgDefButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1

        ' The template is formatted before any dialog work, so strMsg holds the final text from
        ' here on. Even with no args, the template still goes through clsUtil_CW.GetStringFormat.
        strMsg = clsUtil_CW.GetStringFormat(strMsg, args)

        ' Matching is by numeric value, so each alias lands in its base member's Case. INF, WAR
        ' and Case Else keep the defaults declared above: a single OK button and Button1 as
        ' default. Every branch sets the icon, so MessageBoxIcon.None is never shown.
        Select Case msgType
            Case MSG_TYPE.INF
                msgIcon = MessageBoxIcon.Information
            Case MSG_TYPE.WAR
                msgIcon = MessageBoxIcon.Warning
            Case MSG_TYPE.QUERY
                msgIcon = MessageBoxIcon.Question
                msgButtos = MessageBoxButtons.OKCancel
                ' Button2 is Cancel, so pressing Enter does not confirm. The caller must test for
                ' DialogResult.OK, and closing the box with Esc also yields Cancel.
                msgDefButton = MessageBoxDefaultButton.Button2
            Case MSG_TYPE.QUERY_YN
                msgIcon = MessageBoxIcon.Question
                msgButtos = MessageBoxButtons.YesNo
                ' Button2 is No here. A YesNo box has no Cancel button, so the result is Yes or
                ' No.
                msgDefButton = MessageBoxDefaultButton.Button2
            Case MSG_TYPE.QUERY_YNC
                msgIcon = MessageBoxIcon.Question
                msgButtos = MessageBoxButtons.YesNoCancel
                ' Button3 is Cancel, so the default answer is to do nothing. Callers have to
                ' handle Yes, No and Cancel as three separate outcomes.
                msgDefButton = MessageBoxDefaultButton.Button3
            Case MSG_TYPE.WQUERY
                ' Same buttons and default as QUERY, only with the warning icon, so Enter again
                ' picks Cancel.
                msgIcon = MessageBoxIcon.Warning
                msgButtos = MessageBoxButtons.OKCancel
                msgDefButton = MessageBoxDefaultButton.Button2
            Case Else
                ' Reached by ERR, ERR_MUST and any value cast from an integer outside 0 to 6.
                msgIcon = MessageBoxIcon.Error
        End Select

        Dim rRet As DialogResult

        ' An owner that is a Form gets extra handling. Any other IWin32Window, or Nothing, goes
        ' straight to the Else branch. TypeOf on Nothing is False, so calls made through the
        ' owner-less overload always take the Else path.
        If TypeOf wOwner Is Windows.Forms.Form Then
            Dim frm As Form = wOwner
            ' A closed or hidden form is not used as owner, and the box is shown without one.
            ' OrElse keeps frm.Visible from being read once IsFormClosed has returned True.
            If clsUtil_CW.IsFormClosed(frm) OrElse frm.Visible = False Then
                rRet = MessageBox.Show(strMsg, strTitle, msgButtos, msgIcon, msgDefButton)
            Else
                ' A minimised owner is restored and then activated, so the modal box opens in
                ' front of an owner that is visible on screen.
                If frm.WindowState = FormWindowState.Minimized Then frm.WindowState = FormWindowState.Normal
                frm.Activate()
                rRet = MessageBox.Show(frm, strMsg, strTitle, msgButtos, msgIcon, msgDefButton)
            End If
        Else
            ' MessageBox.Show accepts Nothing as the owner, in which case the box has no parent
            ' window.
            rRet = MessageBox.Show(wOwner, strMsg, strTitle, msgButtos, msgIcon, msgDefButton)
        End If
        ' The caller gets the button that was pressed. For INF, WAR and ERR the only button is OK,
        ' so the result carries no choice.
        Return rRet
    End Function

    '例外発生時のメッセージ表示メソッド
    Public Shared Sub ShowErr(ByVal strFuncName As String,
                              ByVal ex_ As Exception)
        ' Forwards with Nothing as the owner, so the resulting dialog is unowned.
        Call ShowErr(Nothing, strFuncName, ex_)
    End Sub

    Public Shared Sub ShowErr(ByVal wOwner As System.Windows.Forms.IWin32Window,
                              ByVal strFuncName As String,
                              ByVal ex_ As Exception)
        ' The Try covers the type tests, the logging and the dialogs. If ex_ is Nothing,
        ' ex_.GetType throws, and the Catch shows the generic system error without writing a log.
        Try
            ' Comparing GetType with Is matches the exact class only. A subclass of any of these
            ' exception types fails every test and falls into the logging Else branch. For the
            ' recognised types, the exception's own Message becomes the dialog body and nothing is
            ' logged.
            If ex_.GetType Is GetType(clsPatStory_Exception_CW.MDBNotFoundException) Then
                'MDBファイルが見つからない場合
                Call ShowMsg(wOwner, MSG_TYPE.ERR, TITLE_E0001,
                             ex_.Message)
            ElseIf ex_.GetType Is GetType(clsPatStory_Exception_CW.MDBLockedException) Then
                'MDBファイルがロックされている場合 
                Call ShowMsg(wOwner, MSG_TYPE.WAR, TITLE_W0000,
                             ex_.Message)
            ElseIf ex_.GetType Is GetType(clsPatStory_Exception_CW.FileNotAvailableException) Then
                'ファイル形式不正
                Call ShowMsg(wOwner, MSG_TYPE.ERR, TITLE_E0000,
                             ex_.Message)
            ElseIf ex_.GetType Is GetType(clsPatStory_Exception_CW.ExcelNotAvailableException) Then
                ' ExcelNotAvailableException shares the file-format title TITLE_E0000 and the
                ' error icon with FileNotAvailableException.
                Call ShowMsg(wOwner, MSG_TYPE.ERR, TITLE_E0000,
                             ex_.Message)
            ElseIf ex_.GetType Is GetType(clsPatStory_Exception_CW.FileNotFoundException) Then
                'ファイルが見つからない場合
                Call ShowMsg(wOwner, MSG_TYPE.ERR, TITLE_E0001,
                             ex_.Message)
            ElseIf ex_.GetType Is GetType(clsPatStory_Exception_CW.FileUsingOtherProcessException) Then
                'ファイルが使用中の場合
                Call ShowMsg(wOwner, MSG_TYPE.ERR, TITLE_E0002,
                             ex_.Message)
            Else
                'その他の例外
                Dim strLogFilePath As String = clsLog_CW.WriteLog(strFuncName,
                                                 clsLog_CW.ERR_LEVEL.ERR, ex_.ToString)
                ' An unrecognised exception is written at the ERR level under strFuncName, with
                ' its full ToString text including the stack trace. The user sees only the fixed
                ' system-error text, never the exception message.
                Call ShowMsg(wOwner, MSG_TYPE.ERR, TITLE_E9999, MSG_E9999)
            End If
        Catch ex As Exception
            ' Any failure above, including one in clsLog_CW.WriteLog or in an earlier ShowMsg,
            ' ends here with the generic dialog. This call is outside any Try, so an exception it
            ' throws leaves ShowErr.
            Call ShowMsg(wOwner, MSG_TYPE.ERR, TITLE_E9999, MSG_E9999)
        End Try
    End Sub

End Class
