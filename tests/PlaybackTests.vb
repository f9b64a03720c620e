Imports Un4seen.Bass
Imports Xunit

Public Class PlaybackTests

    <Fact>
    Public Sub PressingAFilePlaysItAndTheTrackBarFollows()
        Open(Folder("play", "a.wav"))
        Press(0)
        WaitFor(Function() Field("stream") <> 0)
        Assert.True(Loudness() > 0.05F)
        WaitFor(Function() UI(Function() Main.TrackBar1.Value) > 0)
    End Sub

    <Fact>
    Public Sub EveryTypePlaysAtItsRate()
        ' Of the six types, only g.dsf, the sixth, is expected at 96000 Hz; every other one is
        ' expected at 44100.
        Open(Folder("types", "b.mp3", "c.m4a", "d.aac", "e.flac", "f.wma", "g.dsf"))
        For index As Integer = 0 To 5
            UI(Sub() Main.FileListBox1.SelectedIndex = index)
            ' PlaybyASIO is run directly for each selected index, and the checks read the stream
            ' it leaves in the stream field.
            Run("PlaybyASIO")
            Assert.Equal(If(index = 5, 96000, 44100), Bass.BASS_ChannelGetInfo(Field("stream")).freq)
            Assert.True(Loudness() > 0.05F)
        Next
    End Sub

    <Fact>
    Public Sub AnUnsupportedFileIsReportedAndTheProgramGoesOn()
        Open(Folder("unsupported", "a.wav", "bad.wav"))
        Press(1)
        ' The exact message text is compared. After the error, pressing the good file must still
        ' start a stream.
        Assert.Equal("サポートしていないファイルフォーマットです", Dialog())
        Press(0)
        WaitFor(Function() Field("stream") <> 0)
    End Sub

    <Fact>
    Public Sub DraggingTheTrackBarSeeks()
        Open(Folder("seek", "a.wav"))
        Press(0)
        WaitFor(Function() Field("stream") <> 0)
        Dim length As Long = Bass.BASS_ChannelGetLength(Field("stream"))
        UI(Sub()
               ' 32768 is treated as the middle of the track bar, so the position must land near
               ' half the length. For a length of 800000 bytes, the accepted range is 399992 to
               ' 404096.
               Main.TrackBar1.Value = 32768
               Run("TrackBar1_MouseUp", Main.TrackBar1, Nothing)
           End Sub)
        Dim position As Long = Bass.BASS_ChannelGetPosition(Field("stream"))
        ' The position must fall on an 8-byte boundary. The margin above half the length is far
        ' wider than the one below, leaving room for playback that goes on after the seek.
        Assert.Equal(0, position Mod 8)
        Assert.InRange(position, length \ 2 - 8, length \ 2 + 4096)
    End Sub

    <Fact>
    Public Sub AtTheEndTheNextFilePlaysThenTheFirstOrTheSameWhenRepeated()
        Open(Folder("next", "a.wav", "b.mp3"))
        Press(1)
        ' The last file is pressed first, so after it ends the selection must wrap to index 0 and
        ' then advance to 1.
        WaitFor(Function() UI(Function() Main.FileListBox1.SelectedIndex) = 0)
        WaitFor(Function() UI(Function() Main.FileListBox1.SelectedIndex) = 1)
        ' With CheckBox3 ticked, the end of b.mp3 starts a new stream while the selection stays at
        ' index 1.
        UI(Sub() Main.CheckBox3.Checked = True)
        Dim stream As Integer = Field("stream")
        WaitFor(Function() Field("stream") <> stream)
        Assert.Equal(1, UI(Function() Main.FileListBox1.SelectedIndex))
        ' With the list moved to a folder of no files, the end plays nothing and the program goes on.
        Dim none As String = Folder("none")
        UI(Sub()
               Main.CheckBox3.Checked = False
               Main.DirListBox1.Path = none
           End Sub)
        stream = Field("stream")
        WaitFor(Function() Loudness() = 0)
        ' The extra second gives time for any new stream to appear; the stream field must still
        ' hold the old handle.
        Thread.Sleep(1000)
        Assert.Equal(stream, UI(Function() Field("stream")))
    End Sub

    <Fact>
    Public Sub StopStopsTheDeviceAndPressingPlaysAgain()
        Open(Folder("stop", "a.wav"))
        Press(0)
        WaitFor(Function() Field("stream") <> 0)
        UI(Sub() Main.Button2.PerformClick())
        ' The pause gives the stop time to take effect before silence is measured.
        Thread.Sleep(700)
        Assert.Equal(0, Loudness())
        Press(0)
        WaitFor(Function() Loudness() > 0.05F)
    End Sub

    <Fact>
    Public Sub TheStopTimerStopsPlaybackWithinItsMinute()
        Open(Folder("stoptimer", "a.wav"))
        Press(0)
        WaitFor(Function() Loudness() > 0.05F)
        ' Waiting until before second 55 keeps the current hour and minute valid while the
        ' settings are made.
        WaitFor(Function() Now.Second < 55)
        UI(Sub()
               Main.CheckBox1.Checked = True
               Main.ComboBox1.SelectedIndex = 0
               ' The stop time is set to the current hour and minute as two-digit text.
               Main.ComboBox1.Text = Now.ToString("HH")
               Main.ComboBox2.Text = Now.ToString("mm")
           End Sub)
        Thread.Sleep(700)
        Assert.Equal(0, Loudness())
    End Sub

    <Fact>
    Public Sub ThePlayTimerPlaysTheSelectedFileOnceThatDay()
        Open(Folder("playtimer", "a.wav"))
        WaitFor(Function() Now.Second < 55)
        UI(Sub()
               Main.FileListBox1.SelectedIndex = 0
               Main.ComboBox3.SelectedIndex = 0
               Main.ComboBox3.Text = Now.ToString("HH")
               Main.ComboBox4.Text = Now.ToString("mm")
               Main.CheckBox2.Checked = True
           End Sub)
        WaitFor(Function() Field("stream") <> 0)
        ' playdate must hold today's date as text once the timer has played.
        Assert.Equal(CDate(Now.Date).ToString, Field("playdate"))
    End Sub

End Class
