Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Hybrid_Servo_Assistant.frmMain
        End Sub

    End Class

End Namespace
