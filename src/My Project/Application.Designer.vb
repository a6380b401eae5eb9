Namespace My

    ' The compiler's My template supplies Sub Main, which runs this application.
    Partial Friend Class MyApplication

        ' The main form is Form1's default instance, which MixButton reaches as Form1.
        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.MixWButtons.Form1
        End Sub
    End Class

End Namespace
