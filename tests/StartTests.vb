Imports Xunit

Public Class StartTests

    <Fact>
    Public Sub StartRestoresTheSettings()
        Fresh()
        Assert.True(Directory.Exists(Home & "/vstsave"))
        Start("waveplay.ini", Path.GetTempPath() & vbCrLf & "40" & vbCrLf & "-5" & vbCrLf & "1" & vbCrLf & "0",
              "waveplayfl.ini", "/tmp" & vbCrLf & "/" & vbCrLf,
              "stoptime.ini", "0730", "playtime.ini", "2250", "stoper.ini", "")
        UI(Sub()
               Assert.NotNull(Main.Icon)
               Assert.Equal(Path.GetTempPath().TrimEnd("/"c), Main.FileListBox1.Path.TrimEnd("/"c))
               Assert.Equal(New Point(40, 0), Main.Location)
               Assert.True(Main.CheckBox4.Checked)
               Assert.Equal(0, Main.ListBox2.SelectedIndex)
               Assert.Equal({"/tmp", "/"}, Main.ListBox1.Items.Cast(Of String)())
               Assert.Equal({"07", "30", "22", "50"}, {Main.ComboBox1.Text, Main.ComboBox2.Text, Main.ComboBox3.Text, Main.ComboBox4.Text})
               Assert.True(Main.CheckBox1.Checked)
               Assert.False(Main.CheckBox2.Checked)
           End Sub)
    End Sub

End Class
