Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Quad_GaAsP_Control.My.Forms.frmMain
        End Sub

    End Class

End Namespace
