''' <summary>
''' The effects window: a tick box for each effect slot. Form1 creates it once and reuses it, so
''' closing it by hand only hides it.
''' </summary>
Public Class Form3

    ''' <summary>
    ''' While False, ticking or unticking a box does not call checks(), so Form1 can set all the
    ''' boxes first and apply them once.
    ''' </summary>
    Public VSTsFormEnabled As Boolean

    ''' <summary>
    ''' Writes the digit of each ticked box into Form1.TextBox1, for example "135" for boxes 1, 3
    ''' and 5, whose TextChanged handler enables those effect slots and bypasses the others. The
    ''' text is changed twice, so the handler runs even when the ticks are the same as before.
    ''' </summary>
    Public Sub checks()
        Dim ticked As String = ""
        If CheckBox1.Checked Then ticked = ticked & "1"
        If CheckBox2.Checked Then ticked = ticked & "2"
        If CheckBox3.Checked Then ticked = ticked & "3"
        If CheckBox4.Checked Then ticked = ticked & "4"
        If CheckBox5.Checked Then ticked = ticked & "5"
        If CheckBox6.Checked Then ticked = ticked & "6"
        If CheckBox7.Checked Then ticked = ticked & "7"
        If CheckBox8.Checked Then ticked = ticked & "8"
        Form1.TextBox1.Text = ticked & " "
        Form1.TextBox1.Text = ticked
    End Sub

    Private Sub CheckBoxes_CheckedChanged(sender As Object, e As System.EventArgs) Handles CheckBox1.CheckedChanged, CheckBox2.CheckedChanged, CheckBox3.CheckedChanged, CheckBox4.CheckedChanged, CheckBox5.CheckedChanged, CheckBox6.CheckedChanged, CheckBox7.CheckedChanged, CheckBox8.CheckedChanged
        If VSTsFormEnabled Then checks()
    End Sub

    Private Sub Form3_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
        End If
    End Sub

End Class
