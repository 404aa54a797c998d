Namespace My

    ' My.Application starts the program with the main window.
    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.VeriVane.VeriVane
        End Sub

    End Class

End Namespace
