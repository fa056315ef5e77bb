Namespace My

    'The startup form of the application.
    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Towers_of_Hanoi.Hanoi
        End Sub

    End Class

End Namespace
