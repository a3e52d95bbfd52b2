<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UC_公告栏
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ListView_LieBiao = New System.Windows.Forms.ListView()
        Me.SuspendLayout()
        '
        'ListView_LieBiao
        '
        Me.ListView_LieBiao.Location = New System.Drawing.Point(267, 97)
        Me.ListView_LieBiao.Name = "ListView_LieBiao"
        Me.ListView_LieBiao.Size = New System.Drawing.Size(278, 95)
        Me.ListView_LieBiao.TabIndex = 0
        Me.ListView_LieBiao.UseCompatibleStateImageBehavior = False
        '
        'UC_公告栏
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ListView_LieBiao)
        Me.Name = "UC_公告栏"
        Me.Size = New System.Drawing.Size(720, 313)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ListView_LieBiao As System.Windows.Forms.ListView

End Class
