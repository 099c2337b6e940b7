' Plays one music file through the BASS audio library, optionally feeding it first through a
' model-based stem separation and down-mix chain. The constructor tries that chain via
' _createMLStream and falls back to a plain BASS file stream when it returns Nothing. Unless
' loading is skipped, the stream is wrapped in a BASS_FX tempo stream and added to a decoding
' mixer whose handle, BassMixHandle, carries the volume. Pitch, Tempo, Seek, Play and Stop act on
' wStream, which is zero if opening failed.
Imports AIStreamEngine

Public Class MusicFilePlayerClass
    Public ReadOnly BassMixHandle As Integer
    Public ReadOnly FileName As String

    Public wClock As PlayerClockClass

    Private wStream As Integer
    ''' <summary>
    ''' Stop does nothing unless Play has set this since the last Stop.
    ''' </summary>
    Private Playing As Boolean = False

    Private _downMixStream As AIStreamEngine.DataFlow.DownMix
    Private _mlStream As AIStreamEngine.DataFlow.TensorFlowModelStream

    Private OPTIONS_USE_ML As Boolean = False

    Private OPTIONS_SKIP_LOADINGFILES = True

    Public Property Pitch As Single
        Get
            ' Returns the cached value, not one read back from the channel.
            Return wPitch
        End Get
        Set(value As Single)
            wPitch = value
            BASSMain.BASS_ChannelSetAttribute(wStream, 65537, value)
        End Set
    End Property
    Private wPitch As Single
    Public Property Tempo As Single
        Get
            Return wTempo
        End Get
        Set(value As Single)
            wTempo = value
            BASSMain.BASS_ChannelSetAttribute(wStream, 65536, value)
        End Set
    End Property
    Private wTempo As Single

    Public Property Level As Integer
        Get
            Dim v As Single
            BASSMain.BASS_ChannelGetAttribute(BassMixHandle, BASSMain.BASS_ATTRIB_VOL, v)
            ' Volume runs 0 to 1, so 0.75 becomes 75.
            Return CInt(v * 100)
        End Get
        Set(value As Integer)
            ' value / 100 is floating division, so 50 gives 0.5 rather than 0.
            BASSMain.BASS_ChannelSetAttribute(BassMixHandle, BASSMain.BASS_ATTRIB_VOL, CSng(value / 100))
        End Set
    End Property

    Public Sub Seek(TimePos As Double)
        ' TimePos is in seconds and is converted to a byte offset for this stream.
        BASSMain.BASS_ChannelSetPosition(wStream, BASSMain.BASS_ChannelSeconds2Bytes(wStream, TimePos), BASSMain.BASS_POS_BYTE)
    End Sub

    Public Sub [Stop]()
        If Playing Then
            Playing = False
            BASSMain.BASS_ChannelStop(wStream)
        End If
    End Sub

    Public Sub InitPlayback()
        ' Starting then pausing leaves the channel paused, so a later Play resumes it.
        BASSMain.BASS_ChannelPlay(wStream, 0)
        BASSMain.BASS_ChannelPause(wStream)
    End Sub

    Public Sub Play(bypassML As Boolean)
        Playing = True
        If _mlStream IsNot Nothing Then
            _mlStream.Bypass = bypassML
        End If


        BASSMain.BASS_ChannelPlay(wStream, 0)
    End Sub

    Public Sub New(MusicFileName As String)
        Dim _bass_general_stream As AIStreamEngine.BassExtensions.StemSeparationStream_v1
        _bass_general_stream = _createMLStream(MusicFileName)

        If _bass_general_stream Is Nothing Then
            wStream = BASSMain.BASS_StreamCreateFileEX(0, MusicFileName,
                                             0, 0, 2228224)
        Else
            wStream = _bass_general_stream.streamHandle
        End If

        If wStream = 0 Then
            BassMixHandle = 0
        Else
            ' When loading is skipped, BassMixHandle keeps its default zero and wStream stays
            ' unwrapped.
            If Not OPTIONS_SKIP_LOADINGFILES Then
                ' The tempo stream replaces wStream, so Pitch and Tempo act on it and the mixer
                ' pulls from it.
                wStream = BASS_FX.BASS_FX_TempoCreate(wStream, BASSMain.BASS_STREAM_DECODE)
                BassMixHandle = BASSmix.BASS_Mixer_StreamCreate(App.AudioSettings.DeviceFreq, 2, BASSMain.BASS_STREAM_DECODE)
                BASSmix.BASS_Mixer_StreamAddChannel(BassMixHandle, wStream, 0)
            End If
        End If
        FileName = MusicFileName
    End Sub

    Private Function _createMLStream(filepath As String) As AIStreamEngine.BassExtensions.StemSeparationStream_v1
        If OPTIONS_USE_ML = False Then Return Nothing

        If mlModel_stems Is Nothing Or Not System.IO.File.Exists(filepath) Then
            Return Nothing
        End If
        Dim fileStream = New AIStreamEngine.DataFlow.Media.BassFileStream(filepath)
        Dim audioLength = fileStream.GetStreamLength()
        Dim tfStream = New AIStreamEngine.DataFlow.TensorFlowModelStream
        tfStream.SetParentStream(fileStream)
        tfStream.Init(mlModel_stems, False)

        Dim mixStream As New AIStreamEngine.DataFlow.DownMix
        mixStream.SetParentStream(tfStream)
        ' The down-mix takes as many input channels as the model outputs.
        mixStream.InputChannels = tfStream.OutputFormat.Channels
        _downMixStream = mixStream

        ' The wrapper receives the file's total length in samples.
        Return New AIStreamEngine.BassExtensions.StemSeparationStream_v1(mixStream, 2097408, CInt(audioLength.SamplePos))
    End Function
End Class
