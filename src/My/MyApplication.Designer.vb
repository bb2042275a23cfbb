Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = New lh_SqlServerSelect.SelectSqlserverDialog
        End Sub

    End Class

End Namespace
