Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.JK_OPT_MT940_PKO.Form1
        End Sub
    End Class
End Namespace
