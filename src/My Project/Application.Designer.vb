Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.LCD_Monitor.frmUSB
        End Sub
    End Class
End Namespace
