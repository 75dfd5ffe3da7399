Namespace My

    ' The compiler supplies the rest of MyApplication, its Sub Main among it, for MyType WindowsForms.
    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.DemoNevronChartBorderBug.FormMain
        End Sub

    End Class

End Namespace
