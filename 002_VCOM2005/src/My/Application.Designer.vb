Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.VCOM2005.frmMain
        End Sub

    End Class

End Namespace
