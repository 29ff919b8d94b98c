Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' The window that the generated Sub Main runs.
        ''' </summary>
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.MM2HACK.Form1
        End Sub

    End Class

End Namespace
