''' <summary>
''' Checks that 对比版本 compares dotted versions numerically, segment by segment, and returns 失败 when
''' the segment counts differ.
''' </summary>
Public Class T_对比版本

    <Fact>
    Sub 逐段比较四段版本_段数不对时失败()
        ' The third segments decide this case: 10 exceeds 3 numerically, so the second argument
        ' counts as newer.
        Assert.Equal(C_消息模块.M_消息_升级相关.远程版本较新, 对比版本("1.2.3.4", "1.2.10.0", Nothing))
        Assert.Equal(C_消息模块.M_消息_升级相关.本地版本较新, 对比版本("2.0.0.0", "1.9.9.9", Nothing))
        Assert.Equal(C_消息模块.M_消息_升级相关.版本号相同, 对比版本("1.0.0.7", "1.0.0.7", Nothing))
        Assert.Equal(C_消息模块.M_消息_升级相关.失败, 对比版本("1.0.0.7", "1.0.7", Nothing))
    End Sub

End Class
