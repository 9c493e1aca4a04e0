Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.BRALAVEL_Custom_AI_Installer.Form1
        End Sub
    End Class
End Namespace
