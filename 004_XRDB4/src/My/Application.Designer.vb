Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.XRDB4.frmXRDB4
        End Sub

    End Class

End Namespace
