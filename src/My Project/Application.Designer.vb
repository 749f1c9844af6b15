Namespace My

  Partial Friend Class MyApplication

    <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
    Protected Overrides Sub OnCreateMainForm()
      Me.MainForm = Global.Scanner_2_Keyboard.Scanner2Keyboard
    End Sub

  End Class

End Namespace
