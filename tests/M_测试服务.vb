'测试用：在 127.0.0.1 的空闲端口上提供 VersionInfo.xml，并按启动的方式执行命令
Friend Module M_测试服务

    Function 空闲端口() As Integer
        ' Port 0 lets the OS choose a free port, which is read back and released.
        Dim 监听 As New Sockets.TcpListener(IPAddress.Loopback, 0)
        监听.Start()
        空闲端口 = CType(监听.LocalEndpoint, IPEndPoint).Port
        监听.Stop()
    End Function

    '返回不带 http:// 的地址，与主程序传给 /W 的一样
    Function 提供(ByVal 正文 As String) As String
        ' Each call gets its own listener and port, so tests never share responses.
        Dim 端口 As Integer = 空闲端口()
        Dim 服务 As New HttpListener
        服务.Prefixes.Add("http://127.0.0.1:" & 端口 & "/")
        服务.Start()
        ' The body is encoded once, and every request gets the same bytes whatever path it asks
        ' for.
        Dim 字节 As Byte() = Text.Encoding.UTF8.GetBytes(正文)
        Threading.Tasks.Task.Run(Sub()
                                     While True
                                         ' GetContext blocks until a request arrives, so this loop
                                         ' serves any number of fetches.
                                         Dim 请求 As HttpListenerContext = 服务.GetContext()
                                         请求.Response.OutputStream.Write(字节, 0, 字节.Length)
                                         请求.Response.Close()
                                     End While
                                 End Sub)
        Return "127.0.0.1:" & 端口 & "/VersionInfo.xml"
    End Function

    Function 启动(ByVal ParamArray 命令行 As String()) As C_消息模块.M_消息_升级相关
        ' A fresh S_命令行 clears switches left over from an earlier call in the shared module.
        BL_命令行 = New S_命令行()
        解析命令行(New ObjectModel.ReadOnlyCollection(Of String)(命令行))
        ' Unlike Startup, this returns the result, so tests can assert on it.
        Return H_启动主函数()
    End Function

End Module
