Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.JK_Import_KiP2.JK_Import_KiP2
        End Sub
    End Class
End Namespace
