Public Class clsPatStory_Msg_CW
#Region "メッセージレベルごとのタイトル定数"
    ''' <summary>
    ''' Dialog titles for the information level. They are passed as strTitle to ShowMsg, usually
    ''' together with MSG_TYPE.INF, and are kept separate from the body text so one title can go
    ''' with several messages.
    ''' </summary>
    Public Const TITLE_I0000 As String = "完成"
    Public Const TITLE_I0001 As String = "结果"
    Public Const TITLE_I1001 As String = "信息"
    Public Const TITLE_I9001 As String = "通知"

#End Region

#Region "メッセージ定数"
#Region "I0000番台"
    ''' <summary>
    ''' Placeholders use composite-format indices, so a caller must pass at least as many args as
    ''' the highest index plus one. For example, MSG_I0005 needs two arguments: a count for {0} and
    ''' a noun for {1}.
    ''' </summary>
    Public Const MSG_I0000 As String = "{0}已完成。"
    Public Const MSG_I0001 As String = "输出{0}。"
    Public Const MSG_I0002 As String = "已处理为{0}。"
    Public Const MSG_I0003 As String = "{0}的下载已完成。"
    Public Const MSG_I0004 As String = "{0}的读取已完成。"
    Public Const MSG_I0005 As String = "{0}件{1}已完成。"
    Public Const MSG_I0006 As String = "保存{0}"

    ''' <summary>
    ''' Progress texts such as this one end in a full-width ellipsis and take no arguments, so they
    ''' can be passed to ShowMsg with an empty args array.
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
    ''' Embedded vbCrLf breaks the dialog body into separate lines. Here the before and after values
    ''' land on their own lines, with {0} as the old value and {1} as the new one.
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
    ''' The line continuations only join literal pieces at compile time. The constant is still a
    ''' single string with three CRLF breaks and has no placeholders.
    ''' </summary>
    Public Const MSG_I3500 As String = "本申请的读取已完成。" & vbCrLf &
                                       "※已读取的本申请的书写格式与申请时的书写格式不一致时" & vbCrLf &
                                       "  有可能不显示修正后的申请内容。" & vbCrLf &
                                       "  例）读取完公开公报的文本内容时，等等"

#End Region

#Region "I8000番台"
    ''' <summary>
    ''' Texts about checking for, downloading and verifying a newer release. None of them take
    ''' arguments.
    ''' </summary>
    Public Const MSG_I8000 As String = "确认最新版本软件．．．"
    Public Const MSG_I8001 As String = "下载最新版本软件．．．"
    Public Const MSG_I8002 As String = "不存在可利用的最新版本软件。"
    Public Const MSG_I8003 As String = "正在验证已下载的最新版本软件．．．"
    Public Const MSG_I8004 As String = "已完成最新版本软件的下载。"
    Public Const MSG_I8005 As String = "无法下载最新版本软件。"

#End Region

#Region "I9000番台"
    ''' <summary>
    ''' {0} is the only placeholder. Everything after the first line is fixed text that is shown as
    ''' written.
    ''' </summary>
    Public Const MSG_I9001 As String = "{0}天以后才能利用。" & vbCrLf &
                                       "若继续使用，请联系我们。" & vbCrLf &
                                       "Sample Soft株式会社" & vbCrLf &
                                       "电子邮件：trial@sample-soft.example"
#End Region

#End Region

#Region "Qから始まるメッセージタイトル定数"
    ''' <summary>
    ''' Titles for question dialogs. Callers usually pair them with MSG_TYPE.QUERY, QUERY_YN or
    ''' QUERY_YNC so that the box shows the matching button set.
    ''' </summary>
    Public Const TITLE_Q0000 As String = "确认"
    Public Const TITLE_Q9001 As String = "结束"

#End Region

#Region "Qから始まるメッセージ定数"
#Region "Q0000番台"
    ''' <summary>
    ''' Question bodies are phrased for a yes/no or OK/cancel answer. ShowMsg makes the
    ''' non-committal button the default for every question type, so pressing Enter does not confirm
    ''' a delete or an overwrite.
    ''' </summary>
    Public Const MSG_Q0000 As String = "是否将内容保存到{0}？"
    Public Const MSG_Q0001 As String = "内容已变更。" & vbCrLf &
                               "是否保存？"
    Public Const MSG_Q0002 As String = "已被指定的文件夹中存在要制作的文件。" & vbCrLf &
                              "是否要覆盖？"
    Public Const MSG_Q0003 As String = "{0}しますか？"
    Public Const MSG_Q0004 As String = "删除选择行的内容。" & vbCrLf &
                                         "（如果被删除就无法恢复）" & vbCrLf &
                                         "是否可以？"
    Public Const MSG_Q0005 As String = "删除{0}。" & vbCrLf &
                                        "（被删除就无法恢复）。" & vbCrLf &
                                        "是否可以？"
    ''' <summary>
    ''' Doubled quotes inside a VB string literal produce one literal quote character, so the shown
    ''' text puts quotes around the formatted {0}.
    ''' </summary>
    Public Const MSG_Q0006 As String = "是否删除""{0}""？"
    Public Const MSG_Q0007 As String = "是否删除这些{0}个文件？"
    Public Const MSG_Q0008 As String = "是否保存正在编辑的内容？"
    Public Const MSG_Q0009 As String = "是否删除{0}？"
    Public Const MSG_Q0010 As String = "清除{0}。" & vbCrLf &
                                         "是否可以？"
    Public Const MSG_Q0011 As String = "是否读取附图，表格，数学公式，图像？"
    Public Const MSG_Q0012 As String = "编辑中的所有文件将被删除。" &
                                        vbCrLf & "（读入对象以外的文档数据也被删除。）" & vbCrLf &
                                        "是否可以？"
    Public Const MSG_Q0013 As String = "编辑中的所选文件将被顶替。" &
                                        vbCrLf &
                                        "是否可以？"
    ''' <summary>
    ''' Two placeholders: {0} precedes the quoted {1}, so argument order matters.
    ''' </summary>
    Public Const MSG_Q0050 As String = "是否打开{0}""{1}""？"

#End Region

#Region "Q0100番台"
    Public Const MSG_Q0100 As String = "文档文件的说明书中包括段落号。" & vbCrLf &
                               "段落号是否读取到正文中？"
    Public Const MSG_Q0101 As String = "是否检查文档文件中的基本项目？"

#End Region

#Region "Q0200番台"
    ''' <summary>
    ''' A caller with a three-way choice would pass this with QUERY_YNC. Its second line explains
    ''' what choosing No means.
    ''' </summary>
    Public Const MSG_Q0200 As String = "是否覆盖已输入的内容？" & vbCrLf & "选择""否""时，输入内容的后面追加抽取结果。"
#End Region

#Region "Q0300番台"
    Public Const MSG_Q0300 As String = "下载以下文献，在选择位置上设定此文献的链接。" & vbCrLf &
                                        "是否可以？" & vbCrLf &
                                        "  {0}"
    Public Const MSG_Q0301 As String = "是否也下载{0}？"
    Public Const MSG_Q0302 As String = "读取以下文献，在选择位置上设定此文献的链接。" & vbCrLf &
                                       "是否可以？" & vbCrLf &
                                       "  {0}"
#End Region

#Region "Q0400番台"
    Public Const MSG_Q0400 As String = "是否要覆盖{0}？"
#End Region

#Region "Q0500番台"
    ''' <summary>
    ''' {0}, {1} and {2} are all used. Passing fewer than three args leaves the format step without
    ''' a value for the last index.
    ''' </summary>
    Public Const MSG_Q0500 As String = "符号""{0}""中已登录名称""{1}""。" & vbCrLf &
                                        "是否变更为新的名称 ""{2}""？"
    ''' <summary>
    ''' {0} appears twice. Composite formatting substitutes the same first argument in both places,
    ''' so only three args are needed.
    ''' </summary>
    Public Const MSG_Q0501 As String = "该附图上符号「{0}」表示为名称「{1}」" & vbCrLf &
                                       "是否替换为新的符号标签""{0} {2}""？"
#End Region

#Region "Q0600番台"
    Public Const MSG_Q0600 As String = "是否自动抽取附图中的符号？"
    Public Const MSG_Q0601 As String = "存在未抽取符号的附图。" & vbCrLf &
                                        "是否自动抽取附图中的符号？"
    Public Const MSG_Q0602 As String = "存在未抽取符号的附图。" & vbCrLf &
                                        "是否自动抽取附图中的符号？"
#End Region

#Region "Q0700番台"
    Public Const MSG_Q0700 As String = "暂停处理。" & vbCrLf & "是否可以？"
#End Region

#Region "Q8000番台"
    ''' <summary>
    ''' A three-line body with no placeholders. The CRLFs give one sentence per line.
    ''' </summary>
    Public Const MSG_Q8000 As String = "有最新版本软件。是否下载？" & vbCrLf &
                                       "※下载状态显示在状态栏上。" & vbCrLf &
                                       "下次启动时，进行安装。"
    Public Const MSG_Q8001 As String = "已下载完最新版本软件。" & vbCrLf &
                                        "是否安装？"
    Public Const MSG_Q8002 As String = "下载完成最新版本软件。" & vbCrLf &
                                       "是否终止？"
#End Region

#Region "Q9000番台"
    Public Const MSG_Q9001 As String = "退出该工具" & vbCrLf & "是否可以？"
#End Region
#End Region

#Region "Wから始まるメッセージタイトル定数"
    ''' <summary>
    ''' Titles for warning dialogs. In ShowErr, TITLE_W0000 is the title chosen for the
    ''' locked-database exception.
    ''' </summary>
    Public Const TITLE_W0000 As String = "正在使用数据库"
    Public Const TITLE_W0001 As String = "输入错误"
    Public Const TITLE_W0002 As String = "转换错误"
    Public Const TITLE_W0003 As String = "数量超过上限"
    Public Const TITLE_W0050 As String = "未注册"

    Public Const TITLE_W0080 As String = "无检测数据"
    Public Const TITLE_W0100 As String = "无对象文件"
    Public Const TITLE_W0200 As String = "输入内容有变化"

    Public Const TITLE_W1000 As String = "中断"

    Public Const TITLE_W2000 As String = "数据库未注册"

    Public Const TITLE_W8000 As String = "确认"

    Public Const TITLE_W9001 As String = "试用期限结束"
    Public Const TITLE_W9003 As String = "利用期限结束"
#End Region

#Region "Wから始まるメッセージ定数"
#Region "W0000番台"
    ''' <summary>
    ''' Warning bodies. Many quote {0} with doubled quotes or corner brackets, so the caller passes
    ''' a field name or a value without adding quotes.
    ''' </summary>
    Public Const MSG_W0000 As String = "数据库正在使用中。"
    Public Const MSG_W0001 As String = "必需输入""{0}""。"
    Public Const MSG_W0002 As String = "输入""{0}""时，按照数值输入。"
    ''' <summary>
    ''' {0} is the field name and {1} is the lower bound. MSG_W0004 mirrors this text for an upper
    ''' bound.
    ''' </summary>
    Public Const MSG_W0003 As String = "输入""{0}""时，按照{1}以上的数值输入。"
    Public Const MSG_W0004 As String = "输入""{0}""时，按照{1}以下的数值输入。"
    Public Const MSG_W0005 As String = """{0}""已溢出。"
    Public Const MSG_W0006 As String = "请选择""{0}""。"
    Public Const MSG_W0007 As String = """{0}""被识别为一个日期。"
    Public Const MSG_W0008 As String = "请输入任意的""{0}""。"
    Public Const MSG_W0009 As String = "请选择任意的""{0}""。"
    Public Const MSG_W0010 As String = """{0}""至少包括英文字母和数字。"

    Public Const MSG_W0011 As String = "有未输入「{0}」的行。"
    Public Const MSG_W0012 As String = "输入「{0}」时，在{1}文字以内输入。"
    Public Const MSG_W0013 As String = "请选择对应""{0}""的""{1}""。"
    Public Const MSG_W0014 As String = "输入「{0}」时，请输入数字、字母（大写）或者连字号（-）。"
    Public Const MSG_W0015 As String = "输入「{0}」时，请输入片假名。"
    Public Const MSG_W0016 As String = "输入""{0}""时，请输入""{1}""。"
    Public Const MSG_W0017 As String = "选择""{0}""时，请选择""{1}""。"
    Public Const MSG_W0018 As String = """{0}""中选择""{1}""时，请输入""{2}""。"
    Public Const MSG_W0019 As String = "电子申请时，请设定付款方式。"
    Public Const MSG_W0020 As String = "检索结果超过{0}。" & vbCrLf & "缩减检索条件。"
    Public Const MSG_W0021 As String = "已存在相同名称的文件。"
    Public Const MSG_W0022 As String = "如果变更扩展名，有可能不能使用该文件。" & vbCrLf & "是否变更？"
    Public Const MSG_W0023 As String = "文件名中包括不可使用的字符。"

    Public Const MSG_W0024 As String = "{0}格式不正确。"
    Public Const MSG_W0025 As String = "{0}没有被选择。"
    Public Const MSG_W0026 As String = "{0}重复。" & vbCrLf & "（{1}）"
    ''' <summary>
    ''' Three arguments: the length limit, a leading excerpt shown before the literal ellipsis, and
    ''' the actual character count.
    ''' </summary>
    Public Const MSG_W0027 As String = "有超过{0}字符的句子。" & vbCrLf &
                                       """{1}...""（{2}个字符）"
    Public Const MSG_W0028 As String = "输入「{0}」时，在{1}件以内输入。"
    Public Const MSG_W0029 As String = "{0}是以数字开始，只能使用英文字母和数字・句号・括号""（）""・ 短线符号。"
    Public Const MSG_W0030 As String = "{0}的分支编号中，包含一个长音符号「-」。" & vbCrLf &
                                        "（自动变更为短线符号"" - ""。）"
    Public Const MSG_W0031 As String = "在""{0}""的右侧，请输入左侧以上的数值。"

    Public Const MSG_W0032 As String = "请输入附图符号。"

#End Region

#Region "W0050番台"
    Public Const MSG_W0050 As String = """{0}""未注册。"

#End Region

#Region "W0080番台"
    Public Const MSG_W0080 As String = "附图中未检测符号。"
    Public Const MSG_W0081 As String = "无法抽取{0}。"
#End Region

#Region "W0100番台"
    Public Const MSG_W0100 As String = "没有登录已记载的{0}的附图。"
    Public Const MSG_W0101 As String = """说明书""中未记载说明。"

    Public Const MSG_W0102 As String = """{0}""尚未输入。"
    Public Const MSG_W0103 As String = "未设置""{0}""。"
    Public Const MSG_W0104 As String = """{0}""和""{1}""尚未输入。"
    Public Const MSG_W0105 As String = "没有登录已选附图号的附图。"

    Public Const MSG_W0106 As String = "本文中尚未使用{0}。"
    Public Const MSG_W0107 As String = "已记载的{0}的图象尚未登录。"
    ''' <summary>
    ''' Three arguments: minimum and maximum length for {0} and {1}, and the current length on the
    ''' second line as {2}.
    ''' </summary>
    Public Const MSG_W0108 As String = "摘要，需要在{0}〜{1}个字符范围中制作。" & vbCrLf & "（{2}字符）"
    Public Const MSG_W0109 As String = "{0}图像未注册。"
    Public Const MSG_W0110 As String = "输入了专利局规定以外的字符。" & vbCrLf & "（{0}）"
    Public Const MSG_W0111 As String = "角括号（""[""或""]""）输入的不正确。" & vbCrLf & "（{0}）"
    Public Const MSG_W0112 As String = "{0}的顺序不正确。"

    Public Const MSG_W0113 As String = "重复使用相同符号。" & vbCrLf & "（{0}）"
    Public Const MSG_W0114 As String = "附图中无法检测符号""{0}""。"
    Public Const MSG_W0115 As String = "本文中无法找到从附图中检测到的符号""{0}""。"
    Public Const MSG_W0116 As String = "不能从属于权利要求{0}。"
    Public Const MSG_W0117 As String = "从属权利要求的范围不正确。" & vbCrLf & "「{0}」"
    Public Const MSG_W0118 As String = "权利要求中记载的「{0}」的「{1}」，未在该权利要求及在前权利要求{2}中记载过。"
    Public Const MSG_W0119 As String = "权利要求中记载的「{0}」的「{1}」，缺乏引用基础。"
    Public Const MSG_W0120 As String = "未输入[权利要求{0}]。"

    Public Const MSG_W0121 As String = "在本文中使用了被设定为禁止语句的""{0}""。"
    Public Const MSG_W0122 As String = "权利要求中记载的「{0}」，未在{1}中记载过。"

    Public Const MSG_W0123 As String = "一个符号""{0}""出现在多个名称里。 " & vbCrLf & """{1}"""
    Public Const MSG_W0124 As String = "一个名称""{0}""使用多个符号。 " & vbCrLf & """{1}"""
    Public Const MSG_W0125 As String = "{0}的情况下，请输入{1}。"
    Public Const MSG_W0126 As String = "{0}的情况下，不输入{1}时，请输入{2}。"
    Public Const MSG_W0127 As String = "该软件不支持的语言。"

    Public Const MSG_W0128 As String = "不明确申请号时，请先选择申请的种类（专利/实用新型）。"
    Public Const MSG_W0129 As String = "权利要求未择一引用。" & vbCrLf & "「{0}」"
    Public Const MSG_W0130 As String = "没选择警告消息。"
    Public Const MSG_W0131 As String = "专利/实用新型中混合有固有语句。 " & vbCrLf &
                                       """{0}"""
    Public Const MSG_W0132 As String = "国内申请/日本语PCT申请中混合有固有语句。 " & vbCrLf &
                                       """{0}"""
    Public Const MSG_W0133 As String = "{0}是旧格式的项目名称。"
    Public Const MSG_W0134 As String = "因为{0}是其他文件的项目，该项目以后的文章可以忽略。"
    Public Const MSG_W0135 As String = "{0}之后无输入。"
    Public Const MSG_W0136 As String = "{0}需要记载在说明书的开头。"
    Public Const MSG_W0137 As String = "段落{0}的内容为空。"
    Public Const MSG_W0138 As String = "{0}之后需要段落号。"
    Public Const MSG_W0139 As String = """{0}""被输入为多数。"
    Public Const MSG_W0140 As String = "{0}之后输入的字符将被忽略。"

    Public Const MSG_W0141 As String = "项目{0}中已输入多行内容。"
    Public Const MSG_W0142 As String = "输入{0}时，请输入{1}。"
    Public Const MSG_W0143 As String = "输入{0}时，不能输入{1}。"
    Public Const MSG_W0144 As String = "没有记载权利要求号。"
    ''' <summary>
    ''' {0} takes an already-built message text. The fixed second line is appended beneath it.
    ''' </summary>
    Public Const MSG_W0145 As String = "{0}" & vbCrLf & "（中断以后的顺序检查。）"

    Public Const MSG_W0146 As String = "项""{0}""尚未描述。"
    Public Const MSG_W0147 As String = "种类「{0}」跟被引用的权利要求中{1}的种类不同。"
    Public Const MSG_W0148 As String = "权利要求中不存在标点符号（。）。"
    Public Const MSG_W0149 As String = "重复记载了句号（。）"

    Public Const MSG_W0150 As String = "不能转换为图像文件。"
    Public Const MSG_W0151 As String = "不能转换为图像文件。"

    Public Const MSG_W0152 As String = """{0}""中没有记载""所述""等。" & vbCrLf &
                                       "（{1}中记载了「{2}」）"
    Public Const MSG_W0153 As String = "因为它没有为数字{0}在这个软件识别，就被取消了这一形象的读数。"
    Public Const MSG_W0154 As String = "在申请的时候文件名称不能被发现。"
    Public Const MSG_W0155 As String = "（文件名会自动插入。）"
    Public Const MSG_W0156 As String = "请填写如""前三个从第一年的价值年""。"
    Public Const MSG_W0157 As String = "项{0}或{1}尚未描述。"
    Public Const MSG_W0158 As String = "该软件，因为它包含不被支持的措辞，你不能编辑此功能的应用程序。"
    Public Const MSG_W0159 As String = "没有记载种类"
    Public Const MSG_W0162 As String = "本权利要求和被引用的权利要求{0}是引用多项的权利要求，因此本权利要求是多项引用多项的权利要求。"
#End Region

#Region "W1001番台"
    ''' <summary>
    ''' A title constant placed among the warning bodies. It is a title for use as strTitle, not a
    ''' body.
    ''' </summary>
    Public Const TITLE_W1001 As String = "停止"
#End Region

#Region "W0160番目"
    Public Const MSG_W0160 As String = "上位的权利要求的引用被记载在多个地方。"
    Public Const MSG_W0161 As String = "无法检测出类别。"
    ''' <summary>
    ''' Four arguments: the allowed width and height ({0}, {1}) and the actual width and height
    ''' ({2}, {3}).
    ''' </summary>
    Public Const MSG_W0164 As String = "图像尺寸是超过规定的{0}×{1}像素的（{2}×{3}），缩小图像并读入。"
    Public Const MSG_W0166 As String = "在读取文档中存在Word的批注。" & vbCrLf & "(在读时时删除了批注。)"
    Public Const MSG_W0167 As String = "在读取文档中存在包含文本的Word图形。" & vbCrLf & "（文本信息在读取时被删除。）"
    Public Const MSG_W0168 As String = """{0}""尚未描述。"
    Public Const MSG_W0169 As String = " ""或"" 和 ""{0}"" 只记载一个即可，不需要重复使用。"

    Public Const MSG_W0170 As String = """{0}""中没有记载""所述""等。"

#End Region

#Region "W0200番台"
    Public Const MSG_W0200 As String = "如果你做检查的关键字，请设置关键字两个或两个以上。"
    Public Const MSG_W0201 As String = "关键字""{0}""未在目标句子中。"
    Public Const MSG_W0202 As String = "关键字的间隔和""{0}""和""{1}""已超出{2}个字符（{3}字符）。"
#End Region

#Region "W0300番台"
    Public Const MSG_W0300 As String = "您确定要删除所选{0}？"
    Public Const MSG_W0301 As String = "你确定要删除{0}的文件封装？" & vbCrLf &
                                           "（删除文件封装的所有文件）"
#End Region

#Region "W0400番台"
    ''' <summary>
    ''' {0} appears twice alongside {1} and {2}, so three args suffice.
    ''' </summary>
    Public Const MSG_W0400 As String = "{0}数目不会超过{1}（{0}编号：{2}）。" & vbCrLf & "你确定吗？"
#End Region

#Region "W0500番台"
    Public Const MSG_W0500 As String = "目标文件不存在。"

#End Region

#Region "W0600番台"
    Public Const MSG_W0600 As String = "代码""{0}""未在绘图数据登记。"

#End Region

#Region "W0700番台"
    Public Const MSG_W0700 As String = "权利要求{0}中没有发现对象的数值范围。"

#End Region

#Region "W0700番台"
    Public Const MSG_W0701 As String = "未检测到说明书内的符号信息。" & vbCrLf & "只有在说明书中记录了符号信息才能和附图上的符号做比较。"
#End Region
#Region "W0800番台"
    Public Const MSG_W0800 As String = "编辑和校对附图上的符号信息时，把所有的符号标签显示在附图上。"

#End Region

#Region "W1000番台"
    Public Const MSG_W1000 As String = "（{0}行目）符号和说明之间用空格分开。"
    Public Const MSG_W1001 As String = "（{0}行目）符号的范围（～的部分）的设定不正确。"
    Public Const MSG_W1002 As String = "（{0}行目）的符号用英文和数字。"
#End Region

#Region "W1100番台"
    Public Const MSG_W1100 As String = "{0}的取得失败。"
    Public Const MSG_W1101 As String = "因错误而中断处理。"
    Public Const MSG_W1102 As String = "因超时而处理被中断。"
    Public Const MSG_W1103 As String = "因无法找到对应而数据处理被中断。"
    Public Const MSG_W1104 As String = "因数值不正确而处理被中断。"
    Public Const MSG_W1105 As String = "因网页方面的问题而处理被中断。"
    Public Const MSG_W1106 As String = "因相应项目不存在而处理被中断。"
    Public Const MSG_W1107 As String = "因无法取得对应文件而处理被中断。"
    Public Const MSG_W1108 As String = "因取消操作而处理被中断。"
    Public Const MSG_W1109 As String = "因网站工作时间之外而处理被中断。"
    Public Const MSG_W1110 As String = "无法找到与检索条件一致的部分" & vbCrLf &
                                       "请试一下检索内容的变更和词库的设定"

#End Region

    Public Const MSG_W1300 As String = "无法从本申请中读取权利要求书"
    Public Const MSG_W1301 As String = "没有文本格式的引用文献"
    Public Const MSG_W1302 As String = "已变更的构成要素的权利要求分析表的内容会丢失" & vbCrLf & "确定？"
    Public Const MSG_W1310 As String = "本申请未被读取"

    Public Const MSG_W1311 As String = "把对应{0}界面显示在前面"

    Public Const MSG_W1400 As String = "因属性设定完的区域和设定目标关键字的区域重复，无法处理"

#Region "W1500番台"
    Public Const MSG_W1500 As String = "未找到对应的HTML文件"
    Public Const MSG_W1501 As String = "因文件""{0}""不是对应文章，跳过"
    Public Const MSG_W1502 As String = "因从文件""{0}""中未找到{1}，跳过"
#End Region

#Region "W2000番台"
    Public Const MSG_W2000 As String = "还未设定{0} " & vbCrLf & "在任一位置上制作新的数据库文件"
    Public Const MSG_W2001 As String = "对应的引用文献不是文本格式"
    Public Const MSG_W2002 As String = "未能找到包含检索关键字的段落"
    Public Const MSG_W2003 As String = "未能找到"
    Public Const MSG_W2004 As String = "检索至{0}"
    Public Const MSG_W2005 As String = "图片文档""{0}""不存在 " & vbCrLf & "对数据库文件进行移动或名称更改时，与DB文件「{1}」放在相同位置请移动""{2}""文件夹或更改名称"
#End Region

#Region "W2500番台"
    ''' <summary>
    ''' {0} is the total count and {1} is the count that failed. MSG_W2501 uses the same order.
    ''' </summary>
    Public Const MSG_W2500 As String = "{0}件中的{1}件文档未能转换"
    Public Const MSG_W2501 As String = "{0}件中的{1}件文件，未能以文章数据读取"

#End Region

#Region "W3000番台"
    Public Const MSG_W3000 As String = "未输入【{0}】"
    Public Const MSG_W3001 As String = "被选段落无输入"

#End Region

#Region "W4000番台"
    Public Const MSG_W4000 As String = "在参考的Excel文件中，未能找到""{0}"""
    Public Const MSG_W4001 As String = "数据不存在"
#End Region

#Region "W5000番台"
    ''' <summary>
    ''' A seven-line body. The first line and the closing question frame a list of conditions, one
    ''' per line, with no placeholders.
    ''' </summary>
    Public Const MSG_W5000 As String = "在以下情况，有可能无法从附图中正确地提出符号" & vbCrLf &
                                       "如附图上的符号不是正方向时" & vbCrLf &
                                       "如是黑白图片" & vbCrLf &
                                       "如附图上的符号和文字不清晰时 " & vbCrLf &
                                       "如符号中含有英文小文字时" & vbCrLf &
                                       "如符号和文字太小时" & vbCrLf &
                                       "是否继续处理？"
    Public Const MSG_W5001 As String = "在以下场合，有可能无法从表中正确地提出符号" & vbCrLf &
                                        "如表的方向不是正方向时" & vbCrLf &
                                        "如表和图片为黑白时" & vbCrLf &
                                        "如表中的数值不清晰时" & vbCrLf &
                                        "如数值的后边有单位和记号等文字时" & vbCrLf &
                                        "如数值文字太小时" & vbCrLf &
                                        "是否继续进行处理？"
#End Region

#Region "W6000番台"
    Public Const MSG_W6000 As String = "未抽取符号和名称。" & vbCrLf & "确定？"
    Public Const MSG_W6001 As String = "对一个名称赋予多个标记。" & vbCrLf & "请检查蓝色文字的名称。" & vbCrLf & vbCrLf & "请将标记合写在一起（例如""10，20""），或者为一个名称赋予一个标记。"
#End Region

#Region "W8000番台"
    Public Const MSG_W8001 As String = "读取的文章中如有上标和下标文字，有可能在原文中无法正确显示。"
    Public Const MSG_W8002 As String = "要从黑白图像中提出符号。" & vbCrLf & "（{0}）" & vbCrLf & "如是黑白，有可能导致精度下降。" & vbLf & "是否继续进行处理？"
#End Region

#Region "W8500番台"
    Public Const MSG_W8500 As String = "无法连接网络。"
    Public Const MSG_W8501 As String = "连接网络时，出现错误。"
#End Region

#Region "W9000番台"
    Public Const MSG_W9001 As String = "试用期限已结束，不能继续使用。"
    Public Const MSG_W9003 As String = "使用期限已结束。" & vbCrLf &
                                       "如想继续使用请与本公司联系。" & vbCrLf &
                                       "Sample Soft株式会社" & vbCrLf &
                                       "e-mail:info@sample-soft.example"

#End Region

#End Region

#Region "Eから始まるメッセージタイトル定数"
    ''' <summary>
    ''' Titles for error dialogs. ShowErr uses TITLE_E0000, TITLE_E0001 and TITLE_E0002 for specific
    ''' exception types and TITLE_E9999 for everything else.
    ''' </summary>
    Public Const TITLE_E0000 As String = "文件格式不正确"
    Public Const TITLE_E0001 As String = "文件不存在"
    Public Const TITLE_E0002 As String = "使用中的文件"
    Public Const TITLE_E0003 As String = "文档不存在"

    Public Const TITLE_E5001 As String = "通信错误"
    Public Const TITLE_E9000 As String = "错误"
    Public Const TITLE_E9999 As String = "系统错误"
#End Region

#Region "Eから始まるメッセージ定数"
#Region "E0000番台"
    ''' <summary>
    ''' Error bodies of the E0000 group put the formatted detail, typically a path or a name, in
    ''' parentheses on a second line.
    ''' </summary>
    Public Const MSG_E0000 As String = "文件格式不正确。" & vbCrLf & "（{0}）"
    Public Const MSG_E0001 As String = "未发现文件。" & vbCrLf & "（{0}）"
    Public Const MSG_E0002 As String = "对文件的访问被拒绝。" & vbCrLf & "（{0}）"
    Public Const MSG_E0003 As String = "使用超时。"
    Public Const MSG_E0004 As String = "未发现文档。" & vbCrLf & "（{0}）"
    Public Const MSG_E0005 As String = "未能提取PDF中的数据。" & vbCrLf & "（{0}）"
    Public Const MSG_E0006 As String = "未能发现原文件。" & vbCrLf & "（{0}）"
#End Region

#Region "E1000番台"
    Public Const MSG_E1000 As String = "文件的制作中出现错误。"
#End Region

#Region "E4000番台"
    Public Const MSG_E4000 As String = "数据检测时出现错误。"
    Public Const MSG_E4001 As String = "数据登录时出现错误。"
#End Region

#Region "E5000番台"
    ''' <summary>
    ''' Fixed multi-paragraph text. The double vbCrLf leaves an empty line between the first
    ''' sentence and the contact paragraph.
    ''' </summary>
    Public Const MSG_E5001 As String = "AI引擎的通信失败。无法正确提取语句。" & vbCrLf & vbCrLf &
                                        "如果再次出现同样的问题，麻烦请与我方联系。" & vbCrLf &
                                        "如果可能的话，请将所操作的内容、界面截图以及数据发送给如下邮件，以便能早日解决。" & vbCrLf &
                                        "Sample Soft株式会社" & vbCrLf &
                                        "e-mail:info@sample-soft.example"
#End Region

#Region "E9000番台"
    Public Const MSG_E9001 As String = "尚未安装作为AI引擎的ChineseKey。" & vbCrLf & "技术术语提取的精度不佳。"
    ''' <summary>
    ''' The generic system-error body that ShowErr shows for any exception type it does not match,
    ''' and also when its own handling throws.
    ''' </summary>
    Public Const MSG_E9999 As String = "系统发生错误 。" & vbCrLf &
                                        "麻烦您请与本公司联系。" & vbCrLf &
                                        "Sample Soft株式会社" & vbCrLf &
                                        "e-mail:info@sample-soft.example"
#End Region

#End Region
#Region "メッセージ関連列挙体"
    ''' <summary>
    ''' Dialog kind chosen by callers of ShowMsg. The explicit and implicit values are INF 0, QUERY
    ''' 1, QUERY_YN 2, QUERY_YNC 3, WAR 4, ERR 5 and WQUERY 6.
    ''' </summary>
    Public Enum MSG_TYPE
        INF = 0
        QUERY = 1
        QUERY_YN
        QUERY_YNC
        WAR
        [ERR]
        WQUERY
        ' 呼出し側の別名（お知らせ・停止・情報）
        NOTICE = INF
        ''' <summary>
        ''' stp is an alias equal to ERR (5). Since the Select Case in ShowMsg has no explicit ERR
        ''' case, both ERR and stp fall to Case Else and get the Error icon.
        ''' </summary>
        stp = [ERR]
        ''' <summary>
        ''' Information and NOTICE both equal INF (0), so Select Case treats them exactly like INF
        ''' and shows the Information icon with an OK button.
        ''' </summary>
        Information = INF
    End Enum
#End Region

#Region "メッセージ関連Public関数"
    ''' <summary>
    ''' MessageBox.Showのラッパー関数
    ''' </summary>
    ''' <param name="msgType">エラーレベル列挙体MSG_TYPE</param>
    ''' <param name="strTitle">タイトル文字列</param>
    ''' <param name="strMsg">エラーメッセージ文字列フォーマット</param>
    ''' <param name="args">エラーメッセージフォーマットパラメータ文字列配列(可変引数)</param>
    ''' <returns>DialogResult</returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function ShowMsg(ByVal msgType As MSG_TYPE, ByVal strTitle As String, ByVal strMsg As String, ByVal ParamArray args() As String) As DialogResult
        ' Passing Nothing as the owner sends the call down ShowMsg's non-Form branch, where the
        ' box is shown with no owner.
        Return ShowMsg(Nothing, msgType, strTitle, strMsg, args)
    End Function

    ''' <summary>
    ''' MessageBox.Showのラッパー関数
    ''' </summary>
    ''' <param name="wOwner">親Windowオブジェクト</param>
    ''' <param name="msgType">エラーレベル列挙体MSG_TYPE</param>
    ''' <param name="strTitle">タイトル文字列</param>
    ''' <param name="strMsg">エラーメッセージ文字列フォーマット</param>
    ''' <param name="args">エラーメッセージフォーマットパラメータ文字列配列(可変引数)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function ShowMsg(ByVal wOwner As IWin32Window, ByVal msgType As MSG_TYPE, ByVal strTitle As String, ByVal strMsg As String, ByVal ParamArray args() As String) As DialogResult
        ' Defaults are the OK button, no icon and Button1. Every Select Case branch sets the icon,
        ' so None is only an initial value.
        Dim msgResult As DialogResult
        Dim msgButtons As MessageBoxButtons = MessageBoxButtons.OK
        Dim msgDefBtn As MessageBoxDefaultButton
        Dim msgIcon As MessageBoxIcon = MessageBoxIcon.None
        ' Button1 stays the default for the INF, WAR and error kinds, which show only OK. The
        ' question kinds override it below.
        msgDefBtn = MessageBoxDefaultButton.Button1

        'パラメータ情報を設定する
        strMsg = clsUtil_CW.GetStringFormat(strMsg, args)

        'エラーコードに応じた表示を判定する
        Select Case msgType
            ' The information kind keeps the single OK button and only changes the icon.
            Case MSG_TYPE.INF
                msgIcon = MessageBoxIcon.Information
            Case MSG_TYPE.WAR
                msgIcon = MessageBoxIcon.Warning
            ' With OKCancel, Button2 is Cancel. The default answer to Enter is therefore the one
            ' that does not proceed.
            Case MSG_TYPE.QUERY
                msgIcon = MessageBoxIcon.Question
                msgButtons = MessageBoxButtons.OKCancel
                msgDefBtn = MessageBoxDefaultButton.Button2
            ' With YesNo, Button2 is No. Callers test the returned DialogResult against Yes to
            ' proceed.
            Case MSG_TYPE.QUERY_YN
                msgIcon = MessageBoxIcon.Question
                msgButtons = MessageBoxButtons.YesNo
                msgDefBtn = MessageBoxDefaultButton.Button2
            ' With YesNoCancel, Button3 is Cancel. This gives a third outcome, which callers
            ' distinguish from No by the returned DialogResult.
            Case MSG_TYPE.QUERY_YNC
                msgIcon = MessageBoxIcon.Question
                msgButtons = MessageBoxButtons.YesNoCancel
                msgDefBtn = MessageBoxDefaultButton.Button3
            ' Same buttons and default as QUERY, but with the Warning icon, for confirmations of
            ' risky actions.
            Case MSG_TYPE.WQUERY
                msgIcon = MessageBoxIcon.Warning
                msgButtons = MessageBoxButtons.OKCancel
                msgDefBtn = MessageBoxDefaultButton.Button2
            ' Catches ERR (and its alias stp) and any other integer cast to MSG_TYPE. All of them
            ' get the Error icon with a single OK button.
            Case Else
                msgIcon = MessageBoxIcon.Error
        End Select


        ' TypeOf returns False for Nothing, so a missing owner takes the Else branch below rather
        ' than this one.
        If TypeOf wOwner Is Form Then
            Dim dlgMessageParent As Form = DirectCast(wOwner, Form)

            ' メッセージの親フォームが破棄されているか、非表示の時は単純表示
            If clsUtil_CW.IsFormClosed(dlgMessageParent) OrElse dlgMessageParent.Visible = False Then
                ' A disposed or hidden parent would be a poor owner for the box, so it is shown
                ' without one. IsFormClosed is checked first because OrElse then skips reading
                ' Visible.
                msgResult = MessageBox.Show(strMsg, strTitle, msgButtons, msgIcon, msgDefBtn)
            Else
                'メッセージボックスの親を前面に出す
                If (dlgMessageParent.WindowState = FormWindowState.Minimized) Then
                    ' Restoring a minimized parent before showing the box keeps the modal box from
                    ' belonging to a window the user cannot see.
                    dlgMessageParent.WindowState = FormWindowState.Normal
                End If
                ' Activate brings the parent to the foreground so the owned box appears on top of
                ' it rather than behind other windows.
                dlgMessageParent.Activate()
                ' Passing the Form as owner makes the box modal to that form and centres it
                ' relative to the form.
                msgResult = MessageBox.Show(dlgMessageParent, strMsg, strTitle, msgButtons, msgIcon, msgDefBtn)
            End If
        Else '親がWindows.Form以外のIntPtrの場合
            ' もしくは親がない場合
            ' Mono's message box takes only this program's windows as owner and throws on any other handle (the
            ' desktop's 0, the add-in's window that the document import (ImportDocData) passes): such a box is shown unowned.
            If wOwner IsNot Nothing AndAlso Control.FromHandle(wOwner.Handle) Is Nothing Then wOwner = Nothing
            ' At this point wOwner is either Nothing or a handle that maps to a control of this
            ' program. MessageBox.Show with a Nothing owner shows an unowned box.
            msgResult = MessageBox.Show(wOwner, strMsg, strTitle, msgButtons, msgIcon, msgDefBtn)
        End If

        ' The caller receives the pressed button, for example DialogResult.Yes or
        ' DialogResult.Cancel. For the OK-only kinds the result is normally OK.
        Return msgResult
    End Function

    ''' <summary>
    ''' エラー検出時のショートカット用関数
    ''' </summary>
    ''' <param name="strFuncName">呼び出し元の関数名</param>
    ''' <param name="ex_">キャッチした例外</param>
    ''' <remarks></remarks>
    Public Overloads Shared Sub ShowErr(ByVal strFuncName As String, ByVal ex_ As Exception)
        ' Delegates to the owner-aware overload with no owner, so the resulting box is unowned.
        ShowErr(Nothing, strFuncName, ex_)
    End Sub

    ''' <summary>
    ''' エラー検出時のショートカット用関数
    ''' </summary>
    ''' <param name="wOwner">親Windowオブジェクト</param>
    ''' <param name="strFuncName">呼び出し元の関数名</param>
    ''' <param name="ex_">キャッチした例外</param>
    ''' <remarks></remarks>
    Public Overloads Shared Sub ShowErr(ByVal wOwner As IWin32Window, ByVal strFuncName As String, ByVal ex_ As Exception)
        ' Any exception thrown while logging or showing the first message is caught below, and the
        ' generic system-error box is shown instead. If that fallback box itself throws, the
        ' exception leaves ShowErr. A Nothing ex_ fails at GetType and also ends in the fallback
        ' box.
        Try
            Dim msg As String

            ' Compares Type objects for equality, so only the exact listed types match. A subclass
            ' of one of these exceptions goes to Case Else and is logged as a system error.
            Select Case ex_.GetType
                'アクセスデータベースが存在しなかった場合
                Case GetType(clsPatStory_Exception_CW.MDBNotFoundException)
                    ' For the known exception types, the exception's Message becomes the body
                    ' text, and no log entry is written. Message is used as the format string with
                    ' no args.
                    ShowMsg(wOwner, MSG_TYPE.ERR, TITLE_E0001, ex_.Message)
                    Exit Sub

                    ' アクセスデータベースが使用中だった場合
                Case GetType(clsPatStory_Exception_CW.MDBLockedException)
                    ' A locked database is shown at warning level rather than error, with the
                    ' "database in use" title.
                    ShowMsg(wOwner, MSG_TYPE.WAR, TITLE_W0000, ex_.Message)
                    Exit Sub

                    'ファイルが利用できなかった場合
                Case GetType(clsPatStory_Exception_CW.FileNotAvailableException)
                    ' The file-unavailable case and the Excel case below share the same title and
                    ' error level.
                    ShowMsg(wOwner, MSG_TYPE.ERR, TITLE_E0000, ex_.Message)
                    Exit Sub

                Case GetType(clsPatStory_Exception_CW.ExcelNotAvailableException)
                    ShowMsg(wOwner, MSG_TYPE.ERR, TITLE_E0000, ex_.Message)
                    Exit Sub

                ' This is clsPatStory_Exception_CW.FileNotFoundException, not
                ' System.IO.FileNotFoundException. Because types are compared exactly, a System.IO
                ' exception of that name reaches Case Else.
                Case GetType(clsPatStory_Exception_CW.FileNotFoundException)
                    ShowMsg(wOwner, MSG_TYPE.ERR, TITLE_E0001, ex_.Message)
                    Exit Sub

                    ' ファイル使用中エラーの時、表示文字列を設定する
                Case GetType(clsPatStory_Exception_CW.FileUsingOtherProcessException)
                    ' Uses the "file in use" title. The body comes from the exception's own
                    ' Message.
                    ShowMsg(wOwner, MSG_TYPE.ERR, TITLE_E0002, ex_.Message)
                    Exit Sub

                ' Every unrecognised exception type takes this path. The full ToString, including
                ' type, message and stack, goes to the log under the caller's name, while the user
                ' sees only the generic text.
                Case Else
                    msg = clsLog_CW.WriteLog(strFuncName, clsLog_CW.ERR_LEVEL.ERR, ex_.ToString)
                    ' The generic body takes no placeholders, so no args are passed. The exception
                    ' details appear only in the log.
                    ShowMsg(wOwner, MSG_TYPE.ERR, TITLE_E9999, MSG_E9999)
                    Exit Sub
            End Select


        Catch ex As Exception
            ' 例外発生時
            ShowMsg(wOwner, MSG_TYPE.ERR, TITLE_E9999, MSG_E9999)
        End Try
    End Sub

#End Region

End Class
