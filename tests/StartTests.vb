Imports Xunit

Public Class StartTests

    <Fact>
    Public Sub StartRestoresTheSettings()
        Fresh()
        Assert.True(Directory.Exists(Home & "/vstsave"))
        ' Start takes file names paired with their contents. waveplay.ini holds the folder, X 40,
        ' Y -5, the ASIO tick and device 0. stoper.ini exists but is empty, and player.ini is
        ' absent.
        Start("waveplay.ini", Path.GetTempPath() & vbCrLf & "40" & vbCrLf & "-5" & vbCrLf & "1" & vbCrLf & "0",
              "waveplayfl.ini", "/tmp" & vbCrLf & "/" & vbCrLf,
              "stoptime.ini", "0730", "playtime.ini", "2250", "stoper.ini", "", "waveplayvstform.ini", "10,20,300,100" & vbCrLf)
        UI(Sub()
               Assert.NotNull(Main.Icon)
               ' Trailing slashes are trimmed so the comparison does not hinge on whether either
               ' path ends with one.
               Assert.Equal(Path.GetTempPath().TrimEnd("/"c), Main.FileListBox1.Path.TrimEnd("/"c))
               ' The saved Y of -5 must come back as 0, while X keeps 40.
               Assert.Equal(New Point(40, 0), Main.Location)
               Assert.True(Main.CheckBox4.Checked)
               Assert.Equal(0, Main.ListBox2.SelectedIndex)
               Assert.Equal({"/tmp", "/"}, Main.ListBox1.Items.Cast(Of String)())
               ' Each saved four-digit time is split into its hour and minute.
               Assert.Equal({"07", "30", "22", "50"}, {Main.ComboBox1.Text, Main.ComboBox2.Text, Main.ComboBox3.Text, Main.ComboBox4.Text})
               ' CheckBox1 is ticked only because stoper.ini exists, since its content is empty,
               ' and CheckBox2 stays off because player.ini is missing.
               Assert.True(Main.CheckBox1.Checked)
               Assert.False(Main.CheckBox2.Checked)
               ' waveplayvstform.ini gives the first plugin window's left, top, width and height.
               Assert.Equal(New Rectangle(10, 20, 300, 100), CType(Field("vstForm1"), Form2).Bounds)
           End Sub)
    End Sub

    <Fact>
    Public Sub BrowsingMovesTheFileListWhichShowsOnlyThePattern()
        Dim music As String = Folder("browse", "A.WAV", "b.mp3", "bad.txt")
        Directory.CreateDirectory(music & "/sub")
        Fresh()
        UI(Sub() Main.DirListBox1.Path = music)
        ' A.WAV is listed despite its upper-case extension, while bad.txt and the sub folder are
        ' not.
        Assert.Equal({"A.WAV", "b.mp3"}, UI(Function() Main.FileListBox1.Items.Cast(Of String)().ToArray()))
        ' The last directory entry is double-clicked; the mouse command clicks button 1 twice.
        Press(UI(Function() Main.DirListBox1.Items.Count) - 1, Main.DirListBox1, "click --repeat 2 1")
        WaitFor(Function() UI(Function() Main.FileListBox1.Path) = music & "/sub")
        ' This machine has one drive, so a second one is put in the list to be chosen.
        UI(Sub() Main.DriveListBox1.SelectedIndex = Main.DriveListBox1.Items.Add(music))
        Assert.Equal(music, UI(Function() Main.FileListBox1.Path))
    End Sub

    <Fact>
    Public Sub AFileDraggedOntoTheFileListMovesTheBrowsersToItsFolder()
        Dim music As String = Folder("drag", "a.wav")
        Fresh()
        UI(Sub() Main.FileListBox1.Path = music)
        ' Button 1 is held while the mouse moves down 20 pixels twice, with pauses, and is then
        ' released to make a drag.
        Press(0, mouse:="mousedown 1 sleep 0.3 mousemove_relative 0 20 sleep 0.3 mousemove_relative 0 20 sleep 0.3 mouseup 1")
        WaitFor(Function() UI(Function() Main.DirListBox1.Path) = music)
    End Sub

    <Fact>
    Public Sub AFileDroppedFromAnotherProgramMovesTheBrowsersToItsFolder()
        Dim music As String = Folder("drop", "a.wav")
        Dim other As String = Folder("drop/sub", "z.wav")
        Fresh()
        UI(Sub()
               ' This machine has one drive, so another entry is chosen first for the drop to leave.
               Main.DriveListBox1.SelectedIndex = Main.DriveListBox1.Items.Add(music)
               ' The drop data carries one file path in the sub folder. OnDragDrop is not public,
               ' so it is invoked through reflection on the file list.
               Dim drop As New DragEventArgs(New DataObject(DataFormats.FileDrop, {other & "/z.wav"}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)
               GetType(Control).GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Main.FileListBox1, {drop})
               ' After the drop, the drive must be "/" and both the directory list and the file
               ' list must show the dropped file's folder.
               Assert.Equal({"/", other, other}, {Main.DriveListBox1.Drive, Main.DirListBox1.Path, Main.FileListBox1.Path})
           End Sub)
    End Sub

    <Fact>
    Public Sub FavouritesAreAddedChosenRemovedAndKept()
        Dim music As String = Folder("favourites", "a.wav")
        Dim gone As String = Folder("gone")
        Fresh()
        UI(Sub()
               Main.DirListBox1.Path = music
               Main.Button1.PerformClick()
               ' The widths 579 and 315 are exact pixel checks of the form after these presses.
               Assert.Equal(579, Main.Width)
               Main.Button1.PerformClick()
               Main.DirListBox1.Path = gone
               Main.Button1.PerformClick()
               Main.Button4.PerformClick()
               Assert.Equal(315, Main.Width)
               Main.ListBox1.SelectedIndex = 0
               Assert.Equal(music, Main.FileListBox1.Path)
           End Sub)
        Directory.Delete(gone)
        ' BeginInvoke is used instead of UI so the test is not blocked while the message dialog is
        ' open; Dialog then reads its text. The chosen folder was deleted just before.
        Main.BeginInvoke(Sub() Main.ListBox1.SelectedIndex = 1)
        Assert.Equal("フォルダがありません", Dialog())
        ' Button5 removes the selected missing folder, and the restart must keep only the music
        ' folder.
        UI(Sub() Main.Button5.PerformClick())
        Start()
        Assert.Equal({music}, UI(Function() Main.ListBox1.Items.Cast(Of String)().ToArray()))
    End Sub

    <Fact>
    Public Sub OpenHandsTheFolderToTheDesktopsOpener()
        Dim opener As String = Folder("opener")
        ' The script is named xdg-open and writes its first argument to the file opened. Putting
        ' its folder first on PATH makes it found before any other opener.
        File.WriteAllText(opener & "/xdg-open", "#!/bin/sh" & vbLf & "echo ""$1"" > " & opener & "/opened" & vbLf)
        Shell("chmod", "+x " & opener & "/xdg-open")
        Environment.SetEnvironmentVariable("PATH", opener & ":" & Environment.GetEnvironmentVariable("PATH"))
        Fresh()
        UI(Sub() Main.Button3.PerformClick())
        WaitFor(Function() File.Exists(opener & "/opened"))
        Assert.Equal(UI(Function() Main.FileListBox1.Path), File.ReadAllText(opener & "/opened").Trim())
    End Sub

    <Fact>
    Public Sub TimerSettingsAreSavedAsTheyChange()
        Fresh()
        UI(Sub()
               Main.CheckBox1.Checked = True
               Main.CheckBox2.Checked = True
               Main.ComboBox1.SelectedItem = "07"
               Main.ComboBox2.SelectedItem = "30"
               Main.ComboBox3.SelectedItem = "22"
               Main.ComboBox4.SelectedItem = "50"
           End Sub)
        ' The times are saved as hour and minute with no separator. Ticking the boxes creates
        ' stoper.ini and player.ini, and unticking CheckBox1 deletes stoper.ini.
        Assert.Equal({"0730", "2250"}, {File.ReadAllText(Home & "/stoptime.ini"), File.ReadAllText(Home & "/playtime.ini")})
        Assert.True(File.Exists(Home & "/stoper.ini") And File.Exists(Home & "/player.ini"))
        UI(Sub() Main.CheckBox1.Checked = False)
        Assert.False(File.Exists(Home & "/stoper.ini"))
    End Sub

    <Fact>
    Public Sub CloseWritesWhatTheNextStartRestoresWithTheChosenDevice()
        Dim music As String = Folder("close", "a.wav")
        Fresh()
        UI(Sub()
               Main.DirListBox1.Path = music
               Main.CheckBox4.Checked = True
               Assert.Equal({"ASIO stand-in (plays into asio-out.raw)"}, Main.ListBox2.Items.Cast(Of Object)().Select(Function(item) item.ToString()))
               Main.ListBox2.SelectedIndex = 0
               Main.ListBox1.Items.Add(music)
               Main.Location = New Point(500, 60)
           End Sub)
        Start()
        ' waveplay.ini holds the folder, X, Y, the ASIO tick and the device index, one per CRLF
        ' line with no trailing break.
        Assert.Equal({music, "500", "60", "1", "0"}, Split(File.ReadAllText(Home & "/waveplay.ini"), vbCrLf))
        Assert.Equal(music & vbCrLf, File.ReadAllText(Home & "/waveplayfl.ini"))
        ' The saved plugin window bounds begin with 0,0.
        Assert.StartsWith("0,0,", File.ReadAllText(Home & "/waveplayvstform.ini"))
        Assert.Equal(0, UI(Function() Main.ListBox2.SelectedIndex))
        Press(0)
        WaitFor(Function() Loudness() > 0.05F)
        ' With ASIO unticked the device list is empty, so the saved device is not restored.
        UI(Sub() Main.CheckBox4.Checked = False)
        Start()
        Assert.False(UI(Function() Main.CheckBox4.Checked))
        ' The favourites list still comes back even though the device is not restored.
        Assert.Equal({music}, UI(Function() Main.ListBox1.Items.Cast(Of Object)().ToArray()))
    End Sub

End Class
