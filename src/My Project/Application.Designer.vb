Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.WebDAVConfig.Main
        End Sub

    End Class

End Namespace
