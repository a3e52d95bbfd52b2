''' <summary>
''' Runs the built program under mono, reading the PostMessageA line it prints for window 1234, and
''' also calls it in process to get result codes. Cases cover remote versions that are newer or
''' equal, /S mode, each error code, https addresses and ad items of several schemes. Each version
''' document is served from its own local port.
''' </summary>
Public Class T_启动

    Private ReadOnly 程序 As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WELVOTIAUpgrade.exe")

    Private Function 文档(ByVal 版本 As String, ByVal 数量 As Integer, ByVal ParamArray 广告 As String()) As String
        Return "<VersionInfo><Project Version=""" & 版本 & """/><WebAddress>ftp://127.0.0.1/</WebAddress><number Version=""" & 数量 & """/>" &
            String.Concat(广告.Select(Function(地址) "<Item V=""1"">" & 地址 & "</Item>")) & "</VersionInfo>"
    End Function

    '如 README 那样以 mono 运行程序，user32 的替身打印它收到的消息
    Private Function 运行(ByVal 命令行 As String) As String
        ' The path is quoted; /Z gives the program its own path and /M sets the window handle
        ' printed back.
        Dim 进程 As New Process With {.StartInfo = New ProcessStartInfo("mono", """" & 程序 & """ " & 命令行 & " /Z """ & 程序 & """ /M 1234") With {.UseShellExecute = False, .RedirectStandardOutput = True}}
        进程.Start()
        运行 = 进程.StandardOutput.ReadToEnd().Trim()
        进程.WaitForExit()
    End Function

    <Fact>
    Sub 升级提示_远程版本较新时把打包的版本号发给主程序_否则发结果()
        Assert.Equal("PostMessageA hwnd=1234 msg=0x1118 wParam=602 lParam=355", 运行("/U 10 /W " & 提供(文档("99.1.0.0", 0))))
        ' Another newer remote version also sends 602, with a different lParam.
        Assert.Equal("PostMessageA hwnd=1234 msg=0x1118 wParam=602 lParam=" & &HC8000001, 运行("/U 10 /W " & 提供(文档("1.0.0.200", 0))))
        ' An equal version sends 601 with the 版本号相同 result.
        Assert.Equal("PostMessageA hwnd=1234 msg=0x1118 wParam=601 lParam=" & C_消息模块.M_消息_升级相关.版本号相同, 运行("/U 10 /W " & 提供(文档("1.0.0.0", 0))))
        'https 地址连到它自己的主机，这里的主机不答 TLS
        Dim 监听 As New Sockets.TcpListener(IPAddress.Loopback, 0)
        监听.Start()
        ' Closing the first accepted connection makes the TLS handshake fail.
        Dim 连接 = 监听.AcceptTcpClientAsync().ContinueWith(Sub(任务) 任务.Result.Close())
        启动("/U", "10", "/W", "https://127.0.0.1:" & CType(监听.LocalEndpoint, IPEndPoint).Port & "/VersionInfo.xml", "/Z", 程序)
        ' The connection proves the https address was contacted on its own host and port.
        Assert.True(连接.Wait(5000))
    End Sub

    <Fact>
    Sub 设计模式_读取程序旁的服务端信息()
        ' /S True with no /W address still yields 602.
        Assert.Equal("PostMessageA hwnd=1234 msg=0x1118 wParam=602 lParam=16777217", 运行("/U 10 /S True"))
    End Sub

    <Fact>
    Sub 错误_各自的结果()
        Dim 完整 As String = 提供(文档("1.0.0.0", 0))
        Assert.Equal(C_消息模块.M_消息_升级相关.参数错误, 启动("/W", 完整, "/Z", 程序))
        Assert.Equal(C_消息模块.M_消息_升级相关.网络错误, 启动("/U", "10", "/W", "127.0.0.1:" & 空闲端口() & "/VersionInfo.xml", "/Z", 程序))
        Assert.Equal(C_消息模块.M_消息_升级相关.解析Xml错误, 启动("/U", "10", "/W", 提供("不是 XML"), "/Z", 程序))
        ' A root with no children gives 网络错误, not a read error.
        Assert.Equal(C_消息模块.M_消息_升级相关.网络错误, 启动("/U", "10", "/W", 提供("<VersionInfo/>"), "/Z", 程序))
        Assert.Equal(C_消息模块.M_消息_升级相关.读取Xml数据错误, 启动("/U", "10", "/W", 提供("<VersionInfo><Project Version=""1.0.0.0""/></VersionInfo>"), "/Z", 程序))
        ' A /Z path to a non-program file gives 主程序地址错误.
        Assert.Equal(C_消息模块.M_消息_升级相关.主程序地址错误, 启动("/U", "10", "/W", 完整, "/Z", 程序 & ".config"))
    End Sub

    <Fact>
    Sub 开启广告页面_只开网页地址()
        Assert.Equal(Nothing, 启动("/U", "80", "/W", 提供(文档("1.0.0.0", 0, "http://127.0.0.1/"))))
        ' With /U 80, http, ftp and mailto items all return Nothing.
        Assert.Equal(Nothing, 启动("/U", "80", "/W", 提供(文档("1.0.0.0", 3, "ftp://127.0.0.1/", "mailto:a@127.0.0.1"))))
    End Sub

End Class
