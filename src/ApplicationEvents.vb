Namespace My

    Partial Friend Class MyApplication

        '由主程序以命令行启动：解析命令行，执行命令，不开启主窗体
        Private Sub MyApplication_Startup(sender As Object, e As ApplicationServices.StartupEventArgs) Handles Me.Startup
            解析命令行(e.CommandLine)
            ' Parsing runs first so the main function sees this run's arguments.
            H_启动主函数()
            ' Cancelling Startup ends the application without creating a main form.
            e.Cancel = True
        End Sub

    End Class

End Namespace
