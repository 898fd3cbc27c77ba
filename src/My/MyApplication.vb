Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = My.Forms.SelriVio
            AddHandler System.Windows.Forms.Application.Idle, AddressOf Idle
        End Sub

        ' Under Mono, the quit message of a form closed from inside Application.DoEvents (which the timer's
        ' tick calls) is taken by DoEvents, and the program would stay on with no window: once idle, post it
        ' again, away from the destroyed form.
        Private Sub Idle(sender As Object, e As EventArgs)
            If MainForm Is Nothing OrElse Not MainForm.IsDisposed Then Return
            ApplicationContext.MainForm = Nothing
            System.Windows.Forms.Application.ExitThread()
        End Sub

    End Class

End Namespace
