Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.QUAROVIO.EMAIL2DB.TestForm
        End Sub
    End Class
End Namespace
