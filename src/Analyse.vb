''' <summary>
''' Clicking cbAvbryt sets the Break flag to True; nothing else happens here.
''' </summary>
Public Class Analyse
    Private Sub cbAvbryt_Click(sender As System.Object, e As System.EventArgs) Handles cbAvbryt.Click
        [Break] = True
    End Sub

End Class
