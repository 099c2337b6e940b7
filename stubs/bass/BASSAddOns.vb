' Stand-in for the Visual Basic declarations of BASS's add-ons, which can't be had here:
' bassmix.dll (module BASSmix), bass_fx.dll (module BASS_FX) and basswma.dll (module BASSWMA).
' The work is done by the engine in Engine.vb.

' Mixers: a mixer's data is the sum of its sources' data.
Public Module BASSmix
    ' flags: &H200000 decode (data only when pulled), &H20000 non-stop (silence when the sources have none).
    Public Function BASS_Mixer_StreamCreate(freq As Integer, chans As Integer, flags As Integer) As Integer
        SyncLock Lk
            Return Register(New MixerChan, flags)
        End SyncLock
    End Function

    Public Function BASS_Mixer_StreamAddChannel(handle As Integer, channel As Integer, flags As Integer) As Integer
        SyncLock Lk
            Dim m = TryCast(Find(handle), MixerChan), c = Find(channel)
            If m Is Nothing OrElse c Is Nothing Then Return Fail(ERR_HANDLE)
            If c.Mixer IsNot Nothing Then Return Fail(BASS_ERROR_ALREADY)
            c.Mixer = m : m.Sources.Add(c) : Return Ok()
        End SyncLock
    End Function

    Public Function BASS_Mixer_ChannelRemove(handle As Integer) As Integer
        SyncLock Lk
            Dim c = Find(handle)
            If c Is Nothing OrElse c.Mixer Is Nothing Then Return Fail(ERR_HANDLE)
            c.Mixer.Sources.Remove(c) : c.Mixer = Nothing : Return Ok()
        End SyncLock
    End Function
End Module

' Tempo streams.
Public Module BASS_FX
    Public Function BASS_FX_GetVersion() As Integer
        Return &H2040C00
    End Function

    ' A tempo stream on a decoding channel; BASS_ATTRIB_TEMPO (&H10000) and
    ' BASS_ATTRIB_TEMPO_PITCH (&H10001) change it. Freeing it leaves the source.
    Public Function BASS_FX_TempoCreate(chan As Integer, flags As Integer) As Integer
        SyncLock Lk
            Dim c = Find(chan)
            If c Is Nothing Then Return 0
            If Not c.Decode Then Return Fail(ERR_DECODE)
            Return Register(New TempoChan With {.Src = c}, flags)
        End SyncLock
    End Function
End Module

' No WMA encoder can be had: the "encoder" writes the 16-bit PCM it is given into a RIFF
' WAV file under the name asked for, which BASS_StreamCreateFileEX reads back.
Public Module BASSWMA
    Public Function BASS_WMA_EncodeOpenFile(freq As Integer, chans As Integer, flags As Integer, bitrate As Integer, file As String) As Integer
        SyncLock Lk
            Try
                Dim h = NewHandle()
                Encoders(h) = New WavWriter(file, freq, chans)
                Return Ok(h)
            Catch ex As Exception
                Return Fail(ERR_CREATE)
            End Try
        End SyncLock
    End Function

    Public Function BASS_WMA_EncodeWrite(handle As Integer, buffer As IntPtr, length As Integer) As Integer
        SyncLock Lk
            Dim w As WavWriter = Nothing
            If Not Encoders.TryGetValue(handle, w) Then Return Fail(ERR_HANDLE)
            If length > 0 Then
                Dim b(length - 1) As Byte
                Marshal.Copy(buffer, b, 0, length) : w.Write(b)
            End If
            Return Ok()
        End SyncLock
    End Function

    Public Function BASS_WMA_EncodeClose(handle As Integer) As Integer
        SyncLock Lk
            Dim w As WavWriter = Nothing
            If Not Encoders.TryGetValue(handle, w) Then Return Fail(ERR_HANDLE)
            w.Close() : Encoders.Remove(handle) : Return Ok()
        End SyncLock
    End Function
End Module
