Namespace My
    Partial Friend Class MyApplication
        Public Sub New()
            Me.SaveMySettingsOnExit = True
        End Sub

        Protected Overrides Sub OnCreateMainForm()
            ' Form_check opens at startup, as the same default instance that the tests reach
            ' through My.Forms.
            Me.MainForm = Global.WindowsApp1.Form_check
        End Sub
    End Class
End Namespace
