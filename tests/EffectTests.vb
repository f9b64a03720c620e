Imports Un4seen.Bass.AddOn.Vst
Imports Xunit

Public Class EffectTests

    ''' <summary>Makes a plugin file for each name and returns vsts.ini's text naming them.</summary>
    Private Function Plugins(ParamArray names() As String) As String
        Dim made As String = Folder("plugins")
        For Each name As String In names
            File.WriteAllText(made & "/" & name & ".dll", "")
        Next
        ' The paths keep the order of the names and are joined with CRLF with no break after the
        ' last one, so the first name is the first line; for example Plugins("Gain") returns just
        ' the single path ending in plugins/Gain.dll.
        Return String.Join(vbCrLf, names.Select(Function(name) made & "/" & name & ".dll"))
    End Function

    ''' <summary>
    ''' The window is read from the vstsForm field on each call, so a test always sees whatever
    ''' instance that field holds at that moment.
    ''' </summary>
    Private Function Effects() As Form3
        Return Field("vstsForm")
    End Function

    ''' <summary>
    ''' The name is built from the music file's name, an underscore and its byte length; for example
    ''' a 1000-byte long.wav maps to vstsave/long.wav_1000.ini under Home. FileInfo.Length throws if
    ''' the music file does not exist, so the file must be made before this is called.
    ''' </summary>
    Private Function SettingsOf(music As String, file As String) As String
        Return Home & "/vstsave/" & file & "_" & New FileInfo(music & "/" & file).Length & ".ini"
    End Function

    <Fact>
    Public Sub EachPluginGetsAWindowSizedToItsEditorAndATickBox()
        Open(Folder("effects", "a.wav"), "vsts.ini", Plugins("Reverb", "Echo", "Gain"))
        Press(0)
        WaitFor(Function() Field("stream") <> 0)
        Dim windows As Form2() = {Field("vstForm1"), Field("vstForm2"), Field("vstForm3")}
        UI(Sub()
               Assert.Equal({"Reverb", "Echo", "Gain"}, windows.Select(Function(window) window.Text))
               ' All three windows must share the same 300 by 100 size.
               Assert.All(windows, Sub(window) Assert.Equal(New Size(300, 100), window.Size))
               Assert.Equal({"Reverb", "Echo", "Gain"}, {Effects.CheckBox1.Text, Effects.CheckBox2.Text, Effects.CheckBox3.Text})
               ' With three plugins, the tick boxes up to the third must show and the fourth must
               ' stay hidden. And does not short-circuit, so every part is read.
               Assert.True(Effects.Visible And Effects.CheckBox3.Visible And Not Effects.CheckBox4.Visible)
           End Sub)
    End Sub

    <Fact>
    Public Sub TheTicksBecomeDigitsOnlyWhileTheEffectsWindowIsEnabled()
        Open(Folder("digits", "a.wav"), "vsts.ini", Plugins("Gain"))
        Press(0)
        WaitFor(Function() Field("stream") <> 0)
        UI(Sub()
               ' With eight boxes, unticking the second and fourth leaves the digits of the ticked
               ' ones in order, "135678".
               Effects.CheckBox2.Checked = False
               Effects.CheckBox4.Checked = False
               Assert.Equal("135678", Main.TextBox1.Text)
               ' Once VSTsFormEnabled is False, ticking box 2 again must leave the text unchanged.
               Effects.VSTsFormEnabled = False
               Effects.CheckBox2.Checked = True
               Assert.Equal("135678", Main.TextBox1.Text)
           End Sub)
    End Sub

    <Fact>
    Public Sub AnUntickedEffectIsBypassedEvenWhenTheTicksDoNotChangeAndTickingEnablesIt()
        Dim music As String = Folder("ticks", "long.wav")
        Open(music, "vsts.ini", Plugins("Gain"))
        ' The saved line has the form name~~parameter index~~value and gives Gain's parameter 0
        ' the value 0.25. It is written after Open but before Press, so it is in place when the
        ' track starts.
        File.WriteAllText(SettingsOf(music, "long.wav"), "Gain~~0~~0.25" & vbCrLf)
        Press(0)
        WaitFor(Function() Loudness() > 0.01F)
        ' Gain is unticked, so the 0.25 must not lower the sound; loudness stays within 0.08 to
        ' 0.09.
        Assert.InRange(Loudness(), 0.08F, 0.09F)
        UI(Sub() Effects.CheckBox1.Checked = True)
        ' Ticking the box applies Gain and drops loudness to 0.015 to 0.025. Unticking it brings
        ' back the unaffected level.
        Assert.InRange(Loudness(), 0.015F, 0.025F)
        UI(Sub() Effects.CheckBox1.Checked = False)
        Assert.InRange(Loudness(), 0.08F, 0.09F)
    End Sub

    <Fact>
    Public Sub SaveVstKeepsTheTrackOwnTicksAndValuesOthersGetTheDefault()
        Dim music As String = Folder("savevst", "long1.wav", "long2.wav")
        Open(music, "vsts.ini", Plugins("Echo", "Gain"))
        ' With no file selected there is nothing to save for.
        UI(Sub() Main.Button6.PerformClick())
        Assert.Empty(Directory.GetFiles(Home & "/vstsave"))
        Press(0)
        WaitFor(Function() Field("stream") <> 0)
        UI(Sub()
               ' Gain's parameter 0 is set to 0.5 and Echo is unticked before saving. The file
               ' must then enable only Gain and record Echo at 1 and Gain at 0.5.
               BassVst.BASS_VST_SetParam(Field("vstHandle2"), 0, 0.5F)
               Effects.CheckBox1.Checked = False
               Main.Button6.PerformClick()
           End Sub)
        Dim saved As String() = File.ReadAllLines(SettingsOf(music, "long1.wav"))
        ' Bare "enabledvst:" lines are filtered out, so the check does not depend on how many
        ' empty enable lines the save writes.
        Assert.Equal({"enabledvst:Gain", "Echo~~0~~1", "Gain~~0~~0.5"}, saved.Where(Function(line) line <> "enabledvst:"))
        Press(1)
        ' Track 1 has no saved file of its own, so it gets the default: Echo ticked and Gain's
        ' parameter back at 1.
        WaitFor(Function() UI(Function() Effects.CheckBox1.Checked))
        Assert.Equal(1.0F, BassVst.BASS_VST_GetParam(Field("vstHandle2"), 0))
        ' Going back to track 0 must reload its saved file: Echo unticked, Gain at 0.5, and
        ' loudness between 0.04 and 0.045.
        Press(0)
        WaitFor(Function() Not UI(Function() Effects.CheckBox1.Checked))
        Assert.Equal(0.5F, BassVst.BASS_VST_GetParam(Field("vstHandle2"), 0))
        Assert.InRange(Loudness(), 0.04F, 0.045F)
    End Sub

    <Fact>
    Public Sub AtATracksEndItsValuesCarryOverUnlessTheSettingsNameThem()
        Open(Folder("carry", "a.wav", "b.mp3"), "vsts.ini", Plugins("Echo", "Gain"))
        Press(0)
        WaitFor(Function() Field("stream") <> 0)
        ' default.ini is written while a.wav is playing, so it governs the next track. It enables
        ' only Echo and names only Echo's parameter 0, at 0.75.
        File.WriteAllText(Home & "/vstsave/default.ini", "enabledvst:Echo" & vbCrLf & "Echo~~0~~0.75" & vbCrLf)
        UI(Sub()
               BassVst.BASS_VST_SetParam(Field("vstHandle1"), 0, 0.5F)
               BassVst.BASS_VST_SetParam(Field("vstHandle2"), 0, 0.25F)
           End Sub)
        ' This waits for the automatic move to b.mp3 when a.wav ends.
        WaitFor(Function() UI(Function() Main.FileListBox1.SelectedIndex) = 1)
        WaitFor(Function() Not UI(Function() Effects.CheckBox2.Checked))
        ' Echo takes 0.75 from default.ini, while Gain, which the file does not name, keeps the
        ' 0.25 set during the first track.
        Assert.Equal(0.75F, BassVst.BASS_VST_GetParam(Field("vstHandle1"), 0))
        Assert.Equal(0.25F, BassVst.BASS_VST_GetParam(Field("vstHandle2"), 0))
    End Sub

    <Fact>
    Public Sub ClosedEffectWindowsComeBackAtTheNextTrack()
        Open(Folder("reuse", "a.wav", "b.mp3"), "vsts.ini", Plugins("Gain"))
        Press(0)
        WaitFor(Function() Field("stream") <> 0)
        Dim window As Form2 = Field("vstForm1")
        UI(Sub()
               ' Both the plugin window and the effects window are closed. The next track must
               ' show the same window object again, visible and not disposed.
               window.Close()
               Effects.Close()
           End Sub)
        Assert.False(UI(Function() window.Visible Or Effects.Visible))
        Press(1)
        WaitFor(Function() UI(Function() window.Visible And Effects.Visible And Not window.IsDisposed))
    End Sub

End Class
