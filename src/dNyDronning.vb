''' <summary>
''' Click one of four labels to pick a value, which is written as text into ufSjakk.tbValgtBrikke
''' before the dialog closes: lDronning writes "5", lTårn "4", lLøper "3" and lSpringer "2". The
''' label handlers leave DialogResult unset, so a caller reads the choice from that text box rather
''' than from the dialog's result.
''' </summary>
Public Class dNyDronning

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub lDronning_Click(sender As System.Object, e As System.EventArgs) Handles lDronning.Click
        ufSjakk.tbValgtBrikke.Text = "5"
        Me.Close()
    End Sub

    Private Sub lTårn_Click(sender As System.Object, e As System.EventArgs) Handles lTårn.Click
        ufSjakk.tbValgtBrikke.Text = "4"
        Me.Close()
    End Sub

    Private Sub lLøper_Click(sender As System.Object, e As System.EventArgs) Handles lLøper.Click
        ufSjakk.tbValgtBrikke.Text = "3"
        Me.Close()
    End Sub

    Private Sub lSpringer_Click(sender As System.Object, e As System.EventArgs) Handles lSpringer.Click
        ufSjakk.tbValgtBrikke.Text = "2"
        Me.Close()
    End Sub

End Class
