' Plays audio files picked from drive, folder and file browsers through an ASIO output. BASS
' decodes the file, and up to eight VST effects listed in vsts.ini process it, each with its
' editor embedded in its own window. Clicking a file calls PlaybyASIO, which builds the stream,
' attaches the effects and restores their parameters; AsioCallback then pulls audio from the
' stream. At the stream's end EndSync and the stop button pass their request through
' CommandToTimer, and Timer1_Tick carries it out, moves the position bar and fires the daily stop
' and start times. Folder, window, device, favorites, schedule and effect settings live in ini
' files under Documents\waveplay8, read in Form1_Load and written as they change or in
' Form1_FormClosed.
Imports System.IO
Imports Un4seen.Bass
Imports Un4seen.Bass.AddOn.Aac
Imports Un4seen.Bass.AddOn.Flac
Imports Un4seen.BassAsio
Imports Un4seen.Bass.AddOn.Vst

Public Class Form1

    ''' <summary>
    ''' Request for Timer1_Tick: "PLAYNEXT" from EndSync or "STOP" from Button2, set back to "" once
    ''' handled. The tick acts on it only while CheckBox4 is ticked.
    ''' </summary>
    Dim CommandToTimer As String
    ''' <summary>
    ''' Settings folder Documents\waveplay8, created in Form1_Load; every ini file and the vstsave
    ''' subfolder sit under it.
    ''' </summary>
    Dim mydocpath As String
    ''' <summary>
    ''' Date string of the last scheduled start. Timer1_Tick compares it with today so the start
    ''' time fires once a day, and CheckBox2 clears it.
    ''' </summary>
    Private playdate As String
    ''' <summary>
    ''' BASS handle of the current track's stream, replaced by PlaybyASIO for each file and 0 when
    ''' the file could not be opened.
    ''' </summary>
    Private stream As Integer
    ''' <summary>
    ''' True while the position bar's thumb is held, so Timer1_Tick does not move the thumb under
    ''' the mouse.
    ''' </summary>
    Private nowdruging As Boolean
    ''' <summary>
    ''' Panel with one tick box per effect slot; its ticks are written to and restored from the
    ''' vstsave files.
    ''' </summary>
    Private vstsForm As New Form3
    ''' <summary>
    ''' Eight windows, one per effect slot in order, each hosting that slot's embedded editor; their
    ''' bounds go to waveplayvstform.ini in this order.
    ''' </summary>
    Private vstForm1 As New Form2
    Private vstForm2 As New Form2
    Private vstForm3 As New Form2
    Private vstForm4 As New Form2
    Private vstForm5 As New Form2
    Private vstForm6 As New Form2
    Private vstForm7 As New Form2
    Private vstForm8 As New Form2
    ''' <summary>
    ''' Handle returned by BASS_VST_ChannelSetDSP for slot 1; slots 2 to 8 follow the same pattern
    ''' with their own handle, info and window.
    ''' </summary>
    Private vstHandle1 As Integer
    ''' <summary>
    ''' Filled by BASS_VST_GetInfo. Because it is typed Object, productName, editorWidth and
    ''' editorHeight are read from it late-bound.
    ''' </summary>
    Private vstInfo1 As Object = New BASS_VST_INFO()
    Private vstHandle2 As Integer
    Private vstInfo2 As Object = New BASS_VST_INFO()
    Private vstHandle3 As Integer
    Private vstInfo3 As Object = New BASS_VST_INFO()
    Private vstHandle4 As Integer
    Private vstInfo4 As Object = New BASS_VST_INFO()
    Private vstHandle5 As Integer
    Private vstInfo5 As Object = New BASS_VST_INFO()
    Private vstHandle6 As Integer
    Private vstInfo6 As Object = New BASS_VST_INFO()
    Private vstHandle7 As Integer
    Private vstInfo7 As Object = New BASS_VST_INFO()
    Private vstHandle8 As Integer
    Private vstInfo8 As Object = New BASS_VST_INFO()

    Private Sub DirListBox1_Change(ByVal sender As Object, ByVal e As System.EventArgs) Handles DirListBox1.Change
        ' Keeps the file list on the folder just chosen.
        FileListBox1.Path = DirListBox1.Path
    End Sub

    ''' <summary>
    ''' On close, releases ASIO and BASS and writes the setting files that Form1_Load reads back.
    ''' </summary>
    Sub Form1_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        BassAsio.BASS_ASIO_ChannelSetRate(False, 0, 44100)
        BassAsio.BASS_ASIO_Free()
        BassAsio.BASS_ASIO_Free()
        Bass.BASS_Free()
        ' A wide window (579, favorites shown) is narrowed first, with the same 264-pixel shift as
        ' Button4 so the right edge stays put. The stored Left is then that of the narrow window,
        ' which Form1_Load restores at width 315.
        If Me.Width <> 315 Then
            Me.Width = 315
            Me.Left = Me.Left + 264
            If Me.Left > Screen.PrimaryScreen.Bounds.Width - Me.Width Then
                Me.Left = Screen.PrimaryScreen.Bounds.Width - Me.Width
            End If
        End If
        ' waveplay.ini holds five lines: folder, left, top, "1" or "0" for ASIO, and the ASIO
        ' device index. Form1_Load reads them by position, so the order must stay.
        Dim asiochecktemp As String
        If CheckBox4.Checked = True Then
            asiochecktemp = "1"
        Else
            asiochecktemp = "0"
        End If
        WriteFile(mydocpath & "\waveplay.ini", FileListBox1.Path & vbCrLf & Me.Left & vbCrLf & Me.Top & vbCrLf & asiochecktemp & vbCrLf & ListBox2.SelectedIndex.ToString)

        ' One favorite folder per line. An empty list gives an empty file, and Form1_Load skips
        ' blank lines.
        Dim flliststr As String
        For lscount As Integer = 0 To ListBox1.Items.Count - 1
            flliststr = flliststr & ListBox1.Items(lscount).ToString & vbCrLf
        Next
        WriteFile(mydocpath & "\waveplayfl.ini", flliststr)
        Dim vstformsstr As String

        ' One "Left,Top,Width,Height" line per window in slot order. Form1_Load maps line i to
        ' window i, so the order must not change.
        If Not IsNothing(vstForm1) Then
            vstformsstr = vstformsstr & vstForm1.Left & "," & vstForm1.Top & "," & vstForm1.Width & "," & vstForm1.Height & vbCrLf
        End If
        If Not IsNothing(vstForm2) Then
            vstformsstr = vstformsstr & vstForm2.Left & "," & vstForm2.Top & "," & vstForm2.Width & "," & vstForm2.Height & vbCrLf
        End If
        If Not IsNothing(vstForm3) Then
            vstformsstr = vstformsstr & vstForm3.Left & "," & vstForm3.Top & "," & vstForm3.Width & "," & vstForm3.Height & vbCrLf
        End If
        If Not IsNothing(vstForm4) Then
            vstformsstr = vstformsstr & vstForm4.Left & "," & vstForm4.Top & "," & vstForm4.Width & "," & vstForm4.Height & vbCrLf
        End If
        If Not IsNothing(vstForm5) Then
            vstformsstr = vstformsstr & vstForm5.Left & "," & vstForm5.Top & "," & vstForm5.Width & "," & vstForm5.Height & vbCrLf
        End If
        If Not IsNothing(vstForm6) Then
            vstformsstr = vstformsstr & vstForm6.Left & "," & vstForm6.Top & "," & vstForm6.Width & "," & vstForm6.Height & vbCrLf
        End If
        If Not IsNothing(vstForm7) Then
            vstformsstr = vstformsstr & vstForm7.Left & "," & vstForm7.Top & "," & vstForm7.Width & "," & vstForm7.Height & vbCrLf
        End If
        If Not IsNothing(vstForm8) Then
            vstformsstr = vstformsstr & vstForm8.Left & "," & vstForm8.Top & "," & vstForm8.Width & "," & vstForm8.Height & vbCrLf
        End If
        WriteFile(mydocpath & "\waveplayvstform.ini", vstformsstr)
    End Sub

    Private Sub FileListBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
       Handles FileListBox1.MouseDown
        ' Pauses the ASIO output first, even when the press lands below the last item and the
        ' method returns early.
        BassAsio.BASS_ASIO_ChannelPause(False, 0)
        Dim lb As ListBox = CType(sender, ListBox)
        Dim lbItems As New ListBox
        Dim i As Integer
        ' IndexFromPoint gives -1 for a point outside every item.
        Dim cnt As Integer = lb.IndexFromPoint(e.X, e.Y)
        If cnt < 0 Then Exit Sub
        ' Builds the full path of every item, then uses only the one under the mouse.
        For i = 0 To lb.Items.Count - 1
            lbItems.Items.Add(FileListBox1.Path & "\" & lb.Items(i))
        Next i
        ' The drag carries a file drop holding that one full path.
        Dim data As String() = New String() {lbItems.Items(cnt)}
        Dim doData As DataObject = New DataObject(DataFormats.FileDrop, data)
        ' DoDragDrop returns only when the drag ends. A plain click, which ends the drag on
        ' release, therefore also falls through to the playback start below. The file can be
        ' dropped on other programs as a copy.
        lb.DoDragDrop(doData, DragDropEffects.Copy)
        ' With CheckBox4 ticked, PlaybyASIO plays FileListBox1.SelectedItem at once.
        If CheckBox4.Checked = False Then
            CommandToTimer = "PLAY"
        Else
            PlaybyASIO()
        End If
    End Sub

    ''' <summary>
    ''' Startup order matters. BASS is set up before any stream is made, and the saved folder and
    ''' ASIO state are applied. The schedule combos are filled before their saved values are chosen,
    ''' and ASIO is opened last with the device picked from ListBox2.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        vstsForm.Hide()
        vstForm1.Hide()
        vstForm2.Hide()
        vstForm3.Hide()
        vstForm4.Hide()
        vstForm5.Hide()
        vstForm6.Hide()
        vstForm7.Hide()
        vstForm8.Hide()

        BassNet.Registration("user@mail.example", "YOUR-REGISTRATION-KEY")
        ' Device 0 is BASS's no-sound device. Output goes through ASIO, which reads the stream in
        ' AsioCallback.
        Bass.BASS_Init(0, 192000, 0, IntPtr.Zero, Nothing)
        Me.Width = 315
        Dim wpipara(10) As String
        Dim wpiflpara(200) As String
        mydocpath = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\waveplay8"
        Try
            ' MkDir throws when the folder exists; the empty Catch blocks let startup go on in
            ' that case.
            MkDir(mydocpath)
        Catch ex As Exception
        End Try
        Try
            MkDir(mydocpath & "\vstsave")
        Catch ex As Exception
        End Try

        ' Lines are read by position. Each optional line is checked with UBound, so a shorter file
        ' from fewer settings still loads.
        If Dir(mydocpath & "\waveplay.ini") <> "" Then
            wpipara = Split(ReadFile(mydocpath & "\waveplay.ini"), vbCrLf)
            DriveListBox1.Drive = wpipara(0)
            DirListBox1.Path = wpipara(0)
            FileListBox1.Path = wpipara(0)
            ' Negative coordinates are clamped to 0 before being applied.
            If CDbl(wpipara(1)) < 0 Then wpipara(1) = 0
            If CDbl(wpipara(2)) < 0 Then wpipara(2) = 0
            Me.Left = wpipara(1)
            Me.Top = wpipara(2)
            If UBound(wpipara) >= 3 Then
                ' Ticking CheckBox4 here runs CheckBox4_CheckedChanged, which fills ListBox2 with
                ' ASIO devices. That must happen before the saved device index is selected below.
                If wpipara(3) = "1" Then
                    CheckBox4.Checked = True
                Else
                    CheckBox4.Checked = False
                End If
            End If
            ' The device index is applied only with ASIO ticked, because only then has
            ' CheckBox4_CheckedChanged filled ListBox2.
            If UBound(wpipara) >= 4 And CheckBox4.Checked = True Then
                ListBox2.SelectedIndex = wpipara(4)

            End If
        End If

        If Dir(mydocpath & "\waveplayfl.ini") <> "" Then
            wpiflpara = Split(ReadFile(mydocpath & "\waveplayfl.ini"), vbCrLf)
            ' Blank lines are skipped, including the one after the final line break.
            For Each rdline As String In wpiflpara
                If rdline <> "" Then ListBox1.Items.Add(rdline)
            Next
        End If

        ' Hours 00 to 23 and minutes 00, 10, ... 50, padded by zerost; for i = 5, Trim(Str(5)) is
        ' "5" and zerost makes "05".
        For i As Integer = 0 To 23
            ComboBox1.Items.Add(zerost(Trim(Str(i)), 2))
            ComboBox3.Items.Add(zerost(Trim(Str(i)), 2))
        Next
        For i As Integer = 0 To 50 Step 10
            ComboBox2.Items.Add(zerost(Trim(Str(i)), 2))
            ComboBox4.Items.Add(zerost(Trim(Str(i)), 2))
        Next
        ' The ini holds "HHMM", e.g. "2130": Left 2 gives "21" and Right 2 gives "30". kidoflag is
        ' still False, so the combo handlers do not write the file back while only the hour is
        ' set.
        If Dir(mydocpath & "\stoptime.ini") <> "" Then
            ComboBox1.Text = Strings.Left(Replace(ReadFile(mydocpath & "\stoptime.ini"), vbCrLf, ""), 2)
            ComboBox2.Text = Strings.Right(Replace(ReadFile(mydocpath & "\stoptime.ini"), vbCrLf, ""), 2)
        End If
        If Dir(mydocpath & "\playtime.ini") <> "" Then
            ComboBox3.Text = Strings.Left(Replace(ReadFile(mydocpath & "\playtime.ini"), vbCrLf, ""), 2)
            ComboBox4.Text = Strings.Right(Replace(ReadFile(mydocpath & "\playtime.ini"), vbCrLf, ""), 2)
        End If
        If Dir(mydocpath & "\waveplayvstform.ini") <> "" Then
            ' One line an effect window, "Left,Top,Width,Height", as Form1_FormClosed writes them.
            Dim vstforms() As Form2 = {vstForm1, vstForm2, vstForm3, vstForm4, vstForm5, vstForm6, vstForm7, vstForm8}
            Dim vstformlines() As String = Split(ReadFile(mydocpath & "\waveplayvstform.ini"), vbCrLf)
            ' With its trailing line break the file splits into nine parts, the last one empty.
            ' Math.Min keeps i within the eight windows, and lines without exactly four fields are
            ' skipped. PlaybyASIO later resizes each loaded slot's window to its editor, so for
            ' those slots only the saved position lasts.
            For i As Integer = 0 To Math.Min(7, UBound(vstformlines))
                Dim vstbounds() As String = Split(vstformlines(i), ",")
                If UBound(vstbounds) = 3 Then vstforms(i).SetBounds(vstbounds(0), vstbounds(1), vstbounds(2), vstbounds(3))
            Next
        End If
        ' These files are on/off flags: a present file means ticked. Ticking here runs the
        ' CheckedChanged handlers, which write the same empty file again.
        If Dir(mydocpath & "\stoper.ini") <> "" Then
            CheckBox1.Checked = True
        End If
        If Dir(mydocpath & "\player.ini") <> "" Then
            CheckBox2.Checked = True
        End If
        ' Uses the device selected above. With ASIO unticked, ListBox2 has no selection and the
        ' index passed is -1.
        BassAsio.BASS_ASIO_Init(ListBox2.SelectedIndex, BASSASIOInit.BASS_ASIO_THREAD)
        ' From here on the schedule combos write their ini files.
        kidoflag = True
    End Sub

    ''' <summary>
    ''' Reads the whole file as Shift-JIS text, matching the encoding WriteFile uses.
    ''' </summary>
    Private Function ReadFile(ByRef FileName As String) As String

        Dim FileLength As Long = FileLen(FileName)
        Dim Reader As New System.IO.StreamReader(FileName, System.Text.Encoding.GetEncoding("shift-jis"))
        Dim Content As String = Reader.ReadToEnd()
        Reader.Close()
        Return Content
    End Function

    ''' <summary>
    ''' Replaces the file's contents, written as Shift-JIS. An empty Content leaves an empty file,
    ''' which is how the flag files stoper.ini and player.ini are made.
    ''' </summary>
    Private Sub WriteFile(ByRef FileName As String, ByVal Content As String)
        Dim Writer As New System.IO.StreamWriter(FileName, False, System.Text.Encoding.GetEncoding("shift-jis"))
        Writer.Write(Content)
        Writer.Close()
    End Sub

    ''' <summary>
    ''' Appends through File.AppendText, which writes UTF-8 rather than the Shift-JIS of WriteFile.
    ''' </summary>
    Private Sub AppendFile(ByRef FileName As String, ByVal Content As String)
        Dim Writer As StreamWriter = File.AppendText(FileName)
        Writer.Write(Content)
        Writer.Close()
    End Sub

    Private Function URLenc(ByVal URLstring As String) As String
    End Function

    ''' <summary>
    ''' Left-pads with zeros to keta characters, so zerost("7", 2) gives "07". A value longer than
    ''' keta makes the count negative, and New String throws.
    ''' </summary>
    Function zerost(tempstring, ByVal keta) As String

        zerost = New String("0", keta - Len(tempstring)) & Trim(tempstring)

    End Function

    ''' <summary>
    ''' Returns the text before the first instrstr, so leftin("ab=cd", "=") is "ab". Empty input
    ''' returns Nothing. A missing instrstr gives a length of -1, which Strings.Left rejects with an
    ''' exception.
    ''' </summary>
    Function leftin(tempstring, ByVal instrstr) As String
        If tempstring = "" Then
        Else
            leftin = Strings.Left(tempstring, InStr(tempstring, instrstr) - 1)
        End If
    End Function

    ''' <summary>
    ''' Returns the text after the first instrstr, so mider("ab=cd", "=") is "cd". If instrstr is
    ''' absent, InStr gives 0 and the result drops the first Len(instrstr) characters: mider("abc",
    ''' "=") is "bc".
    ''' </summary>
    Function mider(tempstring, ByVal instrstr) As String
        mider = Mid(tempstring, InStr(tempstring, instrstr) + Len(instrstr))
    End Function

    ''' <summary>
    ''' Per-slot parameter snapshots, indices 0 to 512. vstParamSave and vstParamLoad use them to
    ''' carry settings from one track's plugin instances to the next.
    ''' </summary>
    Private tempVSTparams1(512) As Single
    Private tempVSTparams2(512) As Single
    Private tempVSTparams3(512) As Single
    Private tempVSTparams4(512) As Single
    Private tempVSTparams5(512) As Single
    Private tempVSTparams6(512) As Single
    Private tempVSTparams7(512) As Single
    Private tempVSTparams8(512) As Single
    ''' <summary>
    ''' productName of each slot's plugin. vstParamFileSave and vstParamFileLoad use it as the key
    ''' in the vstsave files.
    ''' </summary>
    Private tempVSTname1 As String
    Private tempVSTname2 As String
    Private tempVSTname3 As String
    Private tempVSTname4 As String
    Private tempVSTname5 As String
    Private tempVSTname6 As String
    Private tempVSTname7 As String
    Private tempVSTname8 As String

    ''' <summary>
    ''' Copies every parameter of each slot's plugin into that slot's snapshot array. EndSync calls
    ''' it as a track ends so the next track can start with the same settings.
    ''' </summary>
    Private Sub vstParamSave()

        If vstHandle1 & "" <> "" Then
            For parami = 0 To BassVst.BASS_VST_GetParamCount(vstHandle1) - 1
                tempVSTparams1(parami) = BassVst.BASS_VST_GetParam(vstHandle1, parami)
            Next parami
        End If
        If vstHandle2 & "" <> "" Then
            For parami = 0 To BassVst.BASS_VST_GetParamCount(vstHandle2) - 1
                tempVSTparams2(parami) = BassVst.BASS_VST_GetParam(vstHandle2, parami)
            Next parami
        End If
        If vstHandle3 & "" <> "" Then
            For parami = 0 To BassVst.BASS_VST_GetParamCount(vstHandle3) - 1
                tempVSTparams3(parami) = BassVst.BASS_VST_GetParam(vstHandle3, parami)
            Next parami
        End If
        If vstHandle4 & "" <> "" Then
            For parami = 0 To BassVst.BASS_VST_GetParamCount(vstHandle4) - 1
                tempVSTparams4(parami) = BassVst.BASS_VST_GetParam(vstHandle4, parami)
            Next parami
        End If
        If vstHandle5 & "" <> "" Then
            For parami = 0 To BassVst.BASS_VST_GetParamCount(vstHandle5) - 1
                tempVSTparams5(parami) = BassVst.BASS_VST_GetParam(vstHandle5, parami)
            Next parami
        End If
        If vstHandle6 & "" <> "" Then
            For parami = 0 To BassVst.BASS_VST_GetParamCount(vstHandle6) - 1
                tempVSTparams6(parami) = BassVst.BASS_VST_GetParam(vstHandle6, parami)
            Next parami
        End If
        If vstHandle7 & "" <> "" Then
            For parami = 0 To BassVst.BASS_VST_GetParamCount(vstHandle7) - 1
                tempVSTparams7(parami) = BassVst.BASS_VST_GetParam(vstHandle7, parami)
            Next parami
        End If
        If vstHandle8 & "" <> "" Then
            For parami = 0 To BassVst.BASS_VST_GetParamCount(vstHandle8) - 1
                tempVSTparams8(parami) = BassVst.BASS_VST_GetParam(vstHandle8, parami)
            Next parami
        End If
    End Sub

    ''' <summary>
    ''' Writes the current tick boxes and all effect parameters to the track's own file, or to
    ''' default.ini when def is "default".
    ''' </summary>
    Private Sub vstParamFileSave(Optional ByVal def As String = "")

        Dim savefilename As String
        If def = "default" Then
            savefilename = mydocpath & "\vstsave\default.ini"
        Else
            ' Files are keyed by name and byte size: "song.flac" of 1234567 bytes gives
            ' "song.flac_1234567.ini", so same-named files of different sizes get separate
            ' settings. A file must be selected, which Button6 checks.
            savefilename = mydocpath & "\vstsave\" & FileListBox1.SelectedItem.ToString & "_" & FileLen(FileListBox1.Path & "\" & FileListBox1.SelectedItem.ToString) & ".ini"
        End If
        Dim objWriter As New System.IO.StreamWriter(savefilename, False, System.Text.Encoding.GetEncoding("shift_jis"))

        ' First section: one "enabledvst:<name>" line per ticked box of the panel.
        With vstsForm
            If .CheckBox1.Checked Then
                objWriter.Write("enabledvst:" & tempVSTname1 & vbCrLf)
            End If
            If .CheckBox2.Checked Then
                objWriter.Write("enabledvst:" & tempVSTname2 & vbCrLf)
            End If

            If .CheckBox3.Checked Then
                objWriter.Write("enabledvst:" & tempVSTname3 & vbCrLf)
            End If
            If .CheckBox4.Checked Then
                objWriter.Write("enabledvst:" & tempVSTname4 & vbCrLf)
            End If
            If .CheckBox5.Checked Then
                objWriter.Write("enabledvst:" & tempVSTname5 & vbCrLf)
            End If
            If .CheckBox6.Checked Then
                objWriter.Write("enabledvst:" & tempVSTname6 & vbCrLf)
            End If
            If .CheckBox7.Checked Then
                objWriter.Write("enabledvst:" & tempVSTname7 & vbCrLf)
            End If
            If .CheckBox8.Checked Then
                objWriter.Write("enabledvst:" & tempVSTname8 & vbCrLf)
            End If

        End With
        ' Second section: one "<name>~~<index>~~<value>" line per parameter, e.g.
        ' "Reverb~~3~~0.5", refreshing the snapshot arrays as it goes. The value uses the current
        ' culture's Single format, which CSng reads back in vstParamFileLoad.
        If vstHandle1 & "" <> "" Then
            For parami = 0 To BassVst.BASS_VST_GetParamCount(vstHandle1) - 1
                tempVSTparams1(parami) = BassVst.BASS_VST_GetParam(vstHandle1, parami)
                objWriter.Write(tempVSTname1 & "~~" & parami & "~~" & tempVSTparams1(parami).ToString & vbCrLf)
            Next parami
        End If
        If vstHandle2 & "" <> "" Then
            For parami = 0 To BassVst.BASS_VST_GetParamCount(vstHandle2) - 1
                tempVSTparams2(parami) = BassVst.BASS_VST_GetParam(vstHandle2, parami)
                objWriter.Write(tempVSTname2 & "~~" & parami & "~~" & tempVSTparams2(parami).ToString & vbCrLf)
            Next parami
        End If
        If vstHandle3 & "" <> "" Then
            For parami = 0 To BassVst.BASS_VST_GetParamCount(vstHandle3) - 1
                tempVSTparams3(parami) = BassVst.BASS_VST_GetParam(vstHandle3, parami)
                objWriter.Write(tempVSTname3 & "~~" & parami & "~~" & tempVSTparams3(parami).ToString & vbCrLf)
            Next parami
        End If
        If vstHandle4 & "" <> "" Then
            For parami = 0 To BassVst.BASS_VST_GetParamCount(vstHandle4) - 1
                tempVSTparams4(parami) = BassVst.BASS_VST_GetParam(vstHandle4, parami)
                objWriter.Write(tempVSTname4 & "~~" & parami & "~~" & tempVSTparams4(parami).ToString & vbCrLf)
            Next parami
        End If
        If vstHandle5 & "" <> "" Then
            For parami = 0 To BassVst.BASS_VST_GetParamCount(vstHandle5) - 1
                tempVSTparams5(parami) = BassVst.BASS_VST_GetParam(vstHandle5, parami)
                objWriter.Write(tempVSTname5 & "~~" & parami & "~~" & tempVSTparams5(parami).ToString & vbCrLf)
            Next parami
        End If
        If vstHandle6 & "" <> "" Then
            For parami = 0 To BassVst.BASS_VST_GetParamCount(vstHandle6) - 1
                tempVSTparams6(parami) = BassVst.BASS_VST_GetParam(vstHandle6, parami)
                objWriter.Write(tempVSTname6 & "~~" & parami & "~~" & tempVSTparams6(parami).ToString & vbCrLf)
            Next parami
        End If
        If vstHandle7 & "" <> "" Then
            For parami = 0 To BassVst.BASS_VST_GetParamCount(vstHandle7) - 1
                tempVSTparams7(parami) = BassVst.BASS_VST_GetParam(vstHandle7, parami)
                objWriter.Write(tempVSTname7 & "~~" & parami & "~~" & tempVSTparams7(parami).ToString & vbCrLf)
            Next parami
        End If
        If vstHandle8 & "" <> "" Then
            For parami = 0 To BassVst.BASS_VST_GetParamCount(vstHandle8) - 1
                tempVSTparams8(parami) = BassVst.BASS_VST_GetParam(vstHandle8, parami)
                objWriter.Write(tempVSTname8 & "~~" & parami & "~~" & tempVSTparams8(parami).ToString & vbCrLf)
            Next parami
        End If
        objWriter.Close()

    End Sub

    ''' <summary>
    ''' Falls back to default.ini when the track has no file of its own, and writes default.ini from
    ''' the current ticks and parameters when there is none yet. All eight checkboxes are cleared
    ''' first, so any effect not listed in the file ends up unticked.
    ''' </summary>
    Private Sub vstParamFileLoad()
        ' Same naming rule as vstParamFileSave: track name, "_", byte size, ".ini".
        Dim loadfilename As String = mydocpath & "\vstsave\" & FileListBox1.SelectedItem.ToString & "_" & FileLen(FileListBox1.Path & "\" & FileListBox1.SelectedItem.ToString) & ".ini"
        Dim tmpval(2) As String
        If Dir(loadfilename) = "" Then
            loadfilename = mydocpath & "\vstsave\default.ini"
            ' On the first play without default.ini, the values just set up become the default,
            ' and that file is then read straight back.
            If Dir(loadfilename) = "" Then vstParamFileSave("default")
        End If
        Dim llinestr As String = ReadFile(loadfilename)
        Dim sreader As New System.IO.StringReader(llinestr)
        vstsForm.VSTsFormEnabled = False
        vstsForm.CheckBox1.Checked = False
        vstsForm.CheckBox2.Checked = False
        vstsForm.CheckBox3.Checked = False
        vstsForm.CheckBox4.Checked = False
        vstsForm.CheckBox5.Checked = False
        vstsForm.CheckBox6.Checked = False
        vstsForm.CheckBox7.Checked = False
        vstsForm.CheckBox8.Checked = False


        Do While sreader.Peek() > -1
            Dim llinestr2 As String = sreader.ReadLine()

            ' Lines without "~~" are tick lines. Names match by containment, so
            ' "enabledvst:Reverb2" also ticks a slot whose name is "Reverb".
            If InStr(llinestr2, "~~") = 0 Then
                If InStr(llinestr2, "enabledvst:" & tempVSTname1) <> 0 Then
                    vstsForm.CheckBox1.Checked = True
                End If
                If InStr(llinestr2, "enabledvst:" & tempVSTname2) <> 0 Then
                    vstsForm.CheckBox2.Checked = True
                End If
                If InStr(llinestr2, "enabledvst:" & tempVSTname3) <> 0 Then
                    vstsForm.CheckBox3.Checked = True
                End If
                If InStr(llinestr2, "enabledvst:" & tempVSTname4) <> 0 Then
                    vstsForm.CheckBox4.Checked = True
                End If
                If InStr(llinestr2, "enabledvst:" & tempVSTname5) <> 0 Then
                    vstsForm.CheckBox5.Checked = True
                End If
                If InStr(llinestr2, "enabledvst:" & tempVSTname6) <> 0 Then
                    vstsForm.CheckBox6.Checked = True
                End If
                If InStr(llinestr2, "enabledvst:" & tempVSTname7) <> 0 Then
                    vstsForm.CheckBox7.Checked = True
                End If
                If InStr(llinestr2, "enabledvst:" & tempVSTname8) <> 0 Then
                    vstsForm.CheckBox8.Checked = True
                End If
            Else
                ' A parameter line goes to every slot whose name equals its first field. With one
                ' plugin in two slots, both receive both blocks, and the block written last wins.
                tmpval = Split(llinestr2, "~~")
                If tmpval(0) = tempVSTname1 Then
                    BassVst.BASS_VST_SetParam(vstHandle1, CInt(tmpval(1)), CSng(tmpval(2)))
                End If
                If tmpval(0) = tempVSTname2 Then
                    BassVst.BASS_VST_SetParam(vstHandle2, CInt(tmpval(1)), CSng(tmpval(2)))
                End If
                If tmpval(0) = tempVSTname3 Then
                    BassVst.BASS_VST_SetParam(vstHandle3, CInt(tmpval(1)), CSng(tmpval(2)))
                End If
                If tmpval(0) = tempVSTname4 Then
                    BassVst.BASS_VST_SetParam(vstHandle4, CInt(tmpval(1)), CSng(tmpval(2)))
                End If
                If tmpval(0) = tempVSTname5 Then
                    BassVst.BASS_VST_SetParam(vstHandle5, CInt(tmpval(1)), CSng(tmpval(2)))
                End If
                If tmpval(0) = tempVSTname6 Then
                    BassVst.BASS_VST_SetParam(vstHandle6, CInt(tmpval(1)), CSng(tmpval(2)))
                End If
                If tmpval(0) = tempVSTname7 Then
                    BassVst.BASS_VST_SetParam(vstHandle7, CInt(tmpval(1)), CSng(tmpval(2)))
                End If
                If tmpval(0) = tempVSTname8 Then
                    BassVst.BASS_VST_SetParam(vstHandle8, CInt(tmpval(1)), CSng(tmpval(2)))
                End If

            End If
        Loop
        ' checks() runs only after every line is read, so it sees the final ticks.
        vstsForm.VSTsFormEnabled = True
        vstsForm.checks()
        sreader.Close()

    End Sub


    ''' <summary>
    ''' Writes each slot's snapshot back into its plugin, one parameter at a time. PlaybyASIO calls
    ''' it on the fresh plugin instances before the track's own file is applied.
    ''' </summary>
    Private Sub vstParamLoad()
        If vstHandle1 & "" <> "" Then
            For parami = 0 To BassVst.BASS_VST_GetParamCount(vstHandle1) - 1
                BassVst.BASS_VST_SetParam(vstHandle1, parami, tempVSTparams1(parami))
            Next parami
        End If
        If vstHandle2 & "" <> "" Then
            For parami = 0 To BassVst.BASS_VST_GetParamCount(vstHandle2) - 1
                BassVst.BASS_VST_SetParam(vstHandle2, parami, tempVSTparams2(parami))
            Next parami
        End If
        If vstHandle3 & "" <> "" Then
            For parami = 0 To BassVst.BASS_VST_GetParamCount(vstHandle3) - 1
                BassVst.BASS_VST_SetParam(vstHandle3, parami, tempVSTparams3(parami))
            Next parami
        End If
        If vstHandle4 & "" <> "" Then
            For parami = 0 To BassVst.BASS_VST_GetParamCount(vstHandle4) - 1
                BassVst.BASS_VST_SetParam(vstHandle4, parami, tempVSTparams4(parami))
            Next parami
        End If
        If vstHandle5 & "" <> "" Then
            For parami = 0 To BassVst.BASS_VST_GetParamCount(vstHandle5) - 1
                BassVst.BASS_VST_SetParam(vstHandle5, parami, tempVSTparams5(parami))
            Next parami
        End If
        If vstHandle5 & "" <> "" Then
            For parami = 0 To BassVst.BASS_VST_GetParamCount(vstHandle5) - 1
                BassVst.BASS_VST_SetParam(vstHandle5, parami, tempVSTparams5(parami))
            Next parami
        End If
        If vstHandle6 & "" <> "" Then
            For parami = 0 To BassVst.BASS_VST_GetParamCount(vstHandle6) - 1
                BassVst.BASS_VST_SetParam(vstHandle6, parami, tempVSTparams6(parami))
            Next parami
        End If
        If vstHandle7 & "" <> "" Then
            For parami = 0 To BassVst.BASS_VST_GetParamCount(vstHandle7) - 1
                BassVst.BASS_VST_SetParam(vstHandle7, parami, tempVSTparams7(parami))
            Next parami
        End If
        If vstHandle8 & "" <> "" Then
            For parami = 0 To BassVst.BASS_VST_GetParamCount(vstHandle8) - 1
                BassVst.BASS_VST_SetParam(vstHandle8, parami, tempVSTparams8(parami))
            Next parami
        End If

    End Sub


    ''' <summary>
    ''' Stream-end sync. Registered with BASS_SYNC_MIXTIME, it runs on the thread doing the
    ''' decoding, not the UI thread. It therefore only saves the parameters, silences and pauses the
    ''' ASIO channel, and leaves the switch to the next file to Timer1_Tick.
    ''' </summary>
    Private Sub EndSync(ByVal handle As Integer, ByVal channel As Integer, ByVal data As Integer, ByVal user As IntPtr)

        vstParamSave()
        BassAsio.BASS_ASIO_ChannelPause(0, 0)
        ' PlaybyASIO sets this volume back to 1 before the next start.
        BassAsio.BASS_ASIO_ChannelSetVolume(0, 0, 0)
        CommandToTimer = "PLAYNEXT"
    End Sub

    ''' <summary>
    ''' Stops Timer1_Tick from moving the thumb until MouseUp has seeked.
    ''' </summary>
    Private Sub TrackBar1_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TrackBar1.MouseDown
        nowdruging = True
    End Sub

    Private Sub TrackBar1_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TrackBar1.MouseUp

        ' Bar value maps linearly to bytes: value 32768 on a 1,000,000-byte stream seeks to byte
        ' 500,000.
        Dim len As Long = Bass.BASS_ChannelGetLength(stream)
        Dim seek As Long = CLng((TrackBar1.Value / 65536) * len)
        Bass.BASS_ChannelSetPosition(stream, seek)
        nowdruging = False
    End Sub

    ''' <summary>
    ''' Runs only with ASIO ticked. Each tick handles a pending command or, with none, moves the
    ''' position bar; then it checks the daily stop and start times.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim poseek As Long
        Dim lenseek As Long

        If CheckBox4.Checked = True Then
            Dim targettime As String
            ' Advances to the next file and wraps to index 0 after the last one. With CheckBox3
            ' ("repeat this track") ticked the index is kept, so the same file plays again. When no
            ' file is selected then (the list shows an empty folder, or another folder with repeat
            ' ticked), nothing plays.
            If CommandToTimer = "PLAYNEXT" Then

                If CheckBox3.Checked = False And FileListBox1.Items.Count <> 0 Then
                    If FileListBox1.SelectedIndex = FileListBox1.Items.Count - 1 Then
                        FileListBox1.SelectedIndex = 0
                    Else
                        FileListBox1.SelectedIndex = FileListBox1.SelectedIndex + 1
                    End If
                End If
                CommandToTimer = ""
                If FileListBox1.SelectedItems.Count <> 0 Then PlaybyASIO()
            ElseIf CommandToTimer = "STOP" Then
                ' Stops only the ASIO output; the stream is not freed.
                BassAsio.BASS_ASIO_Stop()
                CommandToTimer = ""
            Else
                If nowdruging = False Then

                    ' Position 500,000 of 1,000,000 bytes gives Int(32767.5) = 32767. A ratio of 1
                    ' or more gives 65535 or higher and is not assigned, so the bar keeps its last
                    ' value.
                    lenseek = Bass.BASS_ChannelGetLength(stream)
                    poseek = Bass.BASS_ChannelGetPosition(stream)
                    If Int(poseek / lenseek * 65535) < 65535 Then TrackBar1.Value = Int(poseek / lenseek * 65535)
                End If
            End If
            ' Both the time file and the flag file must exist. Now.TimeOfDay's first five
            ' characters are "HH:mm", so 21:30:15.2 gives "21:30", matching combos 21 and 30. The
            ' stop repeats on every tick of that minute.
            If (Dir(mydocpath & "\stoptime.ini") <> "") And (Dir(mydocpath & "\stoper.ini") <> "") Then
                targettime = ComboBox1.Text & ":" & ComboBox2.Text
                If Strings.Left(Now.TimeOfDay.ToString, 5) = targettime Then
                    BassAsio.BASS_ASIO_Stop()
                End If
            End If
            ' Starts once a day. When the time matches, playdate is set to today's date, so later
            ' ticks of that minute and the rest of the day are skipped. A file must be selected.
            If (playdate <> Now.Date.ToString) And (Dir(mydocpath & "\playtime.ini") <> "") And (Dir(mydocpath & "\player.ini") <> "") And FileListBox1.SelectedItems.Count <> 0 Then
                targettime = ComboBox3.Text & ":" & ComboBox4.Text
                If Strings.Left(Now.TimeOfDay.ToString, 5) = targettime Then
                    playdate = Now.Date.ToString
                    PlaybyASIO()
                End If
            End If
        End If

    End Sub

    Private Sub DriveListBox1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DriveListBox1.SelectedValueChanged
        ' Moves the folder list to the chosen drive, and the file list after it.
        DirListBox1.Path = DriveListBox1.Drive
        FileListBox1.Path = DirListBox1.Path
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Two-stage button: the first click only widens the window to 579 to show the favorites,
        ' and a click on the wide window adds the current folder. The add test runs before the
        ' widening, so the widening click adds nothing.
        If Me.Width = 579 Then ListBox1.Items.Add(DirListBox1.Path)
        If Me.Width = 315 Then Me.Width = 579
        ' Keeps the right edge on screen: on a 1920-pixel screen, a 579-wide window at Left 1500
        ' moves to 1341.
        If Me.Left > Screen.PrimaryScreen.Bounds.Width - Me.Width Then
            Me.Left = Screen.PrimaryScreen.Bounds.Width - Me.Width
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Narrows to 315 and shifts right by 264, the width difference, so the right edge stays
        ' put: Left 1000 at width 579 ends at 1579, and so does Left 1264 at width 315.
        Me.Width = 315
        Me.Left = Me.Left + 264
        If Me.Left > Screen.PrimaryScreen.Bounds.Width - Me.Width Then
            Me.Left = Screen.PrimaryScreen.Bounds.Width - Me.Width
        End If

    End Sub

    ''' <summary>
    ''' Timer1_Tick checks the flag file, not the box, for the daily stop.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked = True Then
            WriteFile(mydocpath & "\stoper.ini", "")
        Else
            If Dir(mydocpath & "\stoper.ini") <> "" Then Kill(mydocpath & "\stoper.ini")
        End If
    End Sub

    ''' <summary>
    ''' player.ini likewise gates the daily start.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        If CheckBox2.Checked = True Then
            WriteFile(mydocpath & "\player.ini", "")
        Else
            If Dir(mydocpath & "\player.ini") <> "" Then Kill(mydocpath & "\player.ini")
        End If
        ' Clearing playdate lets the start fire again today after re-enabling.
        playdate = ""
    End Sub
    ''' <summary>
    ''' False until the end of Form1_Load, so the combo handlers below do not save while startup
    ''' sets their values.
    ''' </summary>
    Dim kidoflag As Boolean

    Private Sub ComboBox1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedValueChanged
        If kidoflag = True Then
            ' stoptime.ini stores hour and minute joined, e.g. "21" and "30" as "2130", read back
            ' with Left and Right 2.
            WriteFile(mydocpath & "\stoptime.ini", ComboBox1.Text & ComboBox2.Text)
        End If

    End Sub


    Private Sub ComboBox2_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedValueChanged
        If kidoflag = True Then
            WriteFile(mydocpath & "\stoptime.ini", ComboBox1.Text & ComboBox2.Text)
        End If
    End Sub

    Private Sub ComboBox3_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedValueChanged
        If kidoflag = True Then
            ' playtime.ini uses the same "HHMM" form for the daily start.
            WriteFile(mydocpath & "\playtime.ini", ComboBox3.Text & ComboBox4.Text)
        End If
    End Sub

    Private Sub ComboBox4_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedValueChanged
        If kidoflag = True Then
            WriteFile(mydocpath & "\playtime.ini", ComboBox3.Text & ComboBox4.Text)
        End If
    End Sub


    Private Sub Button2_Click(sender As Object, e As System.EventArgs) Handles Button2.Click
        ' Handled in Timer1_Tick, and only while ASIO is ticked.
        CommandToTimer = "STOP"
    End Sub

    Private Sub FileListBox1_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles FileListBox1.DragEnter
        ' Only file drops are accepted, as copies.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' A dropped file, including one dragged from this list, switches all three browsers to its
    ''' folder. The folder is the text before the last "\" or "/".
    ''' </summary>
    Private Sub FileListBox1_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles FileListBox1.DragDrop
        ' Only the first dropped file counts. For "D:\Music\a.flac" the last "\" is at 9, so Left
        ' 8 gives "D:\Music".
        Dim dropfilesstring As String() = CType(e.Data.GetData(DataFormats.FileDrop, False), String())
        Dim dirname = Strings.Left(dropfilesstring(0), Math.Max(InStrRev(dropfilesstring(0), "\"), InStrRev(dropfilesstring(0), "/")) - 1)

        DriveListBox1.Drive = dirname
        DirListBox1.Path = dirname
        FileListBox1.Path = dirname
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        ' A favorite click sends all three browsers to that folder. For a folder that no longer
        ' exists, the throw is caught and a message box is shown; a browser already set before the
        ' throw keeps its new value.
        Try
            If ListBox1.SelectedItems.Count <> 0 Then
                DriveListBox1.Drive = ListBox1.Text
                DirListBox1.Path = ListBox1.Text
                FileListBox1.Path = ListBox1.Text
            End If
        Catch ex As Exception
            MsgBox("フォルダがありません")
        End Try

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Mono's Process.Start of a folder does not reach the desktop's opener, so the folder is
        ' handed to xdg-open.
        System.Diagnostics.Process.Start("xdg-open", """" & FileListBox1.Path & """")
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Does nothing when no favorite is selected.
        If ListBox1.SelectedIndex = -1 Then
        Else
            ListBox1.Items.RemoveAt(ListBox1.SelectedIndex)
        End If
    End Sub


    ''' <summary>
    ''' Ticking rebuilds ListBox2 from BASS_ASIO_GetDeviceInfo, device 0 upward until it returns
    ''' False, so list index equals ASIO device number as BASS_ASIO_Init in Form1_Load expects.
    ''' Unticking changes nothing here.
    ''' </summary>
    Private Sub CheckBox4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox4.CheckedChanged
        Dim device_info As BASS_ASIO_DEVICEINFO
        Dim i As Integer
        If CheckBox4.Checked = True Then
            i = 0
            ListBox2.Items.Clear()
            device_info = New BASS_ASIO_DEVICEINFO()

            While (BassAsio.BASS_ASIO_GetDeviceInfo(i, device_info))
                ListBox2.Items.Add(device_info.ToString)
                i += 1
            End While
            TrackBar1.Visible = True
        End If


    End Sub


    ''' <summary>
    ''' While True, AsioCallback returns 0 and reads no audio. PlaybyASIO holds it True while the
    ''' stream and effects are being replaced.
    ''' </summary>
    Private noshift As Boolean
    Private Const BASS_CONFIG_DSD_FREQ As Integer = 67584
    Private Const BASS_CONFIG_DSD_GAIN As Integer = 67585
    Private Const BASS_DSD_RAW As Integer = 512
    Private Const BASS_DSD_DOP As Integer = 1024
    Private Const BASS_CTYPE_STREAM_DSD As Integer = 71424
    Private Const BASS_ATTRIB_DSD_GAIN As Integer = 81920
    Private Const BASS_ATTRIB_DSD_RATE As Integer = 81921
    ''' <summary>
    ''' Kept in a field so the delegate handed to native ASIO stays alive while the driver calls it;
    ''' _mySync does the same for the end sync.
    ''' </summary>
    Private _myAsioProc As ASIOPROC

    Public Declare Function BASS_DSD_StreamCreateFile Lib "bassdsd.dll" (ByVal mem As Integer, ByVal file As String, ByVal offset As Long, ByVal length As Long, ByVal flags As Integer, ByVal freq As Integer) As Integer
    Public Declare Function BASS_DSD_StreamCreateFileUser Lib "bassdsd.dll" (ByVal system As Long, ByVal flags As Long, ByVal procs As Long, ByVal user As Long, ByVal freq As Long) As Long

    ''' <summary>
    ''' Plays FileListBox1.SelectedItem through ASIO. Order: silence the callback, free the old
    ''' stream, open the new one, set the end sync and rates, enable the ASIO channel, attach the
    ''' effects, restore their parameters, then unmute and start.
    ''' </summary>
    Private Sub PlaybyASIO()

        Dim VSTnamelist() As String = New String(10) {}
        Dim info As BASS_CHANNELINFO
        noshift = True
        BassAsio.BASS_ASIO_ChannelPause(0, 0)
        ' Cleared before the old stream is freed; new delegates are made only once the new stream
        ' exists.
        _mySync = Nothing ' free the callback
        _myAsioProc = Nothing
        Bass.BASS_PluginLoad("C:\Users\user\Documents\Visual Studio 2010\Projects\WavePlay8\WavePlay8\bin\Debug\Bass_aac.dll")
        Bass.BASS_StreamFree(stream)
        ' Picks the decoder by the last four characters, case-sensitively. ".aac" and ".m4a" go to
        ' the AAC add-on, "flac" (from ".flac") to FLAC and ".dsf" to DSD; anything else goes to
        ' BASS itself, so "SONG.FLAC" goes to BASS.
        If Microsoft.VisualBasic.Right(FileListBox1.Path & "\" & FileListBox1.SelectedItem.ToString, 4) = ".aac" Then
            stream = BassAac.BASS_AAC_StreamCreateFile(FileListBox1.Path & "\" & FileListBox1.SelectedItem.ToString, 0, 0, 2097412)
        ElseIf Microsoft.VisualBasic.Right(FileListBox1.Path & "\" & FileListBox1.SelectedItem.ToString, 4) = ".m4a" Then
            stream = BassAac.BASS_AAC_StreamCreateFile(FileListBox1.Path & "\" & FileListBox1.SelectedItem.ToString, 0, 0, 2097412)
        ElseIf Microsoft.VisualBasic.Right(FileListBox1.Path & "\" & FileListBox1.SelectedItem.ToString, 4) = "flac" Then
            stream = BassFlac.BASS_FLAC_StreamCreateFile(FileListBox1.Path & "\" & FileListBox1.SelectedItem.ToString, 0, 0, 2097412)
        ElseIf Microsoft.VisualBasic.Right(FileListBox1.Path & "\" & FileListBox1.SelectedItem.ToString, 4) = ".dsf" Then
            ' The DSD call passes 96000 as its freq argument.
            stream = Form1.BASS_DSD_StreamCreateFile(0, FileListBox1.Path & "\" & FileListBox1.SelectedItem.ToString, 0, 0, 2097424, 96000)
        Else
            stream = Bass.BASS_StreamCreateFile(FileListBox1.Path & "\" & FileListBox1.SelectedItem.ToString, 0, 0, 2097412)
        End If

        ' Only an unsupported-format error stops here.
        If Bass.BASS_ErrorGetCode = BASSError.BASS_ERROR_FILEFORM Then
            MsgBox("サポートしていないファイルフォーマットです")
            Exit Sub
        End If
        _mySync = New SYNCPROC(AddressOf EndSync)
        ' MIXTIME makes EndSync run as soon as decoding reaches the end.
        Bass.BASS_ChannelSetSync(stream, BASSSync.BASS_SYNC_END Or BASSSync.BASS_SYNC_MIXTIME, 0, _mySync, IntPtr.Zero)

        info = Bass.BASS_ChannelGetInfo(stream)
        ' The device rate is capped at 192000 while the channel keeps the file's rate. A 96000
        ' file sets both to 96000; a 384000 file sets the device to 192000 and the channel to
        ' 384000.
        If info.freq > 192000 Then
            BassAsio.BASS_ASIO_SetRate(192000)
        End If
        If info.freq <= 192000 Then
            BassAsio.BASS_ASIO_SetRate(info.freq)
        End If
        BassAsio.BASS_ASIO_ChannelSetRate(0, 0, info.freq)

        BassAsio.BASS_ASIO_ChannelSetFormat(0, 0, BASSASIOFormat.BASS_ASIO_FORMAT_FLOAT)
        ' A zero stream skips everything below, leaving noshift True, so AsioCallback keeps
        ' returning 0.
        If stream <> 0 Then
            _myAsioProc = New ASIOPROC(AddressOf AsioCallback)
            ' register callback here
            BassAsio.BASS_ASIO_ChannelEnable(0, 0, _myAsioProc, New IntPtr(stream))
            ' Joins output 1 to output 0 so one callback feeds both channels.
            BassAsio.BASS_ASIO_ChannelJoin(0, 1, 0)
            ' All slot boxes are hidden, then shown again only for slots that get a plugin below.
            vstsForm.CheckBox1.Visible = False
            vstsForm.CheckBox2.Visible = False
            vstsForm.CheckBox3.Visible = False
            vstsForm.CheckBox4.Visible = False
            vstsForm.CheckBox5.Visible = False
            vstsForm.CheckBox6.Visible = False
            vstsForm.CheckBox7.Visible = False
            vstsForm.CheckBox8.Visible = False

            vstsForm.VSTsFormEnabled = True


            ' Without vsts.ini no plugin is attached and the panel is not shown, but the parameter
            ' steps below still run.
            If Dir(mydocpath & "\vsts.ini") <> "" Then

                ' vsts.ini lists plugin paths, one per line, for slots 1 to 8 in order.
                VSTnamelist = Split(ReadFile(mydocpath & "\vsts.ini"), vbCrLf)
                If UBound(VSTnamelist) >= 0 Then
                    ' Each slot attaches its plugin to the new stream and embeds the editor in its
                    ' window. It takes the product name as the save key and makes the window 20
                    ' pixels taller than the editor.
                    vstHandle1 = BassVst.BASS_VST_ChannelSetDSP(stream, VSTnamelist(0), BASSVSTDsp.BASS_VST_DEFAULT, 0)

                    BassVst.BASS_VST_EmbedEditor(vstHandle1, vstForm1.Handle)
                    BassVst.BASS_VST_GetInfo(vstHandle1, vstInfo1)
                    tempVSTname1 = vstInfo1.productName
                    vstForm1.Text = vstInfo1.productName
                    vstsForm.CheckBox1.Text = vstInfo1.productName
                    vstsForm.CheckBox1.Visible = True
                    vstForm1.Show()
                    vstForm1.Height = vstInfo1.editorHeight + 20
                    vstForm1.Width = vstInfo1.editorWidth
                End If
                If UBound(VSTnamelist) >= 1 Then
                    vstHandle2 = BassVst.BASS_VST_ChannelSetDSP(stream, VSTnamelist(1), BASSVSTDsp.BASS_VST_DEFAULT, 0)
                    BassVst.BASS_VST_EmbedEditor(vstHandle2, vstForm2.Handle)
                    BassVst.BASS_VST_GetInfo(vstHandle2, vstInfo2)
                    tempVSTname2 = vstInfo2.productName
                    vstForm2.Text = vstInfo2.productName
                    vstsForm.CheckBox2.Text = vstInfo2.productName
                    vstsForm.CheckBox2.Visible = True
                    vstForm2.Show()
                    vstForm2.Height = vstInfo2.editorHeight + 20
                    vstForm2.Width = vstInfo2.editorWidth
                End If
                If UBound(VSTnamelist) >= 2 Then
                    vstHandle3 = BassVst.BASS_VST_ChannelSetDSP(stream, VSTnamelist(2), BASSVSTDsp.BASS_VST_DEFAULT, 0)
                    BassVst.BASS_VST_EmbedEditor(vstHandle3, vstForm3.Handle)
                    BassVst.BASS_VST_GetInfo(vstHandle3, vstInfo3)
                    tempVSTname3 = vstInfo3.productName
                    vstForm3.Text = vstInfo3.productName
                    vstsForm.CheckBox3.Text = vstInfo3.productName
                    vstsForm.CheckBox3.Visible = True
                    vstForm3.Show()
                    vstForm3.Height = vstInfo3.editorHeight + 20
                    vstForm3.Width = vstInfo3.editorWidth
                End If
                If UBound(VSTnamelist) >= 3 Then
                    vstHandle4 = BassVst.BASS_VST_ChannelSetDSP(stream, VSTnamelist(3), BASSVSTDsp.BASS_VST_DEFAULT, 0)
                    BassVst.BASS_VST_EmbedEditor(vstHandle4, vstForm4.Handle)
                    BassVst.BASS_VST_GetInfo(vstHandle4, vstInfo4)
                    tempVSTname4 = vstInfo4.productName
                    vstForm4.Text = vstInfo4.productName
                    vstsForm.CheckBox4.Text = vstInfo4.productName
                    vstsForm.CheckBox4.Visible = True

                    vstForm4.Show()
                    vstForm4.Height = vstInfo4.editorHeight + 20
                    vstForm4.Width = vstInfo4.editorWidth
                End If
                If UBound(VSTnamelist) >= 4 Then
                    vstHandle5 = BassVst.BASS_VST_ChannelSetDSP(stream, VSTnamelist(4), BASSVSTDsp.BASS_VST_DEFAULT, 0)
                    BassVst.BASS_VST_EmbedEditor(vstHandle5, vstForm5.Handle)
                    BassVst.BASS_VST_GetInfo(vstHandle5, vstInfo5)
                    tempVSTname5 = vstInfo5.productName
                    vstForm5.Text = vstInfo5.productName
                    vstsForm.CheckBox5.Text = vstInfo5.productName
                    vstsForm.CheckBox5.Visible = True
                    vstForm5.Show()
                    vstForm5.Height = vstInfo5.editorHeight + 20
                    vstForm5.Width = vstInfo5.editorWidth
                End If
                If UBound(VSTnamelist) >= 5 Then
                    vstHandle6 = BassVst.BASS_VST_ChannelSetDSP(stream, VSTnamelist(5), BASSVSTDsp.BASS_VST_DEFAULT, 0)
                    BassVst.BASS_VST_EmbedEditor(vstHandle6, vstForm6.Handle)
                    BassVst.BASS_VST_GetInfo(vstHandle6, vstInfo6)
                    tempVSTname6 = vstInfo6.productName
                    vstForm6.Text = vstInfo6.productName
                    vstsForm.CheckBox6.Text = vstInfo6.productName
                    vstsForm.CheckBox6.Visible = True
                    vstForm6.Show()
                    vstForm6.Height = vstInfo6.editorHeight + 20
                    vstForm6.Width = vstInfo6.editorWidth
                End If
                If UBound(VSTnamelist) >= 6 Then
                    vstHandle7 = BassVst.BASS_VST_ChannelSetDSP(stream, VSTnamelist(6), BASSVSTDsp.BASS_VST_DEFAULT, 0)
                    BassVst.BASS_VST_EmbedEditor(vstHandle7, vstForm7.Handle)
                    BassVst.BASS_VST_GetInfo(vstHandle7, vstInfo7)
                    tempVSTname7 = vstInfo7.productName
                    vstForm7.Text = vstInfo7.productName
                    vstsForm.CheckBox7.Text = vstInfo7.productName
                    vstsForm.CheckBox7.Visible = True
                    vstForm7.Show()
                    vstForm7.Height = vstInfo7.editorHeight + 20
                    vstForm7.Width = vstInfo7.editorWidth
                End If
                If UBound(VSTnamelist) >= 7 Then
                    vstHandle8 = BassVst.BASS_VST_ChannelSetDSP(stream, VSTnamelist(7), BASSVSTDsp.BASS_VST_DEFAULT, 0)
                    BassVst.BASS_VST_EmbedEditor(vstHandle8, vstForm8.Handle)
                    BassVst.BASS_VST_GetInfo(vstHandle8, vstInfo8)
                    tempVSTname8 = vstInfo8.productName
                    vstForm8.Text = vstInfo8.productName
                    vstsForm.CheckBox8.Text = vstInfo8.productName
                    vstsForm.CheckBox8.Visible = True
                    vstForm8.Show()
                    vstForm8.Height = vstInfo8.editorHeight + 20
                    vstForm8.Width = vstInfo8.editorWidth
                End If
                ' The panel is shown once every listed slot is set up.
                vstsForm.Show()


            End If

            ' On the first play the snapshots are taken from the fresh plugins and loaded straight
            ' back. On later plays, the values saved by EndSync carry over. vstParamFileLoad then
            ' overrides them with the track's file or default.ini.
            If nikaimeiko = False Then
                vstParamSave()
                nikaimeiko = True
            End If
            If nikaimeiko = True Then
                vstParamLoad()
            End If
            vstParamFileLoad()


            noshift = False
            ' Undoes EndSync's mute, and the reset clears the pause set at the start of this
            ' method and by EndSync.
            BassAsio.BASS_ASIO_ChannelSetVolume(0, 0, 1)
            BassAsio.BASS_ASIO_ChannelReset(False, 0, BASSASIOReset.BASS_ASIO_RESET_PAUSE)
            BassAsio.BASS_ASIO_Start(0)

        End If


    End Sub

    ''' <summary>
    ''' False until the first play has taken its snapshot.
    ''' </summary>
    Private nikaimeiko As Boolean
    Private _mySync As SYNCPROC
    ''' <summary>
    ''' ASIO asks for length bytes into buffer, and the return is the byte count BASS_ChannelGetData
    ''' wrote. With noshift True the function returns its default, 0.
    ''' </summary>
    Private Overloads Function AsioCallback(ByVal input As Boolean, ByVal channel As Integer, ByVal buffer As IntPtr, ByVal length As Integer, ByVal user As IntPtr) As Integer

        If noshift = False Then Return Bass.BASS_ChannelGetData(user.ToInt32, buffer, length)

    End Function

#Region "VSTS"



    Private Sub FileListBox1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles FileListBox1.SelectedIndexChanged

    End Sub

    Private Sub TrackBar1_Scroll(sender As Object, e As System.EventArgs) Handles TrackBar1.Scroll

    End Sub

    ''' <summary>
    ''' The four buttons are kept exclusive by hand: each click clears the other three.
    ''' </summary>
    Private Sub RadioButton1_Click(sender As Object, e As System.EventArgs) Handles RadioButton1.Click
        RadioButton2.Checked = False
        RadioButton3.Checked = False
        RadioButton4.Checked = False
    End Sub

    Private Sub RadioButton2_Click(sender As Object, e As System.EventArgs) Handles RadioButton2.Click
        RadioButton1.Checked = False
        RadioButton3.Checked = False
        RadioButton4.Checked = False
    End Sub

    Private Sub RadioButton3_Click(sender As Object, e As System.EventArgs) Handles RadioButton3.Click
        RadioButton1.Checked = False
        RadioButton2.Checked = False
        RadioButton4.Checked = False
    End Sub

    Private Sub RadioButton4_Click(sender As Object, e As System.EventArgs) Handles RadioButton4.Click
        RadioButton1.Checked = False
        RadioButton2.Checked = False
        RadioButton3.Checked = False
    End Sub

    Private Sub Button6_Click(sender As System.Object, e As System.EventArgs) Handles Button6.Click
        ' Saves only with a file selected, because vstParamFileSave builds the file name from the
        ' selection.
        If FileListBox1.SelectedItems.Count <> 0 Then vstParamFileSave()
    End Sub

    ''' <summary>
    ''' Each digit 1 to 8 in the text enables that slot, and any slot whose digit is absent is
    ''' bypassed. "136" runs slots 1, 3 and 6, and empty text bypasses all eight.
    ''' </summary>
    Private Sub TextBox1_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox1.TextChanged
        If InStr(TextBox1.Text, "1") <> 0 Then
            BassVst.BASS_VST_SetBypass(vstHandle1, False)
        Else
            BassVst.BASS_VST_SetBypass(vstHandle1, True)
        End If
        If InStr(TextBox1.Text, "2") <> 0 Then
            BassVst.BASS_VST_SetBypass(vstHandle2, False)
        Else
            BassVst.BASS_VST_SetBypass(vstHandle2, True)
        End If
        If InStr(TextBox1.Text, "3") <> 0 Then
            BassVst.BASS_VST_SetBypass(vstHandle3, False)
        Else
            BassVst.BASS_VST_SetBypass(vstHandle3, True)
        End If
        If InStr(TextBox1.Text, "4") <> 0 Then
            BassVst.BASS_VST_SetBypass(vstHandle4, False)
        Else
            BassVst.BASS_VST_SetBypass(vstHandle4, True)
        End If
        If InStr(TextBox1.Text, "5") <> 0 Then
            BassVst.BASS_VST_SetBypass(vstHandle5, False)
        Else
            BassVst.BASS_VST_SetBypass(vstHandle5, True)
        End If
        If InStr(TextBox1.Text, "6") <> 0 Then
            BassVst.BASS_VST_SetBypass(vstHandle6, False)
        Else
            BassVst.BASS_VST_SetBypass(vstHandle6, True)
        End If
        If InStr(TextBox1.Text, "7") <> 0 Then
            BassVst.BASS_VST_SetBypass(vstHandle7, False)
        Else
            BassVst.BASS_VST_SetBypass(vstHandle7, True)
        End If
        If InStr(TextBox1.Text, "8") <> 0 Then
            BassVst.BASS_VST_SetBypass(vstHandle8, False)
        Else
            BassVst.BASS_VST_SetBypass(vstHandle8, True)
        End If

    End Sub

#End Region


End Class
