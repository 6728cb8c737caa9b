Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.FrontHandPrint.FrontHandPrint
        End Sub
    End Class
End Namespace
