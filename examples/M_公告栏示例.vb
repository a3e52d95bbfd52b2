'示例：把第一个参数所指文本文件的各行显示在铺满窗体的 UC_公告栏 里，第二个参数是显示方式（默认 或 分组）
Module M_公告栏示例

    ''' <summary>
    ''' 参数 must hold at least two entries, or indexing throws before any window appears.
    ''' </summary>
    Sub Main(ByVal 参数 As String())
        Application.EnableVisualStyles()
        ' 参数(1) must exactly match a member name of E_显示方式, otherwise Enum.Parse throws.
        Dim 公告栏 As New UC_公告栏(IO.File.ReadAllText(参数(0)), [Enum].Parse(GetType(UC_公告栏.E_显示方式), 参数(1))) With {.Dock = DockStyle.Fill}
        ' The form takes the board's constructed size.
        Dim 窗体 As New Form With {.Text = "UC_公告栏", .Size = 公告栏.Size}
        窗体.Controls.Add(公告栏)
        Application.Run(窗体)
    End Sub

End Module
