' Stand-in for the VST plugin host (Un4seen.Bass.AddOn.Vst). Effect plugins are Windows DLLs and
' cannot be loaded here, so every plugin file is one plain stand-in effect: a volume from 0 to 1,
' its one parameter, which scales the samples unless the effect is bypassed. Its editor has
' nothing to draw.

Namespace Global.Un4seen.Bass.AddOn.Vst

    Public Enum BASSVSTDsp
        BASS_VST_DEFAULT = 0
    End Enum

    Public Class BASS_VST_INFO
        Public productName As String
        Public editorWidth As Integer
        Public editorHeight As Integer
    End Class

    Friend Class VstEffect
        Public Handle As Integer
        Public Name As String
        Public Volume As Single = 1
        Public Bypassed As Boolean

        Public Sub Process(samples As Single())
            If Bypassed Then Return
            For i As Integer = 0 To samples.Length - 1
                samples(i) *= Volume
            Next
        End Sub
    End Class

    Public Class BassVst

        ''' <summary>The effect of a handle, or Nothing when the handle is not an effect of a stream.</summary>
        Private Shared Function Find(handle As Integer) As VstEffect
            SyncLock Bass.Streams
                For Each stream As Bass.Stream In Bass.Streams.Values
                    Dim effect As VstEffect = stream.Effects.Find(Function(candidate) candidate.Handle = handle)
                    If effect IsNot Nothing Then Return effect
                Next
            End SyncLock
            Return Nothing
        End Function

        ''' <summary>
        ''' flags and priority are ignored, so effects run in the order they were added, where
        ''' BASS_VST orders a channel's DSPs by priority.
        ''' </summary>
        Public Shared Function BASS_VST_ChannelSetDSP(channel As Integer, dllFile As String, flags As BASSVSTDsp, priority As Integer) As Integer
            Dim stream As Bass.Stream = Bass.Find(channel)
            If stream Is Nothing OrElse Not File.Exists(dllFile) Then Return 0
            Dim effect As New VstEffect With {.Handle = Bass.NewHandle(), .Name = Path.GetFileNameWithoutExtension(dllFile.Replace("\", "/"))}
            SyncLock stream
                stream.Effects.Add(effect)
            End SyncLock
            Return effect.Handle
        End Function

        Public Shared Function BASS_VST_GetInfo(vstHandle As Integer, info As BASS_VST_INFO) As Boolean
            Dim effect As VstEffect = Find(vstHandle)
            If effect Is Nothing Then Return False
            info.productName = effect.Name
            info.editorWidth = 300
            info.editorHeight = 80
            Return True
        End Function

        ''' <summary>
        ''' Nothing is embedded; this only checks the handle, where BASS_VST opens the plugin's
        ''' editor in parentWindow.
        ''' </summary>
        Public Shared Function BASS_VST_EmbedEditor(vstHandle As Integer, parentWindow As IntPtr) As Boolean
            Return Find(vstHandle) IsNot Nothing
        End Function

        Public Shared Function BASS_VST_GetParamCount(vstHandle As Integer) As Integer
            Return If(Find(vstHandle) Is Nothing, 0, 1)
        End Function

        Public Shared Function BASS_VST_GetParam(vstHandle As Integer, paramIndex As Integer) As Single
            Dim effect As VstEffect = Find(vstHandle)
            Return If(effect Is Nothing OrElse paramIndex <> 0, 0, effect.Volume)
        End Function

        Public Shared Function BASS_VST_SetParam(vstHandle As Integer, paramIndex As Integer, value As Single) As Boolean
            Dim effect As VstEffect = Find(vstHandle)
            If effect Is Nothing OrElse paramIndex <> 0 Then Return False
            effect.Volume = Math.Max(0, Math.Min(1, value))
            Return True
        End Function

        Public Shared Function BASS_VST_SetBypass(vstHandle As Integer, state As Boolean) As Boolean
            Dim effect As VstEffect = Find(vstHandle)
            If effect Is Nothing Then Return False
            effect.Bypassed = state
            Return True
        End Function

    End Class

End Namespace
