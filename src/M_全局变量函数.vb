Imports System.Net

Public Module M_全局变量函数

#Region "外部调用"

    ''' <summary>
    ''' PostMessage puts the message in the target window's queue and returns at once. 发送消息 relies
    ''' on this, so reporting a result never waits for the main program to handle it.
    ''' </summary>
    Declare Function PostMessage Lib "user32" Alias "PostMessageA" (ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Integer
    Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Integer

    ''' <summary>
    ''' 解析命令行 fills this shared state, and H_启动主函数 and 执行命令 read it. Parsing must therefore run
    ''' first. Otherwise every field keeps its default, and 升级模式 stays 0.
    ''' </summary>
    Public BL_命令行 As S_命令行
    ''' <summary>
    ''' Only the 升级提示 branch of 执行命令 writes this, after a successful version comparison. H_启动主函数
    ''' reads 远程版本 from it to build the packed version number.
    ''' </summary>
    Public BL_数据 As S_数据

    ''' <summary>
    ''' Assigns a minimum working-set size of 5 to the current process through
    ''' Process.MinWorkingSet. Each line fetches its own Process object for the current process.
    ''' </summary>
    Sub 强迫转换内存页()
        Process.GetCurrentProcess().MinWorkingSet = New IntPtr(5)
        Process.GetCurrentProcess().MinWorkingSet = New IntPtr(5)
    End Sub

#End Region

#Region "命令行"

    ''' <summary>
    ''' Values are the numbers passed after /U. Zero is not a member and means "no valid mode". It
    ''' is the default, and the parse-error path resets to it.
    ''' </summary>
    Public Enum M_命令_升级模式
        升级提示 = 10
        静默自动 = 20
        界面自动 = 30
        静默手动 = 40
        界面手动 = 50
        校验程序 = 60
        开启升级页面 = 70
        开启广告页面 = 80
    End Enum

    ''' <summary>
    ''' Each field is filled from command-line text by implicit VB conversion. /E and /S therefore
    ''' need text that converts to Boolean, such as True or False, and /U, /F and /M need numeric
    ''' text.
    ''' </summary>
    Public Structure S_命令行
        Dim 错误警报 As Boolean
        Dim 升级资料下载地址 As String
        Dim 升级模式 As M_命令_升级模式
        Dim 主进程Id As Integer
        Dim 主程序文件地址 As String
        ''' <summary>
        ''' Kept as an Integer window handle. H_启动主函数 wraps it in an IntPtr and posts only when it
        ''' is greater than 0.
        ''' </summary>
        Dim 消息句柄 As Integer
        Dim 设计模式 As Boolean
        '/E True/False 是否弹出错误警报
        '/W 升级信息的下载地址
        '/U 10:        升级提示 ,只显示提示信息，不升级
        '   20:        静默自动 ,不显示提示界面，自动升级
        '   30:        界面自动 ,显示提示界面，不需用户点击，自动升级
        '   40:        静默手动 ,不显示提示界面，必须用户点击按钮，才升级
        '   50:        界面手动 ,显示提示界面，必须用户点击按钮，到主程序升级
        '   60:        校验程序版本
        '   70:        开启升级页面
        '   80:        开启广告页面
        '/F 程序的进程Id 只用于参与到【自动升级】
        '/Z 主程序的文件地址，规范的服务器已经不需要这个参数了。
        '/M 消息句柄,用于与主程序通信
        '/S 设计模式
    End Structure

    ''' <summary>
    ''' Version strings from the last 升级提示 check; both stay Nothing in other modes.
    ''' </summary>
    Public Structure S_数据
        Dim 本地版本 As String
        Dim 远程版本 As String
    End Structure

    ''' <summary>
    ''' Arguments are read as switch/value pairs: item 0 is a switch, item 1 its value, and so on.
    ''' With an odd count the last item is dropped; for example, 5 arguments give I = 0..1 and use
    ''' items 0–3. Switches are upper-cased, so /e matches /E, but values keep their case. An
    ''' unknown switch is skipped together with its value. A repeated switch overwrites the earlier
    ''' one.
    ''' </summary>
    Friend Sub 解析命令行(ByVal Command As Collections.ObjectModel.ReadOnlyCollection(Of String))

        ' A value that fails to convert, such as "/U abc", throws and stops the loop. Fields set
        ' before that keep their values.
        Try

            For I As Integer = 0 To Command.Count \ 2 - 1
                Dim 命令动作 As String = Command.Item(I * 2).ToUpper
                Dim 命令参数 As String = Command.Item(I * 2 + 1)

                Select Case 命令动作
                    Case "/E"
                        BL_命令行.错误警报 = 命令参数
                    Case "/W"
                        BL_命令行.升级资料下载地址 = 命令参数
                    Case "/U"
                        BL_命令行.升级模式 = 命令参数
                    Case "/F"
                        BL_命令行.主进程Id = 命令参数
                    Case "/Z"
                        BL_命令行.主程序文件地址 = 命令参数
                    Case "/M"
                        BL_命令行.消息句柄 = 命令参数
                    Case "/S"
                        BL_命令行.设计模式 = 命令参数
                    Case Else
                End Select

            Next

        Catch ex As Exception
            ' Forcing the mode back to 0 makes H_启动主函数 report 参数错误 instead of running a partly
            ' parsed command.
            BL_命令行.升级模式 = 0
        End Try

    End Sub

#End Region

#Region "具体功能"

    ''' <summary>
    ''' Runs the parsed command. For mode 10 (or any lower value), when a window handle was given,
    ''' it also posts the outcome to that window. The caller gets the same result code that was
    ''' posted.
    ''' </summary>
    Public Function H_启动主函数() As C_消息模块.M_消息_升级相关

        ' Nothing for an enum is 0, so the function returns 0 if an exception happens before 结果 is
        ' assigned.
        Dim 结果 As C_消息模块.M_消息_升级相关 = Nothing

        Try

            ' Comparing an enum with Nothing compares with 0. This is true when /U was absent or
            ' parsing failed.
            If BL_命令行.升级模式 = Nothing Then
                结果 = C_消息模块.M_消息_升级相关.参数错误
            Else
                结果 = 执行命令()
            End If

            ' And does not short-circuit here, so both comparisons always run. Message &H1118 goes
            ' to the handle, with wParam marking what lParam carries.
            If BL_命令行.消息句柄 > 0 And BL_命令行.升级模式 <= M_命令_升级模式.升级提示 Then
                Select Case 结果
                    Case C_消息模块.M_消息_升级相关.远程版本较新
                        Dim 版本组 As String() = BL_数据.远程版本.Split(".")
                        Dim 版本数 As Integer = 0
                        If 版本组.Length = 4 Then
                            版本数 += CInt(版本组(0)) * (256 ^ 0)
                            版本数 += CInt(版本组(1)) * (256 ^ 1)
                            版本数 += CInt(版本组(2)) * (256 ^ 2)
                            版本数 += CInt(版本组(3)) << 24
                        End If
                        发送消息(New IntPtr(BL_命令行.消息句柄), &H1118, New IntPtr(602), 版本数)
                    ' Every other result, including 0 and 参数错误, is sent as its numeric enum value
                    ' with wParam 601.
                    Case Else
                        发送消息(New IntPtr(BL_命令行.消息句柄), &H1118, New IntPtr(601), New IntPtr(结果))
                End Select
            End If

        Catch ex As Exception

        End Try

        ' Exceptions in the block above are swallowed, so this returns whatever 结果 held at that
        ' point.
        Return 结果

    End Function

    ''' <summary>
    ''' The return value of PostMessage is discarded, so a failed post is not reported to the
    ''' caller.
    ''' </summary>
    Private Sub 发送消息(ByVal 窗口句柄 As IntPtr, ByVal 消息ID As Integer, ByVal 消息类别 As IntPtr, ByVal 消息内容 As IntPtr)
        PostMessage(窗口句柄, 消息ID, 消息类别, 消息内容)
    End Sub

    '执行升级命令
    Friend Function 执行命令() As C_消息模块.M_消息_升级相关
        '升级模式决定了主要操作
        '/U 10:        升级提示 ,只显示提示信息，不升级，并将本地版本和远程版本写入数据中心
        '   20:        静默自动 ,不显示提示界面，自动升级
        '   30:        界面自动 ,显示提示界面，不需用户点击，自动升级
        '   40:        静默手动 ,不显示提示界面，必须用户点击按钮，才升级
        '   50:        界面手动 ,显示提示界面，必须用户点击按钮，到主程序升级
        '   60:        校验程序版本
        '   70:        开启升级页面
        '   80:        开启广告页面
        Try

            Dim 配置文档 As String '配置文档内容
            Dim XML文档 As System.Xml.XmlDocument '配置文档相对应的XML文件
            Dim 网页字符串 As 通用返回类型 '用于获取网页的值
            Dim XML目标节点 As Xml.XmlNodeList

            ' Design mode reads a local VersionInfo.xml from the program folder. Otherwise the
            ' file is fetched by HTTP GET from the /W address.
            Try
                If BL_命令行.设计模式 Then
                    配置文档 = My.Computer.FileSystem.ReadAllText(My.Application.Info.DirectoryPath & "\服务端信息\VersionInfo.xml")
                Else
                    网页字符串 = 获取网页代码(BL_命令行.升级资料下载地址)
                    配置文档 = 网页字符串.字符串
                End If
                配置文档 = IIf(配置文档 Is Nothing, "", 配置文档)

                ' 获取网页代码 returns an empty structure on failure, leaving 字符串 as Nothing. That case
                ' and an empty page both end here as 网络错误.
                If 配置文档 = "" Then
                    If BL_命令行.错误警报 Then MsgBox("网络错误，获取升级信息失败。")
                    Return C_消息模块.M_消息_升级相关.网络错误
                End If
            Catch ex As Exception
                ' Exceptions here, such as a missing local file in design mode, become XML获取错误.
                Return C_消息模块.M_消息_升级相关.XML获取错误
            End Try

            XML文档 = New System.Xml.XmlDocument

            Try
                XML文档.LoadXml(配置文档)
                ' At least one Project element anywhere below the root is required. With none, the
                ' function returns 网络错误, and the alert appears only when /E was True.
                XML目标节点 = XML文档.DocumentElement.GetElementsByTagName("Project")
                If XML目标节点.Count = 0 Then
                    If BL_命令行.错误警报 Then MsgBox("升级信息有错误，升级失败。")
                    Return C_消息模块.M_消息_升级相关.网络错误
                End If

            Catch ex As Exception
                ' Malformed or empty XML text makes LoadXml throw, which maps to 解析Xml错误.
                Return C_消息模块.M_消息_升级相关.解析Xml错误
            End Try

            Dim 远程版本 As String = ""
            Dim 远程数量 As String = ""
            Dim 升级地址 As String = ""
            Dim 附加信息节点 As Xml.XmlNodeList = Nothing
            Dim 附加信息文本 As Xml.XmlNodeList = Nothing
            ' The expected shape is: Project with a Version attribute, WebAddress text, number
            ' with a Version attribute (the ad count), and Item elements whose text is a URL. All
            ' are read whatever the mode. If one is missing, Item(0) is Nothing, the following
            ' member access throws, and the result is 读取Xml数据错误.
            Try
                远程版本 = XML目标节点.Item(0).Attributes.GetNamedItem("Version").Value
                升级地址 = XML文档.DocumentElement.GetElementsByTagName("WebAddress").Item(0).InnerText
                附加信息节点 = XML文档.DocumentElement.GetElementsByTagName("number")
                远程数量 = 附加信息节点.Item(0).Attributes.GetNamedItem("Version").Value
                附加信息文本 = XML文档.DocumentElement.GetElementsByTagName("Item")
            Catch ex As Exception
                Return C_消息模块.M_消息_升级相关.读取Xml数据错误
            End Try

            Select Case BL_命令行.升级模式
                Case M_命令_升级模式.升级提示
                    Dim 本地版本 As System.Diagnostics.FileVersionInfo
                    Dim 版本对比 As C_消息模块.M_消息_升级相关
                    '判断主程序的地址
                    Try
                        ' Only paths ending in lowercase ".exe" are version-checked. A Nothing
                        ' path throws and lands in the catch below.
                        If BL_命令行.主程序文件地址.EndsWith(".exe") Then
                            本地版本 = System.Diagnostics.FileVersionInfo.GetVersionInfo(BL_命令行.主程序文件地址)
                            版本对比 = 对比版本(本地版本.FileVersion, 远程版本, XML文档)
                            ' Stored only when the comparison completed, for H_启动主函数 to pack and
                            ' post.
                            BL_数据.本地版本 = 本地版本.FileVersion
                            BL_数据.远程版本 = 远程版本
                            Return 版本对比
                        Else
                            Return C_消息模块.M_消息_升级相关.主程序地址错误
                        End If
                    Catch ex As Exception
                        执行命令 = C_消息模块.M_消息_升级相关.版本校验时错误
                        ' After this message box, control leaves the Select, and the function
                        ' returns 版本校验时错误 through its name.
                        MsgBox(BL_命令行.主程序文件地址)
                    End Try

                Case M_命令_升级模式.开启升级页面
                    ' The page opens with the system's default handler. A non-http address is
                    ' skipped silently, and the function returns 0.
                    Dim 升级页面 As Uri = 转换网页地址(升级地址)
                    If 升级页面 IsNot Nothing Then System.Diagnostics.Process.Start(升级页面.AbsoluteUri)

                Case M_命令_升级模式.开启广告页面

                    Dim 广告数量 As Long
                    Try

                        ' 远程数量 is text compared with a number, so VB converts it; non-numeric text
                        ' throws and gives 开启网站时错误. The count is the smaller of the two; for
                        ' example, number "3" with 5 Items opens at most 3 pages.
                        If 附加信息文本.Count >= 远程数量 Then
                            广告数量 = 远程数量
                        Else
                            广告数量 = 附加信息文本.Count
                        End If

                        Dim 随机对象 As New Random
                        For I As Long = 0 To 广告数量 - 1
                            Dim 广告网址 As String = ""
                            Dim 广告匹配类型 As String = ""
                            ' Up to 10000 random draws look for an Item with non-empty text. The
                            ' chosen Item's text is then cleared in the loaded document, so later
                            ' rounds pick different pages. If every draw hits an empty Item, 广告网址
                            ' stays "", and nothing opens for that round.
                            Dim 次数 As Long = 10000

                            Dim 广告随机数 As Integer
                            ' A Long in a While condition is True while non-zero, so setting 次数 to
                            ' 0 ends the loop.
                            While 次数
                                广告随机数 = 随机对象.Next(0, 附加信息文本.Count)
                                广告网址 = 附加信息文本.Item(广告随机数).InnerText
                                广告匹配类型 = 附加信息文本.Item(广告随机数).Attributes.GetNamedItem("V").Value
                                If 广告网址 = "" Then
                                    次数 -= 1
                                Else
                                    附加信息文本.Item(广告随机数).InnerText = ""
                                    次数 = 0
                                End If
                            End While

                            Dim 广告页面 As Uri = 转换网页地址(广告网址)
                            If 广告页面 IsNot Nothing Then
                                If 广告匹配类型 = "1" Then
                                    System.Diagnostics.Process.Start(广告页面.AbsoluteUri)
                                Else
                                    System.Diagnostics.Process.Start(广告页面.AbsoluteUri)
                                End If
                            End If

                        Next

                    Catch ex As Exception
                        '开启网页时错误
                        Return C_消息模块.M_消息_升级相关.开启网站时错误
                    End Try

                ' Modes 20 to 60, after a successful download and parse, do nothing further and
                ' return 0.
                Case Else

            End Select

        Catch ex As Exception
            执行命令 = C_消息模块.M_消息_升级相关.程序错误
            ' Shown whatever /E says, unlike the earlier alerts.
            MsgBox(ex.Message)
        End Try

    End Function

    '将地址转换为http或https网页地址，其他形式返回Nothing
    Private Function 转换网页地址(ByVal 地址 As String) As Uri
        Dim T_URI As Uri = Nothing
        地址 = Trim(IIf(地址 Is Nothing, "", 地址))
        If 地址 = "" Then Return Nothing
        If Not Uri.TryCreate(地址, UriKind.Absolute, T_URI) Then
            If Not Uri.TryCreate("http://" & 地址, UriKind.Absolute, T_URI) Then Return Nothing
        End If
        If T_URI.Scheme = Uri.UriSchemeHttp OrElse T_URI.Scheme = Uri.UriSchemeHttps Then Return T_URI
        Return Nothing
    End Function

    '此处共四种情况：远程版本较新，本地版本较新，版本相同，无法比较
    Public Function 对比版本(ByVal 本地版本 As String, ByVal 网络版本 As String, ByVal T_XML文档 As System.Xml.XmlDocument) As C_消息模块.M_消息_升级相关

        Dim 本地版本组, 远程版本组 As String() '用于存储版本信息的数组

        远程版本组 = 网络版本.Split(".")
        本地版本组 = 本地版本.Split(".")

        ' Any other part count on either side, such as "1.2.3", returns 失败.
        If 远程版本组.Length = 4 And 本地版本组.Length = 4 Then '四个点，说明版本号没有出入
            For I As Integer = 0 To 3 '循环四个版本数据
                If Val(远程版本组(I)) > Val(本地版本组(I)) Then '远程的第一数据如果大于本地，说明远程的版本较新
                    Return C_消息模块.M_消息_升级相关.远程版本较新
                ElseIf Val(远程版本组(I)) = Val(本地版本组(I)) Then '获取版本跟本地版本相同时
                    对比版本 = C_消息模块.M_消息_升级相关.版本号相同
                Else '本地版本较新时
                    Return C_消息模块.M_消息_升级相关.本地版本较新
                End If
            Next
        Else '其他
            Return C_消息模块.M_消息_升级相关.失败
        End If

    End Function

#End Region

#Region "获取网页"

    ''' <summary>
    ''' Result bundle from 获取网页代码. On failure the function returns it with every field Nothing, and
    ''' 执行命令 depends on that to detect a failed download.
    ''' </summary>
    Private Structure 通用返回类型
        Dim CookieHeader As String '用于在发生请求时我所设置的值
        Dim CookieContainer_发送 As CookieContainer '用于在请求时使用的Cookie
        Dim CookieCollection_接收 As CookieCollection '用于最后解析目标时使用
        Dim DateByte As Byte() '获取出来的源码
        Dim 返回格式 As String '获取网页时总会返回一个ContentType的值
        Dim 字符串 As String '用返回的二进制数据通过设置“编码名称”处理过的值
        Dim 编码名称 As String '这里可以自定义，默认GB2312
        Dim 解析值 As Object
    End Structure

    ''' <summary>
    ''' 在WebBrowse完整的情况下，获取网页代码
    ''' </summary>
    ''' <param name="网页地址">不以http://或https://开头的地址按http://处理</param>
    ''' <param name="CookieHeader">可以通过我分解出来的CookieHeader放置到这里来使用</param>
    ''' <param name="PostPara">为空就使用GET访问，否则使用POST访问</param>
    ''' <param name="编码">记得回车后允许系统自动修改编码</param>
    ''' <param name="refer">可以修改refer的值</param>
    ''' <param name="开启警报">是否开启警报</param>
    ''' <returns>返回的源码在通用返回类型的“字符串”里</returns>
    Private Function 获取网页代码(ByVal 网页地址 As String _
                                  , Optional ByVal CookieHeader As String = "" _
                                  , Optional ByVal PostPara As String = "" _
                                  , Optional ByRef 编码 As String = "gb2312" _
                                  , Optional ByRef refer As String = "" _
                                  , Optional ByVal 开启警报 As Boolean = False) As 通用返回类型

        ' The request and response are cleaned up in Finally on both the success and the failure
        ' path. The catch has no Return, so any failure yields the default, empty structure.
        Dim HTTPR As System.Net.HttpWebRequest = Nothing '用于发起请求时使用
        Dim HTTPP As System.Net.HttpWebResponse = Nothing '必须使用这个变量释放资源
        Dim HTTPSTEAM As System.IO.Stream = Nothing '请求的流在这里使用，必须释放
        Dim COOKIEArr As New CookieContainer '用于给HTTPR的Cookie赋值
        Dim 返回值 As New 通用返回类型

        Try
            网页地址 = Trim(网页地址)
            If Not 网页地址.StartsWith("http://") AndAlso Not 网页地址.StartsWith("https://") Then 网页地址 = "http://" & 网页地址
            Dim T_URI As New Uri(网页地址)
            HTTPR = System.Net.HttpWebRequest.Create(T_URI) '创建请求跟流
            ' A Nothing or empty header gives an empty container. Otherwise the header is parsed,
            ' and if parsing fails, Nothing is assigned to the request.
            If CookieHeader Is Nothing Then '处理Cookie
                COOKIEArr = New CookieContainer
            Else
                If CookieHeader = "" Then
                    COOKIEArr = New CookieContainer
                Else
                    COOKIEArr = 分解Cookie(T_URI, CookieHeader)
                End If
            End If

            HTTPR.CookieContainer = COOKIEArr '传递Cookie

            If PostPara = "" Then '处理请求方式
                HTTPR.Method = "GET"
            Else
                ' The POST body is always encoded as GB2312, whatever 编码 says. UserAgent, Referer
                ' and the 20-second timeout are set only here, so GET requests use the defaults.
                Dim T_RequestByte() As Byte = System.Text.Encoding.GetEncoding("GB2312").GetBytes(PostPara)
                HTTPR.Method = "POST"
                HTTPR.AllowWriteStreamBuffering = True
                HTTPR.UserAgent = "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.0)"
                HTTPR.KeepAlive = False
                HTTPR.Referer = refer
                HTTPR.Timeout = 20000
                '指定查询字符串，可通过socket登陆代码进行传值
                HTTPR.ContentType = "application/x-www-form-urlencoded"
                HTTPR.ContentLength = T_RequestByte.Length
                HTTPSTEAM = HTTPR.GetRequestStream
                HTTPSTEAM.Write(T_RequestByte, 0, T_RequestByte.Length)
                ' The request stream must be closed before GetResponse, so the body is complete
                ' when sent.
                HTTPSTEAM.Close()
            End If

            Dim T_Steam As System.IO.Stream = Nothing
            HTTPP = HTTPR.GetResponse
            T_Steam = HTTPP.GetResponseStream
            ' The whole body is read into memory. If GetByteContent returns Nothing,
            ' DateGet.Length throws, and the caller receives the empty structure.
            Dim DateGet As Byte() = GetByteContent(T_Steam)
            T_Steam.Close()
            ' The bytes are copied into a MemoryStream so the StreamReader can decode them with
            ' the chosen encoding.
            Dim fstream As New System.IO.MemoryStream(DateGet.Length) '设置临时流
            fstream.Write(DateGet, 0, DateGet.Length)

            返回值.编码名称 = 编码
            返回值.返回格式 = HTTPP.ContentType
            返回值.DateByte = DateGet
            ' The write left the position at the end, so it is rewound before reading, or
            ' ReadToEnd would return "".
            fstream.Seek(0, System.IO.SeekOrigin.Begin)
            返回值.字符串 = New System.IO.StreamReader(fstream, System.Text.Encoding.GetEncoding(编码)).ReadToEnd()

            返回值.CookieHeader = ""

            ' Response cookies are joined as name=value pairs separated by "; ". For example,
            ' cookies a=1 and b=2 give "a=1; b=2".
            For Each iv_Cookie As Cookie In HTTPP.Cookies
                Dim T_CookieNode = String.Format("{0}={1}", iv_Cookie.Name, iv_Cookie.Value)
                If 返回值.CookieHeader = "" Then
                    返回值.CookieHeader = T_CookieNode
                Else
                    返回值.CookieHeader = 返回值.CookieHeader & "; " & T_CookieNode
                End If
            Next

            返回值.CookieContainer_发送 = COOKIEArr
            返回值.CookieCollection_接收 = HTTPP.Cookies
            返回值.解析值 = Nothing

            fstream.Close()
            HTTPP.Close()
            ' Finally repeats these close and abort calls on the same objects after the Return.
            HTTPR.Abort()

            Return 返回值

        Catch ex As Exception
            ' 执行命令 calls with the default False, so download errors stay silent there.
            If 开启警报 Then MsgBox(ex.ToString)
        Finally

            If HTTPSTEAM IsNot Nothing Then HTTPSTEAM.Close()
            If HTTPP IsNot Nothing Then HTTPP.Close()
            If HTTPR IsNot Nothing Then HTTPR.Abort()

        End Try

    End Function

    '下面是用到的函数
    Private Function GetByteContent(ByVal stream As System.IO.Stream) As Byte()
        Try

            ' ReDim tmp(1024) gives 1025 slots, but each Read asks for at most 1024 bytes. Bytes
            ' are added one by one to an ArrayList until Read returns 0. An empty stream gives a
            ' zero-length array, and an exception gives Nothing.
            Dim tmp, tp As Byte()
            Dim list As New ArrayList()
            Dim i As Integer = 0
            Dim cout As Integer = 0
            ReDim tmp(1024)
            cout = 1024
            i = stream.Read(tmp, 0, cout)

            While i > 0
                For index As Integer = 0 To i - 1
                    list.Add(tmp(index))
                Next
                i = stream.Read(tmp, 0, cout)
            End While

            tp = list.ToArray(GetType(Byte))

            Return tp
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    '分解Cookie
    Private Function 分解Cookie(ByVal URI As System.Uri, ByVal Cookie As String) As CookieContainer
        Try
            ' CookieContainer.SetCookies takes comma-separated cookies, so runs of semicolons
            ' become one comma and CRLFs are removed. For example, "a=1;; b=2" becomes "a=1, b=2".
            ' Any failure returns Nothing.
            Dim cookieRegex As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex(";+")
            Dim cookieList As String = cookieRegex.Replace(Cookie, ",")
            cookieList = cookieList.Replace(vbCrLf, "")
            Dim cookieContainer As CookieContainer = New CookieContainer

            cookieContainer.SetCookies(URI, cookieList)

            Return cookieContainer
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

#End Region

End Module
