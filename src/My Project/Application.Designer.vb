Namespace My

    ' The start: with MyType WindowsForms the compiler's My.MyApplication holds Sub Main and runs
    ' the form set here as the main form.
    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.ECAT_2610_Configurator.Form1
        End Sub

    End Class

End Namespace
