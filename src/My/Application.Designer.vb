Namespace My

    'The project's part of My.MyApplication: it names the form that the program starts with.
    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.TCP___Client_2.Form1
        End Sub
    End Class
End Namespace
