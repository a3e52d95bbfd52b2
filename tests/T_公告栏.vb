''' <summary>
''' Checks that UC_公告栏 lists every line as it is in 默认 mode, turns marker lines into group headers
''' in 分组 mode, and clears everything for Nothing, all on one reused control.
''' </summary>
Public Class T_公告栏

    Private Function 各项(ByVal 列表 As ListView) As String()
        ' Each item becomes "header:text", or plain text when it has no group.
        Return 列表.Items.Cast(Of ListViewItem).Select(Function(项) If(项.Group Is Nothing, "", 项.Group.Header & ":") & 项.Text).ToArray()
    End Function

    <Fact>
    Sub 显示_默认与分组_空值不列()
        Dim 值 As String = "欢迎" & vbCrLf & "##=更新" & vbCrLf & "新版本" & vbCrLf & "修正" & vbCrLf & "##=活动" & vbCrLf & "本周"
        Using 公告栏 As New UC_公告栏(值, UC_公告栏.E_显示方式.默认)
            Dim 列表 As ListView = 公告栏.ListView_LieBiao
            Assert.Equal({"欢迎", "##=更新", "新版本", "修正", "##=活动", "本周"}, 各项(列表))
            Assert.Empty(列表.Groups)

            公告栏.显示(值, UC_公告栏.E_显示方式.分组, "##=")
            Assert.Equal({"更新", "活动"}, 列表.Groups.Cast(Of ListViewGroup).Select(Function(组) 组.Header))
            ' "欢迎" comes before any marker, so it stays ungrouped; marker lines become headers,
            ' not items.
            Assert.Equal({"欢迎", "更新:新版本", "更新:修正", "活动:本周"}, 各项(列表))

            公告栏.显示(Nothing, UC_公告栏.E_显示方式.分组, "##=")
            ' Passing Nothing empties the items and groups left by the previous call.
            Assert.Empty(列表.Items)
            Assert.Empty(列表.Groups)
        End Using
    End Sub

End Class
