Imports System.Windows
Imports System.Windows.Media
Imports CyvoTo
''' <summary>
''' The enums, constants and small classes the other pieces of 模板 use. Enum members that stand under
''' two names in the parts (an older and a newer name for one thing) share one value.
''' </summary>
Partial Public Class 模板

    ''' <summary>
    ''' What an event carries: the id of its subject, a sequence number and a text (often JSON).
    ''' </summary>
    Public Class 事件内容
        Public Property 编号 As Long
        Public Property 序号 As Integer
        Public Property 信息 As String = ""
        Public Sub New()
        End Sub
        Public Sub New(编号 As Long, Optional 信息 As String = "")
            Me.编号 = 编号
            Me.信息 = 信息
        End Sub
        Public Sub New(编号 As Long, 序号 As Integer, 信息 As String)
            Me.New(编号, 信息)
            Me.序号 = 序号
        End Sub
    End Class

    ''' <summary>
    ''' Selection state of an editable element. An element starts 可选, so its drag frame works until
    ''' someone sets it 待选 or 无.
    ''' </summary>
    Public Enum 选态
        无
        可选
        待选
    End Enum
    Public Class 选择态
        Public Enum 态
            无 = 模板.选态.无
            可选 = 模板.选态.可选
            待选 = 模板.选态.待选
        End Enum
        ''' <summary>In a group (ED_LIP's 一次整组): 未选 a candidate, 已选 picked; a lone element is 无 and shows its frame.</summary>
        Public Enum 值
            无
            未选
            已选
        End Enum
        Public Property 选态 As 态 = 态.可选
        Public Property 选值 As 值 = 值.无
    End Class

    Public Class 附加内容
        Public Property 标号 As Integer
        Public Property 内容 As String = ""
    End Class

    Public Class 生成打印
        Public Property DPI As Integer = 300
    End Class

    Public Class 属性控件
    End Class

    Public Class 常量
    End Class

    ''' <summary>
    ''' Folders beside the program for saved shapes and modules.
    ''' </summary>
    Public Class 地址库
        Public Shared ReadOnly Property 图形地址 As String = AppDomain.CurrentDomain.BaseDirectory & "我的字帖\图形\"
        Public Shared ReadOnly Property 模块地址 As String = AppDomain.CurrentDomain.BaseDirectory & "我的字帖\模块\"
    End Class

    Public Class 字体库
        Public Shared ReadOnly Property 楷体 As New FontFamily("楷体")
        Public Shared ReadOnly Property 正楷 As New FontFamily("华文楷体, 楷体")
        Public Shared ReadOnly Property 行书 As New FontFamily("华文行楷, 楷体")
        Public Shared ReadOnly Property 行楷 As New FontFamily("华文行楷, 楷体")
        Public Shared ReadOnly Property 隶书 As New FontFamily("隶书, 楷体")
        Public Shared ReadOnly Property 雅黑 As New FontFamily("微软雅黑")
        Public Shared ReadOnly Property 宋体 As New FontFamily("宋体")
        Public Shared ReadOnly Property 手输 As New FontFamily("手写字, 楷体")
        Public Shared ReadOnly Property 控笔 As New FontFamily("楷体")
        Public Shared ReadOnly Property M图标 As New FontFamily("FontAwesome")
    End Class

    Public Class 字库
        Public Shared ReadOnly Property 拼音 As New FontFamily("拼音, 楷体")
        Public Shared ReadOnly Property 单笔 As FontFamily = If(FontLib.笔画, New FontFamily("楷体"))
        Public Shared ReadOnly Property 默认字体 As New FontFamily("默认字体")
        Public Shared ReadOnly Property M图标 As FontFamily = 字体库.M图标
        ''' <summary>
        ''' A font from a file: the first family in it, or 默认字体 when the file holds none.
        ''' </summary>
        Public Shared Function 其他(路径 As String) As FontFamily
            Return If(Fonts.GetFontFamilies(路径).FirstOrDefault(), 默认字体)
        End Function
    End Class

    ''' <summary>
    ''' 汉字: the 82 pen-control shapes (entry n is the grid KB_* at the same index of PathDige); 独体字:
    ''' characters of one part, which name a grid of their own; 部首 and 笔划: the radicals and strokes
    ''' offered for input.
    ''' </summary>
    Public Class 文字库
        Public Shared ReadOnly Property 汉字 As List(Of String) = Enumerable.Range(&HE000, 82).Select(Function(i) ChrW(i).ToString).ToList()
        Public Const 独体字 As String = "一乙二十丁厂七卜八人入儿几九刁了刀力乃又三干于亏工土士才下寸大丈与万上小口山巾千乏川个么久丸夕凡及广亡门丫义之尸己已巳弓子卫也女飞刃习叉马乡丰王开井天夫元无云专丐五支不太犬区历友尤匹车巨牙屯戈比互切瓦止少曰日中贝冈内水见午牛手气毛壬升夭长仁什片仆化仇币仍仅斤爪反介父从仑今凶分乏公仓月氏勿欠风丹匀乌勾凤六文亢方火为斗忆计订户认冗讥心尺引丑巴孔队办以允予劝双书幻玉刊未末示击打巧正扑卉扒功扔去甘世古节本术可丙左厉石右布夯戊龙平灭轧东卡北占凸卢业旧帅归目旦且叮叶甲申号电田由只叭史央兄叽叼叫叩叨另叹冉皿凹囚四生矢失乍禾丘付仗代仙们仪白仔他斥瓜乎丛令用甩印尔乐句匆册卯犯外处冬鸟务包饥主市立冯玄闪兰半汁汇头汉宁穴它讨写让礼训议必讯记永司尼民弗弘出辽奶奴召加皮边孕发圣对台矛纠母幼丝"
        Public Const 部首 As String = "一丨丿丶乙十厂匚卜冂八人勹儿匕几亠冫冖讠卩阝刀力又厶廴干工土士艹寸廾大尢弋小口囗山巾彳彡夕夂广门宀辶彐尸己弓子屮女飞马幺巛王无韦木支犬歹车牙戈比瓦止攴日贝水见牛手气毛长片斤爪父月氏欠风殳文方火斗户心毋示甘石龙业目田罒皿生矢禾白瓜鸟疒立穴疋皮癶矛耒老耳臣西而页至虍虫肉缶舌竹臼自血舟色齐衣羊米聿艮羽糸麦走赤豆酉辰豕卤里足邑身釆谷豸龟角言辛青卓雨非齿黾隹阜金鱼隶革面韭骨香鬼食音首髟鬲高黄麻鹿鼎黑黍鼓鼠鼻龠"
        Public Const 笔划 As String = "㇀㇁㇂㇃㇄㇅㇆㇇㇈㇉㇊㇋㇌㇍㇎㇏㇐㇑㇒㇓㇔㇕㇖㇗㇘㇙㇚㇛㇜㇝㇞㇟㇠㇡㇢㇣"
    End Class

    ''' <summary>
    ''' Parameters of the tracer for an image turned into a vector.
    ''' </summary>
    Public Class 采集器
        Public Property 阈值 As Integer = 128
        Public Property 公差 As Double = 0.2
        Public Property 角阈 As Integer = 1
        Public Property 忽略 As Integer = 2
        Public Property 歧意 As Integer
    End Class

    ''' <summary>
    ''' The image a vector is traced from: its file, the traced path data, the region and scale used.
    ''' </summary>
    Public Class 矢量源
        Public Property 图片 As String = ""
        Public Property 数据 As String = ""
        Public Property 区域 As Rect = New Rect(0, 0, 1024, 1024)
        Public Property 缩放 As Double = 1
        Public Property 采集 As New 采集器
    End Class

    ''' <summary>
    ''' Which pages an element appears on (类型, with 该页 or the list 页码) and where its content comes
    ''' from (模式): 统一 shares one content, 分页 pages it, 单独 takes each page's own from 补充.
    ''' </summary>
    Public Class 页码扩展
        Public Property 类型 As 扩展类型 = 扩展类型.全部页
        Public Property 模式 As 内容模式 = 内容模式.统一
        Public Property 总页 As New 页数
        Public Property 补充 As New List(Of 补充页)
        Public Property 该页 As Integer = 1
        Public Property 页码 As String = ""

        Public Class 页数
            Public Property 当前 As Integer = 1
            Public Property 总页 As Integer = 1
            Public Property 字形 As 数字类型 = 数字类型.阿拉伯数字
            Public Property 格式 As String = "X"
        End Class

        ''' <summary>
        ''' The content of one page in 单独 mode. The 赋值 methods write one card at its 编号 (or column),
        ''' growing 字卡 with empty cards as needed.
        ''' </summary>
        Public Class 补充页
            Public Property 页码 As Integer = 1
            Public Property 文字 As String = ""
            Public Property 字卡 As New List(Of Card)
            Public Property 图源 As String = ""
            Public Property 区域 As Rect = Rect.Empty
            Public Property 矢源 As New 矢量源

            Private Function 格(n As Integer) As Card
                For i = 字卡.Count To n
                    字卡.Add(New Card With {.编号 = i})
                Next
                Return 字卡(n)
            End Function
            Public Sub 读音赋值(C As Card)
                格(C.编号).读音 = C.读音
            End Sub
            Public Sub 散点赋值(C As Card)
                格(C.编号).汉字 = C.汉字
                格(C.编号).点阵 = C.点阵
            End Sub
            Public Sub 笔势赋值(C As Card)
                格(C.编号).汉字 = C.汉字
                格(C.编号).笔势 = C.笔势
            End Sub
            Public Sub 解析赋值(C As Card)
                格(C.编号).汉字 = C.汉字
                格(C.编号).解析 = C.解析
            End Sub
            ''' <summary>One card per character of 文字, in order.</summary>
            Public Sub 文字转字卡()
                字卡 = 文字.Select(Function(c, i) New Card With {.编号 = i, .汉字 = c.ToString}).ToList()
            End Sub
            Public Sub 字卡赋值(C As Card, 列 As Integer)
                格(列)
                字卡(列) = C
                文字 = String.Concat(字卡.Select(Function(x) If(x.汉字 = "", " ", x.汉字)))
            End Sub
        End Class

        ''' <summary>
        ''' The supplement of page 页 (the current page when omitted), added empty when missing, so what is
        ''' written to it stays.
        ''' </summary>
        Public Function 提取(Optional 页 As Integer = 0) As 补充页
            If 页 <= 0 Then 页 = 总页.当前
            Dim i = 补充.FindIndex(Function(x) x.页码 = 页)
            If i >= 0 Then Return 补充(i)
            Dim p As New 补充页 With {.页码 = 页}
            补充.Add(p)
            Return p
        End Function

        ''' <summary>
        ''' Puts 页's supplement in place of the one with the same 页码, or adds it.
        ''' </summary>
        Public Sub 追加(页 As 补充页)
            Dim i = 补充.FindIndex(Function(x) x.页码 = 页.页码)
            If i >= 0 Then 补充(i) = 页 Else 补充.Add(页)
        End Sub

        Public Enum 扩展类型
            当前页 = 0
            全部页 = 1
            奇数页 = 2
            偶数页 = 3
            自定义 = 4
            其他页 = 5
            无 = 6
            全文用 = 7
            他页 = 8
            总页 = 9
            单页 = 10
            双页 = 11
            指定 = 12
            与本页相同 = 13
            独立 = 14
            其他 = 15
            自定页 = 自定义
            所有页 = 全部页
            该页 = 当前页
            自定 = 自定义
            本页 = 当前页
            自定义页 = 自定义
            当前 = 当前页
            所有 = 全部页
            奇数 = 奇数页
            偶数 = 偶数页
            奇页 = 奇数页
            偶页 = 偶数页
        End Enum
        Public Enum 内容模式
            统一 = 0
            单独 = 1
            分页 = 2
            折叠页码 = 3
            直接 = 4
            渐变 = 5
            附加页 = 6
            仅内容 = 7
            独自 = 单独
            内容统一 = 统一
            分页文本 = 分页
            分开 = 单独
            单页独立 = 单独
            补充 = 单独
            补充页 = 单独
            通用 = 统一
            普通 = 统一
        End Enum
    End Class

    ''' <summary>
    ''' Values the callers send as raw numbers are fixed: 1 page reload, 29/45 the pen and structure pickers,
    ''' 84/94/130/138 the grid adjusters, 142/144/145 the label list, 165-212 the control rows, 208-210 the input button.
    ''' </summary>
    Public Enum 单元事件
        无 = 0
        显示提示 = 2
        返回行列 = 3
        通用文本 = 4
        特格位移 = 5
        机构对齐 = 6
        笔画录入 = 7
        实时流值接入 = 8
        手写选择 = 9
        锁定控件 = 10
        整体输入 = 11
        取消多选 = 12
        部首选择 = 13
        拖动显示 = 14
        拖动隐藏 = 15
        笔画选择 = 16
        部分输入 = 17
        背景颜色 = 18
        单元输入 = 19
        解析设置 = 20
        表格位移 = 21
        控笔选择 = 29
        拼音选择 = 22
        文字透明 = 23
        底格透明 = 24
        底格样式 = 25
        修改总页 = 26
        跳转 = 27
        图片设置 = 28
        更多底格 = 30
        结构选择 = 45
        组词选择 = 31
        散点设置 = 32
        区块设置 = 33
        一次多选 = 34
        多选减一 = 35
        一次整组 = 36
        显示全部 = 37
        加载汉字 = 38
        加载部首 = 39
        加载拼音 = 40
        加载字母 = 41
        加载笔画 = 42
        加载控笔 = 43
        加载图片 = 44
        加载笔顺 = 46
        字符字号 = 47
        底格设计器 = 48
        边框粗细 = 49
        同步 = 50
        内容更新选中单元 = 51
        插入 = 144
        一览全部 = 52
        控件锁定状态变化 = 200
        向上追加笔顺 = 53
        显示二值化图片 = 54
        导出图片 = 55
        导出清单PDF = 56
        多图生成 = 57
        非机构版 = 58
        单元例字 = 59
        单元描红 = 60
        单元空心 = 61
        单元散点 = 62
        单元区块 = 63
        单元空白 = 64
        单元默认 = 65
        插入回字 = 66
        插入米字 = 67
        插入田字 = 68
        插入方格 = 69
        自制底格 = 70
        载入底格 = 71
        读取完毕 = 72
        造句输入 = 73
        修改图像 = 74
        笔势设置 = 75
        选择笔画 = 76
        图片单元 = 77
        一次整列 = 78
        一次整行 = 79
        选择拼音 = 80
        默认字体 = 81
        手写字体 = 82
        加载字体 = 83
        系统字体 = 85
        返回总页 = 86
        部首选字 = 87
        修改图源 = 88
        字母选择 = 89
        拼音切换 = 90
        获取焦点 = 91
        失去焦点 = 92
        放弃该组 = 93
        流文输入 = 95
        文件打开 = 96
        文件保存 = 97
        设置对齐窗口 = 98
        文本图像生成 = 99
        文件加载 = 100
        删除 = 101
        图标控制 = 102
        笔势的选用 = 103
        属性控制 = 104
        笔画信息 = 105
        信息传递 = 106
        图片内容 = 107
        再次提示 = 108
        添加文字 = 109
        已更新单元 = 110
        清理控笔 = 111
        加载默认 = 112
        加载例字 = 113
        加载描红 = 114
        首行缩进 = 115
        加载散点 = 116
        加载解析 = 117
        加载笔势 = 118
        缩小图片 = 119
        更新属性 = 120
        文字颜色 = 121
        底格颜色 = 122
        自定底格 = 123
        自定义底格设计 = 124
        笔顺区间 = 125
        删除选择的所有设定 = 126
        删除全部单元设定 = 127
        删除页面所有单元设定 = 128
        复制规则 = 129
        内容属性 = 131
        重载板面 = 1
        删除单元 = 132
        隐藏单元 = 133
        文素转换 = 134
        主题切换 = 135
        重命名 = 165
        流文格式 = 136
        底格设计 = 137
        底格增设 = 139
        底格名称 = 140
        文字指令 = 142
        入格文字 = 141
        改字 = 143
        更改字帖 = 146
        绑定图形 = 147
        背布透明 = 148
        图片在右 = 149
        解析 = 150
        拼音 = 151
        控件_应用 = 152
        打开底格设计器 = 153
        底格改名 = 154
        载入自定 = 155
        基础版 = 156
        模件 = 157
        选择底格 = 158
        点击查看样式 = 159
        升级闲置版 = 160
        编辑单字 = 161
        移除 = 145
        一次一字 = 162
        矢画图像 = 163
        插入图片 = 164
        选择图片 = 166
        更多关联 = 167
        关联加入 = 168
        Lost_Click = 169
        关联取消 = 170
        关联undo = 171
        调用关联设置 = 172
        模组格子颜色改变 = 173
        多选追加 = 174
        呈选加入 = 175
        呈选取消 = 176
        多选减去 = 177
        向下追加笔顺 = 178
        笔顺上移 = 179
        笔顺下移 = 180
        选择录入 = 181
        模板文件载入 = 182
        编号导入 = 183
        编号录入 = 184
        基本属性变化 = 185
        锦囊 = 186
        置换 = 187
        录入框 = 130
        无卡录入 = 188
        汉字选择 = 189
        查看字卡 = 190
        创建字卡 = 191
        选择字卡 = 192
        部首录入 = 193
        矢量更改 = 194
        转有 = 195
        转无 = 196
        画笔_触笔 = 197
        方格中勾 = 198
        方格小勾 = 205
        工字格子 = 206
        日字格子 = 211
        云字格子 = 213
        字体系统 = 214
        竖排序号 = 215
        田格 = 216
        偏红井字 = 217
        空心字样 = 218
        条形字样 = 219
        远字样式 = 220
        井字样式 = 221
        米字样式 = 222
        使用直列 = 223
        调整格子 = 84
        调整字色 = 224
        字号变化 = 225
        调整格色 = 226
        调整背景 = 227
        调整描透 = 228
        修正格透 = 229
        调整属性 = 230
        调整位移 = 94
        更改笔划 = 231
        更总叠加 = 232
        调整边框 = 233
        默认规则 = 234
        删除格子 = 235
        清除格子 = 236
        减减列格 = 138
        删除控件 = 199
        控件状态变化 = 207
        控件改名 = 212
        控件置顶 = 201
        控件置底 = 202
        控件上移 = 203
        控件下移 = 204
        进入控件设置 = 237
        打开数据 = 209
        更改 = 208
        编辑 = 210
        字根选择 = 238
        添加笔 = 239
        添加部首 = 240
        底格尺寸设置 = 241
        进入元素 = 242
        元素粘贴 = 243
        左键单击 = 244
        切换控件显隐 = 245
        滚动到指定控件 = 246
        添加图片 = 247
        消息 = 248
        删除图片 = 249
        返回预览 = 250
        单击 = 251
        关闭 = 252
        显示纸张信息 = 253
        [Select] = 254
        MoveRight = 255
        MoveRight_Select = 256
        优先选择 = 257
        翻页 = 258
        垂直布局 = 259
        放入 = 260
    End Enum
    Public Enum 内容类型
        文本 = 0
        图片 = 1
        控笔 = 5
        部首 = 6
        笔画 = 7
        拼音 = 11
        字母 = 13
        笔划 = 2
        手写 = 3
        词组 = 4
        汉字笔画 = 8
        矢量 = 9
        拼音和数字字母 = 10
        部首集 = 12
        笔顺 = 14
        笔画0 = 15
        未知 = 16
        偏旁集 = 17
        部首20221109 = 18
        旁注内容 = 19
        文件 = 20
        手本 = 21
        汉字图片 = 22
        默认 = 23
        汉文 = 24
        扩展 = 25
        竖排序号 = 26
        田格 = 27
        井格 = 28
        空心 = 29
        条形 = 30
        远字 = 31
        井字 = 32
        米字 = 33
        直列 = 34
        部首笔画 = 35
        部首笔画输入 = 36
        英文 = 37
        字 = 38
        格 = 39
        单词 = 40
        字体 = 41
        嵌字 = 42
        汉字手写 = 43
        选项 = 44
        文段 = 45
        分析 = 46
        批注 = 47
        文框 = 48
        图框 = 49
        底图 = 50
        半透 = 51
        手写体 = 52
        单笔拆解 = 53
        笔顺拆解 = 54
        控件 = 55
        单体字 = 56
        汉字 = 文本
    End Enum
    Public Enum 实心字样
        空心字 = 0
        实心字 = 1
        散点字 = 2
        空白字 = 3
        区块字 = 4
        解析字 = 5
        默认字 = 6
        示例字 = 7
        描红字 = 8
        半透字 = 9
        笔势字 = 10
        无 = 11
        M描红 = 12
        图片 = 13
        笔画 = 14
        空心字样 = 15
        透明 = 16
        M透明描红 = 17
        _03铁线 = 18
        颜色笔画 = 19
        实心字样 = 20
        例红 = 21
        红字 = 22
        白描 = 23
        描字 = 24
        正宋 = 25
        空心 = 空心字
        描红 = 描红字
        解析 = 解析字
        例字 = 示例字
        空白 = 空白字
        散点 = 散点字
        实心 = 实心字
        笔势 = 笔势字
    End Enum
    Public Enum 操作类型
        无
        属性
        锁定
        拖动
        新建
        复制
        添加
        删除
        有底字
        坐标
        修改文本
        增加
        置顶
        移出
        解锁
        上层
        下层
        置底
        进入
        手写字
        仅解析
        仅散点
        仅笔势
        双击
        单击
        角度
        辞典
        单元JSON
        图片信息
        删除字卡
        读取条目
        确认解析
        使用解析
        创建字库
        创建新控件
        进入属性设置
        编辑格子
        进入排版设置
        进入文特方格设置
        重载数据
        添加图形
        增加文本
        选择
        优先选择
        全局选择上色
    End Enum
    Public Enum 操作对象
        全部
        表格样式
        透明
        表格
        样式
        尺寸
        角度
        重绘
        通道
        文字
        图元
        状态
        其他
        内容
        描红
        属性
        旋转
        部件
        例字
        空心
        解析
        空白
        采集
        图片
        对象单元
        位置控制
        色彩
        改色
        主要对象
        位置
        背景
        笔势
        矢量化
        保存
        背色
        彩背
        布局
        标注
        笔顺
        方向控制
        文字控制
        组件
        表格位置
        单元内容
        结构
        底颜色
        器标
        图源
        信号
        页面_图元
        文字样式
        文字内容
        主体内容
        单元图片
        转动
    End Enum
    Public Enum 控件类型
        未知
        图片
        表格
        图元
        笔顺
        文本
        矢图
        模组
        排列网格
        SignTxt
        图形
        特格
        SignImg
        写段
        格式化框
        时间框
        图片框
        代码框
        页码
        单元格
        空格子
        关联
        表格分页
        文字列 = 表格
        文字 = 文本
        笔顺列 = 笔顺
        线框 = 图元
        笔顺格 = 笔顺
        文本框 = 文本
        模块 = 模组
        文字格 = 表格
        多边形 = 图元
        矢量图 = 矢图
        文特格 = 特格
        模板 = 模组
    End Enum
    Public Enum 锁定状态
        可调
        底格
        锁定
        已锁定
        空白
        背景
        事件
        可手动调
        默认
        不可调
        字号不可改变
        锁定汉字
    End Enum
    Public Enum 重复类型
        一次 = 0
        首字重复 = 1
        整篇文字 = 2
        循环 = 3
        整篇 = 4
        跟写重复 = 5
        拼音间隔 = 6
        顺序 = 7
        单行 = 8
        行 = 9
        无重复 = 10
        单格重复 = 11
        一行多栏 = 12
        全页不重复 = 13
        单页不重复 = 14
        第二单元 = 15
        显示整篇 = 16
        可调 = 17
        跟写语汇 = 18
        顺排 = 19
        拼音中心 = 20
        连续换行 = 21
        不重复 = 22
        全文重复 = 23
        连续列格 = 24
        逐格跳过 = 25
        逐字重复 = 26
        单字重复 = 27
        每单元重复 = 28
        整篇重复 = 整篇
        单次 = 一次
        例字跟写 = 跟写重复
    End Enum
    Public Enum 单元选项
        拼音
        _拼音
        _部首
        部首
        _笔数
        笔数
        _笔划
        笔划
        例字
        笔顺
        _结构
        _繁体
        结构
        繁体
        原字
        名称
        示例
        二维码
        一字加一空
        每行四字
        组词
    End Enum
    Public Enum 笔画形态
        例字
        递加
        底加
        追加
        叠加
        前加
        空加
        单笔
        默认
        描笔
        毛笔
    End Enum
    Public Enum 叠加形态
        空白
        临摹
        叠加
        追加
        前加
        虚空
        重复
        前空
    End Enum
    Public Enum 留白状态
        空白
        占位
        留白
        显示
        隐藏
    End Enum
    Public Enum 文本类型
        临时 = 0
        组词 = 1
        页码 = 2
        拼音 = 3
        部首 = 4
        结构 = 5
        笔数 = 6
        起行 = 7
        文本 = 8
        标注 = 9
        普通字 = 10
        编号 = 11
        常规 = 文本
    End Enum
    Public Enum 流式排列
        左右上下 = 0
        上下左右 = 1
        右左上下 = 2
        上下右左 = 3
        右左下上 = 4
        上下 = 5
        左起 = 6
        流向上 = 7
        顺流向下 = 8
        水平 = 9
        垂直 = 10
        右起 = 11
        止处回头 = 12
        网格 = 13
        左右_上下 = 左右上下
        左起纵向 = 上下左右
        左起_纵向 = 上下左右
        右起纵向 = 上下右左
        右起_纵向 = 上下右左
    End Enum
    Public Enum 背景样式
        全否 = 0
        全部 = 1
        交替 = 2
        反交 = 3
        首列 = 4
        奇列 = 5
        偶列 = 6
        首行 = 7
        奇行 = 8
        偶行 = 9
        均满 = 10
        反差 = 11
        纯色 = 12
        无 = 全否
        均无 = 全否
    End Enum
    Public Enum 字卡类型
        音字同步
        汉字可调
        拼音可调
    End Enum
    Public Enum 字卡子类
        汉字
        拼音
        笔画
        部首
        结构
        组词
    End Enum
    Public Enum 从属类型
        固定
        自由
    End Enum
    Public Enum 内容属性
        独立内容
        原始内容
        原始
        调用
    End Enum
    Public Enum 内容位置
        中中
        左中
    End Enum
    Public Enum 布局
        横向堆栈
        横向流式
    End Enum
    Public Enum 水平布局
        偏左
        靠左对齐
        水平对齐
        偏右
        靠右对齐
    End Enum
    Public Enum 垂直布局
        居中
        靠上对齐
        垂直对齐
        偏上
        偏下
        靠下对齐
    End Enum
    Public Enum 数字类型
        阿拉伯数字
        罗马数字
        中文数字
        汉字数字 = 中文数字
    End Enum
    Public Enum 笔顺行式
        复行
        单行
        递加
        叠加
    End Enum
    Public Enum 鼠标动作
        无
        单击
        双击
        双击打开
        单击打开
        点击标题
        点击 = 单击
    End Enum
    Public Enum 分页类型
        常数分页
        字符分页
        标准分页
        Auto
        无规则
        三横
        空格分页
        按页长度
        按字形大小
    End Enum
    Public Enum 模块指令
        空指令
        矩形
        表格
        文字
        笔顺
        图片
        矢画
        关联
        图元
        菜
    End Enum
    Public Enum 书写方向
        横写
    End Enum
    Public Enum 属性控件类型
        输入名称
        框体输入
        预设输入
        输入框
        滑块选项
        颜色
    End Enum
    Public Enum 窗口关闭
        关闭窗口
        隐藏
        删除
    End Enum
    Public Enum 目标对象
        部首
    End Enum
    Public Enum 从属对象
        表格
    End Enum

    ''' <summary>
    ''' The card of cell 列 of row M, counted from the row's 起点: its own card while the row has one, the
    ''' row's cards again from the start when the row repeats (循环), else an empty card. In 分页 mode
    ''' page 页码 goes on past the pages before it, as 行.内部总页 counts them: one character a page for
    ''' 循环, one a row (列数 cells, 行数 when written in columns) for 单行, else one a cell. A row bound to
    ''' the input text (关联) is read from its first card.
    ''' </summary>
    Public Shared Function 单元内容(列 As Long, M As 行, Optional 提示 As String = "") As Card
        Dim n = M.音画.Count
        Dim 页 As Long = IIf(M.扩展.模式 = 页码扩展.内容模式.分页, Math.Max(M.页码, 1) - 1, 0)
        Dim 段 As Long = Math.Max(If(M.排列 = 流式排列.左右上下, M.列数, M.行数), 1)
        Dim i As Long = 页 * Math.Max(M.列数 * M.行数, 1) + 列
        If M.重复 = 重复类型.单行 Then i \= 段
        If M.重复 = 重复类型.循环 AndAlso M.扩展.模式 = 页码扩展.内容模式.分页 Then i = 页
        i += M.起点
        ' A row bound to the input text already holds its part: 关联.提取内容 cut it from 起点 and the page.
        If M.关联.列表.Exists(Function(x) x.类型 = 关联组.关联.关联类型.输入文本) Then i = 列
        If i < n Then Return M.音画(i)
        If n > 0 AndAlso M.重复 = 重复类型.循环 Then Return M.音画(i Mod n)
        Return New Card With {.编号 = i}
    End Function

    ''' <summary>
    ''' The background of cell 列 of row M as its 使用背景 picks the cells: columns or rows counted from 1
    ''' (奇/偶), the first of them (首), a chessboard (交替, its inverse 反交), all or none.
    ''' </summary>
    Public Shared Function 背景色(M As 行, 列 As Long) As SolidColorBrush
        Dim 列数 = Math.Max(1, M.列数)
        Dim c = 列 Mod 列数 + 1, r = 列 \ 列数 + 1
        Dim 有 As Boolean
        Select Case M.使用背景
            Case 背景样式.全部, 背景样式.均满, 背景样式.纯色 : 有 = True
            Case 背景样式.奇列 : 有 = c Mod 2 = 1
            Case 背景样式.偶列 : 有 = c Mod 2 = 0
            Case 背景样式.首列 : 有 = c = 1
            Case 背景样式.奇行 : 有 = r Mod 2 = 1
            Case 背景样式.偶行 : 有 = r Mod 2 = 0
            Case 背景样式.首行 : 有 = r = 1
            Case 背景样式.交替 : 有 = (r + c) Mod 2 = 0
            Case 背景样式.反交, 背景样式.反差 : 有 = (r + c) Mod 2 = 1
        End Select
        Return If(有, M.背景颜色, 颜色.透明笔刷)
    End Function

    ''' <summary>How an image's colours are treated when it is drawn.</summary>
    Public Enum 颜色处理
        原色
        无处理
        去剩色
        反色
        反线框
        重制色
        反色配合重载色
        重载色分层1
        重载色分层2
        重载色分层3
    End Enum

    Partial Public Class 行
        ''' <summary>The row's place among the rows of a module (修模块 finds the module holding "行" and it).</summary>
        Public Property 序号 As Integer
    End Class

    ''' <summary>
    ''' A row's links sized its cells as RalnoLio.关联 does; rows call it through their 关联.
    ''' </summary>
    Partial Public Class 关联组
        Public Function 提取单元尺寸(S As Size, M As Size) As Size
            Return RalnoLio.关联.提取单元尺寸(Me, S, M)
        End Function
        Public Shared Function 提取单元尺寸(G As 关联组, S As Size, M As Size) As Size
            Return RalnoLio.关联.提取单元尺寸(G, S, M)
        End Function
    End Class

    Partial Public Class 矢量
        Public Enum 图形
            指示
            文本
            三点直线箭头
            螺旋弧
            俯仰弧
            点三角
            矢量箭头
            标示
            角度
            线段
            曲线
            两点圆
            圆弧
            圆形
            矩形
            箭头
            方向
            散点
            两点线
            两点矩
            两点箭头
        End Enum
        Public Enum 线型
            实线
            虚线
            直线
            点线
            点划线
        End Enum
        Public Enum 状态
            建立
            修改
            载入
            位移
            选择
            关键点结束
            画笔
            保存
            画笔2
            曲线结束
            关键点再编辑
            编辑
            激活
            放置
        End Enum

        Partial Public Class 三点
            Public Property 终点 As Point
            ''' <summary>
            ''' Shifts all three points by CG.
            ''' </summary>
            Public Sub 移动(CG As Point)
                起点 = New Point(起点.X + CG.X, 起点.Y + CG.Y)
                中点 = New Point(中点.X + CG.X, 中点.Y + CG.Y)
                终点 = New Point(终点.X + CG.X, 终点.Y + CG.Y)
            End Sub
        End Class
    End Class

End Class
