' Stand-in for the ASIO add-on (Un4seen.BassAsio). ASIO is a Windows driver interface and a device
' is not rebuilt: there is one stand-in device, which pulls channel 0 (and the channels joined to
' it) through its ASIOPROC at real-time pace and appends what it plays to asio-out.raw in the
' system temp folder, the stand-in's loudspeaker.
Imports System.Runtime.InteropServices
Imports System.Threading

Namespace Global.Un4seen.BassAsio

    Public Delegate Function ASIOPROC(input As Boolean, channel As Integer, buffer As IntPtr, length As Integer, user As IntPtr) As Integer

    Public Enum BASSASIOInit
        BASS_ASIO_THREAD = 1
    End Enum

    Public Enum BASSASIOFormat
        BASS_ASIO_FORMAT_FLOAT = 19
    End Enum

    Public Enum BASSASIOReset
        BASS_ASIO_RESET_PAUSE = 4
    End Enum

    Public Class BASS_ASIO_DEVICEINFO
        Public name As String

        Public Overrides Function ToString() As String
            Return name
        End Function
    End Class

    ''' <summary>Keeps the state of output channel 0, the one Form1 plays through.</summary>
    Public Class BassAsio
        Private Const Frames As Integer = 512
        Private Shared initialized As Boolean
        Private Shared deviceRate As Double
        Private Shared channelRate As Double = 44100
        Private Shared format As BASSASIOFormat
        Private Shared volume As Double = 1
        Private Shared paused As Boolean
        Private Shared proc As ASIOPROC
        Private Shared user As IntPtr
        Private Shared joined As New List(Of Integer)
        Private Shared player As Thread

        Public Shared Function BASS_ASIO_GetDeviceInfo(device As Integer, info As BASS_ASIO_DEVICEINFO) As Boolean
            If device <> 0 Then Return False
            info.name = "ASIO stand-in (plays into asio-out.raw)"
            Return True
        End Function

        ''' <summary>Device -1 is the default device, the stand-in.</summary>
        Public Shared Function BASS_ASIO_Init(device As Integer, flags As BASSASIOInit) As Boolean
            initialized = device <= 0
            Return initialized
        End Function

        Public Shared Function BASS_ASIO_Free() As Boolean
            BASS_ASIO_Stop()
            initialized = False
            Return True
        End Function

        ''' <summary>
        ''' The device rate is only stored and has no effect in this stub; Play paces playback by
        ''' the channel rate alone.
        ''' </summary>
        Public Shared Function BASS_ASIO_SetRate(rate As Double) As Boolean
            deviceRate = rate
            Return initialized
        End Function

        ''' <summary>
        ''' This and the channel calls below, except ChannelJoin, ignore input and channel and keep
        ''' one value for all channels, where BASSASIO keeps them per channel.
        ''' </summary>
        Public Shared Function BASS_ASIO_ChannelSetRate(input As Boolean, channel As Integer, rate As Double) As Boolean
            channelRate = rate
            Return initialized
        End Function

        ''' <summary>
        ''' The format is only stored: Play always treats the buffer as 32-bit floats, where
        ''' BASSASIO converts to the chosen format.
        ''' </summary>
        Public Shared Function BASS_ASIO_ChannelSetFormat(input As Boolean, channel As Integer, newFormat As BASSASIOFormat) As Boolean
            format = newFormat
            Return initialized
        End Function

        Public Shared Function BASS_ASIO_ChannelEnable(input As Boolean, channel As Integer, newProc As ASIOPROC, newUser As IntPtr) As Boolean
            proc = newProc
            user = newUser
            Return initialized
        End Function

        ''' <summary>
        ''' channel2 is ignored; only the number of distinct channels recorded here matters, because
        ''' it widens each block Play requests.
        ''' </summary>
        Public Shared Function BASS_ASIO_ChannelJoin(input As Boolean, channel As Integer, channel2 As Integer) As Boolean
            If Not joined.Contains(channel) Then joined.Add(channel)
            Return initialized
        End Function

        Public Shared Function BASS_ASIO_ChannelSetVolume(input As Boolean, channel As Integer, newVolume As Double) As Boolean
            volume = newVolume
            Return initialized
        End Function

        Public Shared Function BASS_ASIO_ChannelPause(input As Boolean, channel As Integer) As Boolean
            paused = True
            Return initialized
        End Function

        Public Shared Function BASS_ASIO_ChannelReset(input As Boolean, channel As Integer, flags As BASSASIOReset) As Boolean
            If (flags And BASSASIOReset.BASS_ASIO_RESET_PAUSE) <> 0 Then paused = False
            Return initialized
        End Function

        ''' <summary>
        ''' buflen is ignored; Play always pulls blocks of 512 frames.
        ''' </summary>
        Public Shared Function BASS_ASIO_Start(buflen As Integer) As Boolean
            If Not initialized OrElse player IsNot Nothing Then Return False
            player = New Thread(AddressOf Play) With {.IsBackground = True}
            player.Start()
            Return True
        End Function

        Public Shared Function BASS_ASIO_Stop() As Boolean
            Dim stopping As Thread = player
            If stopping Is Nothing Then Return False
            player = Nothing
            stopping.Join()
            Return True
        End Function

        Private Shared Sub Play()
            Using speaker As New FileStream(Path.Combine(Path.GetTempPath(), "asio-out.raw"), FileMode.Append)
                Dim clock As Stopwatch = Stopwatch.StartNew()
                Dim played As Double
                Do While player Is Thread.CurrentThread
                    If proc Is Nothing OrElse paused Then
                        Thread.Sleep(10)
                        clock.Restart()
                        played = 0
                        Continue Do
                    End If
                    Dim samples(Frames * (1 + joined.Count) - 1) As Single
                    Dim pinned As GCHandle = GCHandle.Alloc(samples, GCHandleType.Pinned)
                    proc(False, 0, pinned.AddrOfPinnedObject(), samples.Length * 4, user)
                    pinned.Free()
                    Dim bytes(samples.Length * 4 - 1) As Byte
                    For i As Integer = 0 To samples.Length - 1
                        samples(i) = CSng(samples(i) * volume)
                    Next
                    Buffer.BlockCopy(samples, 0, bytes, 0, bytes.Length)
                    speaker.Write(bytes, 0, bytes.Length)
                    speaker.Flush()
                    played += Frames / channelRate
                    Dim ahead As Double = played - clock.Elapsed.TotalSeconds
                    If ahead > 0 Then Thread.Sleep(CInt(ahead * 1000))
                Loop
            End Using
        End Sub

    End Class

End Namespace
