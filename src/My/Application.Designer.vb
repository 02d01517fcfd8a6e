Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Datenaustausch.frmDatenaustausch
        End Sub
    End Class
End Namespace
