Namespace My
    ''' <summary>
    ''' The application framework starts fclsMain through My.Forms, so the running main window is
    ''' the My.Forms.fclsMain instance other forms refer to.
    ''' </summary>
    Partial Friend Class MyApplication
        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.WeatherCommander.fclsMain
        End Sub
    End Class
End Namespace
