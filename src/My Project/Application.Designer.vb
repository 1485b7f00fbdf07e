Namespace My

    'The Visual Basic application framework starts the program on Form1's default instance.
    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Reparations.Form1
        End Sub
    End Class
End Namespace
