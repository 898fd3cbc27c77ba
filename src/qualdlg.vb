''' <summary>
''' A modal dialog for choosing a JPEG save quality: OK or Cancel sets the dialog result and closes
''' it, and each slider change rewrites the label text.
''' </summary>
Public Class qualdlg

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' The caller of ShowDialog gets this result, which is how it tells a confirmed choice from
        ' a cancelled one.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub reglageq_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles reglageq.ValueChanged
        ' Value stays within 1 to 10 (Minimum 1, default Maximum 10); Str$ adds a leading space,
        ' giving "Jpeg :  7 / 10".
        infq.Text = "Qualité de sauvegarde Jpeg : " + Str$(reglageq.Value) + " / 10"
    End Sub
End Class
