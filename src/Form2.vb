''' <summary>
''' The window an effect's editor is embedded in. Form1 creates it once and reuses it for every
''' track, so closing it by hand only hides it.
''' </summary>
Public Class Form2

    Private Sub Form2_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
        End If
    End Sub

End Class
