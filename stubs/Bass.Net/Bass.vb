' Stand-in for the audio library Bass.Net (Un4seen.Bass), whose engine is a set of Windows DLLs:
' only the members Form1 calls. A stream is the whole file decoded by ffmpeg (Debian's package)
' into interleaved stereo 32-bit float samples at the file's own rate.
Imports System.Runtime.InteropServices
Imports Un4seen.Bass.AddOn.Vst

Namespace Global.Un4seen.Bass

    Public Delegate Sub SYNCPROC(handle As Integer, channel As Integer, data As Integer, user As IntPtr)

    Public Enum BASSError
        BASS_OK = 0
        BASS_ERROR_FILEOPEN = 2
        BASS_ERROR_HANDLE = 5
        BASS_ERROR_FILEFORM = 41
    End Enum

    Public Enum BASSSync
        BASS_SYNC_END = 2
        BASS_SYNC_MIXTIME = &H40000000
    End Enum

    Public Class BASS_CHANNELINFO
        Public freq As Integer
    End Class

    Public Class BassNet
        ''' <summary>
        ''' Holds no key and accepts none, so the library stays unregistered. Nothing depends on it.
        ''' </summary>
        Public Shared Sub Registration(email As String, registrationKey As String)
        End Sub
    End Class

    Public Class Bass
        ''' <summary>Bytes of one sample frame: two channels of 32-bit float.</summary>
        Private Const FrameBytes As Integer = 8

        Friend Class Stream
            Public Samples As Single()
            Public Freq As Integer
            Public Position As Long
            Public EndSyncs As New List(Of SYNCPROC)
            Public Effects As New List(Of VstEffect)
        End Class

        Friend Shared Streams As New Dictionary(Of Integer, Stream)
        Private Shared lastHandle As Integer
        <ThreadStatic> Private Shared lastError As BASSError

        Private Delegate Function DSDDECODER(file As String, freq As Integer) As Integer
        ''' <summary>Kept in a field, because the native bassdsd stand-in holds it.</summary>
        Private Shared decodeForDsd As DSDDECODER = AddressOf Decode
        <DllImport("bassdsd.dll")> Private Shared Sub BASS_DSD_SetDecoder(decoder As DSDDECODER)
        End Sub

        Private Shared Function Result(Of T)(value As T, code As BASSError) As T
            lastError = code
            Return value
        End Function

        Friend Shared Function NewHandle() As Integer
            Return Threading.Interlocked.Increment(lastHandle)
        End Function

        Public Shared Function BASS_Init(device As Integer, freq As Integer, flags As Integer, win As IntPtr, clsid As Object) As Boolean
            BASS_DSD_SetDecoder(decodeForDsd)
            Return Result(True, BASSError.BASS_OK)
        End Function

        Public Shared Function BASS_Free() As Boolean
            SyncLock Streams
                Streams.Clear()
            End SyncLock
            Return Result(True, BASSError.BASS_OK)
        End Function

        Public Shared Function BASS_ErrorGetCode() As BASSError
            Return lastError
        End Function

        ''' <summary>ffmpeg decodes every type, so a plugin adds nothing; its file must still be there.</summary>
        Public Shared Function BASS_PluginLoad(file As String) As Integer
            If Not System.IO.File.Exists(file) Then Return Result(0, BASSError.BASS_ERROR_FILEOPEN)
            Return Result(NewHandle(), BASSError.BASS_OK)
        End Function

        Public Shared Function BASS_StreamCreateFile(file As String, offset As Long, length As Long, flags As Integer) As Integer
            Return Decode(file, 0)
        End Function

        ''' <summary>
        ''' Decodes the file with ffmpeg, at freq when it is not 0, else at the file's own rate. A
        ''' missing file gives 0 and BASS_ERROR_FILEOPEN, one ffmpeg cannot decode 0 and
        ''' BASS_ERROR_FILEFORM.
        ''' </summary>
        Friend Shared Function Decode(file As String, freq As Integer) As Integer
            If Not System.IO.File.Exists(file) Then Return Result(0, BASSError.BASS_ERROR_FILEOPEN)
            Dim arguments As String = "-v error -i """ & file.Replace("\", "/") & """ -vn -ac 2 " & If(freq > 0, "-ar " & freq & " ", "") & "-c:a pcm_f32le -f wav -"
            Dim wav As New MemoryStream()
            Using ffmpeg As Process = Process.Start(New ProcessStartInfo("ffmpeg", arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
                ffmpeg.StandardOutput.BaseStream.CopyTo(wav)
                ffmpeg.WaitForExit()
                If ffmpeg.ExitCode <> 0 Then Return Result(0, BASSError.BASS_ERROR_FILEFORM)
            End Using
            ' Walks the RIFF chunks: "fmt " holds the rate, "data" the samples up to the end.
            Dim bytes As Byte() = wav.ToArray()
            Dim stream As New Stream()
            Dim at As Integer = 12
            Do While at + 8 <= bytes.Length
                Dim id As String = System.Text.Encoding.ASCII.GetString(bytes, at, 4)
                If id = "fmt " Then stream.Freq = BitConverter.ToInt32(bytes, at + 12)
                If id = "data" Then
                    ReDim stream.Samples(((bytes.Length - at - 8) \ FrameBytes) * 2 - 1)
                    Buffer.BlockCopy(bytes, at + 8, stream.Samples, 0, stream.Samples.Length * 4)
                    Dim handle As Integer = NewHandle()
                    SyncLock Streams
                        Streams(handle) = stream
                    End SyncLock
                    Return Result(handle, BASSError.BASS_OK)
                End If
                at += 8 + BitConverter.ToInt32(bytes, at + 4)
            Loop
            Return Result(0, BASSError.BASS_ERROR_FILEFORM)
        End Function

        Friend Shared Function Find(handle As Integer) As Stream
            Dim stream As Stream = Nothing
            SyncLock Streams
                Streams.TryGetValue(handle, stream)
            End SyncLock
            lastError = If(stream Is Nothing, BASSError.BASS_ERROR_HANDLE, BASSError.BASS_OK)
            Return stream
        End Function

        ''' <summary>Freeing a stream removes its effects with it.</summary>
        Public Shared Function BASS_StreamFree(handle As Integer) As Boolean
            Dim removed As Boolean
            SyncLock Streams
                removed = Streams.Remove(handle)
            End SyncLock
            Return Result(removed, If(removed, BASSError.BASS_OK, BASSError.BASS_ERROR_HANDLE))
        End Function

        Public Shared Function BASS_ChannelGetInfo(handle As Integer) As BASS_CHANNELINFO
            Dim stream As Stream = Find(handle)
            If stream Is Nothing Then Return Nothing
            Return New BASS_CHANNELINFO With {.freq = stream.Freq}
        End Function

        ''' <summary>The sync procedure is called at the end, at once and on the thread that reads the data.</summary>
        Public Shared Function BASS_ChannelSetSync(handle As Integer, type As BASSSync, param As Long, proc As SYNCPROC, user As IntPtr) As Integer
            Dim stream As Stream = Find(handle)
            If stream Is Nothing Then Return 0
            If (type And BASSSync.BASS_SYNC_END) <> 0 Then stream.EndSyncs.Add(proc)
            Return NewHandle()
        End Function

        Public Shared Function BASS_ChannelGetLength(handle As Integer) As Long
            Dim stream As Stream = Find(handle)
            Return If(stream Is Nothing, -1, stream.Samples.Length * 4L)
        End Function

        Public Shared Function BASS_ChannelGetPosition(handle As Integer) As Long
            Dim stream As Stream = Find(handle)
            Return If(stream Is Nothing, -1, stream.Position)
        End Function

        Public Shared Function BASS_ChannelSetPosition(handle As Integer, pos As Long) As Boolean
            Dim stream As Stream = Find(handle)
            If stream Is Nothing Then Return False
            stream.Position = (Math.Min(pos, stream.Samples.Length * 4L) \ FrameBytes) * FrameBytes
            Return True
        End Function

        ''' <summary>
        ''' Copies the next bytes, after the stream's effects, and moves on. The read that reaches
        ''' the end calls the end syncs.
        ''' </summary>
        Public Shared Function BASS_ChannelGetData(handle As Integer, buffer As IntPtr, length As Integer) As Integer
            Dim stream As Stream = Find(handle)
            If stream Is Nothing Then Return -1
            Dim chunk As Single()
            SyncLock stream
                ReDim chunk(CInt(Math.Min(length, stream.Samples.Length * 4L - stream.Position)) \ 4 - 1)
                Array.Copy(stream.Samples, stream.Position \ 4, chunk, 0, chunk.Length)
                stream.Position += chunk.Length * 4
                For Each effect As VstEffect In stream.Effects
                    effect.Process(chunk)
                Next
            End SyncLock
            Marshal.Copy(chunk, 0, buffer, chunk.Length)
            If chunk.Length > 0 AndAlso stream.Position = stream.Samples.Length * 4L Then
                For Each sync As SYNCPROC In stream.EndSyncs
                    sync(0, handle, 0, IntPtr.Zero)
                Next
            End If
            Return chunk.Length * 4
        End Function

    End Class

End Namespace

Namespace Global.Un4seen.Bass.AddOn.Aac
    Public Class BassAac
        Public Shared Function BASS_AAC_StreamCreateFile(file As String, offset As Long, length As Long, flags As Integer) As Integer
            Return Bass.Decode(file, 0)
        End Function
    End Class
End Namespace

Namespace Global.Un4seen.Bass.AddOn.Flac
    Public Class BassFlac
        Public Shared Function BASS_FLAC_StreamCreateFile(file As String, offset As Long, length As Long, flags As Integer) As Integer
            Return Bass.Decode(file, 0)
        End Function
    End Class
End Namespace
