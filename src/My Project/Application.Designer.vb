Namespace My
    Partial Friend Class MyApplication
        ' Main is the form the application framework opens at start.
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Table_Loader.Main
        End Sub
    End Class
End Namespace
