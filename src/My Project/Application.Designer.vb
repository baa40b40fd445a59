Namespace My

    'Il programma parte dal framework applicativo di Visual Basic, con Form1 come finestra principale.
    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.log_viewer.Form1
        End Sub

    End Class

End Namespace
