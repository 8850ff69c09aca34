Namespace My

    Partial Friend Class MyApplication

        ' The running lock screen is the Slider default instance, which PictureBoxEX reads.
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Slider.Slider
        End Sub
    End Class
End Namespace
