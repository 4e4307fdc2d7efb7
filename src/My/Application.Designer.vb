Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.NorvaDor.NorvaDor
        End Sub
    End Class
End Namespace
