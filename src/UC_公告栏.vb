''' <summary>
''' Shows lines of text in a single-column ListView, splitting on CRLF and dropping empty lines. In
''' group mode, a line starting with the marker (default "##=") starts a new group named by the rest
''' of that line, and following lines go into it. Lines before the first marker stay ungrouped. 显示
''' clears columns, items and groups on every call; the parameterised constructor calls it once.
''' </summary>
Public Class UC_公告栏
    Public Enum E_调用方式
        字符串
        Uri
    End Enum
    Public Enum E_显示方式
        默认
        分组
    End Enum
    Public Sub New()
        '用于在【设计模式】下显示
        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
    End Sub
    Public Sub New(ByVal 值 As String, ByVal 显示方式 As E_显示方式, Optional ByVal 组标记 As String = "##=")
        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        显示(值, 显示方式, 组标记)
    End Sub
    Public Sub 显示(ByVal 值 As String, ByVal 显示方式 As E_显示方式, ByVal 组标记 As String)
        With ListView_LieBiao
            .View = View.Details
            .HideSelection = False
            .GridLines = True
            .FullRowSelect = True
            .Columns.Clear()
            .Items.Clear()
            .Groups.Clear()
            .Dock = DockStyle.Fill
            ' The single column takes the list's width at the time of the call.
            .Columns.Add("", .Width, HorizontalAlignment.Left)
        End With
        值 = IIf(值 Is Nothing, "", 值)
        Dim 数组 As String() = 值.Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
        Select Case 显示方式
            Case E_显示方式.默认
                For i As Integer = 0 To 数组.Length - 1
                    ListView_LieBiao.Items.Add(New ListViewItem(New String() {数组(i)}))
                Next
            Case E_显示方式.分组 '本方式为分组，并处理最后一个组
                Dim 当前组 As ListViewGroup = Nothing
                For i As Integer = 0 To 数组.Length - 1
                    If 数组(i).StartsWith(组标记) Then
                        ' Takes the text after the marker; for example, "##=News" gives the group
                        ' name "News".
                        Dim 组名 As String = Mid$(数组(i), Len(组标记) + 1, Len(数组(i)))
                        当前组 = ListView_LieBiao.Groups.Add(组名, 组名)
                    Else
                        If 当前组 Is Nothing Then
                            ListView_LieBiao.Items.Add(New ListViewItem(New String() {数组(i)}))
                        Else
                            ListView_LieBiao.Items.Add(New ListViewItem(New String() {数组(i)}, 当前组))
                        End If
                    End If
                Next
            Case Else
                For i As Integer = 0 To 数组.Length - 1
                    ListView_LieBiao.Items.Add(New ListViewItem(New String() {数组(i)}))
                Next
        End Select
    End Sub

    Private Sub UC_公告栏_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
