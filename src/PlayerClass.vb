Public Class PlayerClass
    '.....................................................................................
    ' Allgemeine Routinen
    '.....................................................................................

    Public ReadOnly BassMixHandle As Object
    Private wMusicHandle As Integer
    Private wVoiceHandle As Integer
    Public VoiceFX As FXCollectionClass
    Public MusicFX As FXCollectionClass
    Public VoiceFilesPlayer As VoiceFilesPlayerClass
    Private wMusicFilePlayer As MusicFilePlayerClass
    Public PlayVoiceFiles As Boolean = True
    Private wClock As New PlayerClockClass
    Private IsPlaying As Boolean
    Private LastSeekTime As Double = 0 ' übernommene Spielposition für erneutes PlayerInitPlayback von App und Timeline

    Private curVoiceGain As Integer ' in dB
    Private VoiceGainDSPHandle As Integer

    ''' <summary>
    ''' Only one gain DSP is active at a time, and it is removed before being replaced. 0 dB
    ''' installs none.
    ''' </summary>
    Public Property VoiceGain_dB As Integer
        Get
            Return curVoiceGain
        End Get
        Set(value As Integer)
            ' bisherigen DSP entfernen
            If VoiceGainDSPHandle <> 0 Then
                BASS_ChannelRemoveDSP(VoiceFilesPlayer.BassMixHandle, VoiceGainDSPHandle)
                VoiceGainDSPHandle = 0
            End If
            curVoiceGain = value
            If value <> 0 Then
                ' neuen DSP einsetzen, "Handle" hole ich bei BASS_ChannelSetDSP
                VoiceGainDSPHandle = BASS_ChannelSetDSP(VoiceFilesPlayer.BassMixHandle, gfDLLHeader_managed.GainDSP_memaddress, New IntPtr(CInt(Get_Factor_from_dB(value) * 10000)), 0)
            End If
        End Set
    End Property

    Public Function GetVoiceRMS() As Integer 'Int32
        Dim L, R As Int32
        gfDLLHeader_managed.GetRMSLevel(wVoiceHandle, L, R)
        ' The "/" gives a Double that is rounded on return, to even on ties: 5 and 6 average 5.5
        ' and return 6.
        Return (L + R) / 2
    End Function
    Public Function GetMusicRMS() As Integer 'Int32
        Dim L, R As Int32
        gfDLLHeader_managed.GetRMSLevel(wMusicHandle, L, R)
        Return (L + R) / 2
    End Function

    '.....................................................................................
    ' Musikdatei
    '.....................................................................................

    Public Property MusicFilePlayer As MusicFilePlayerClass
        Get
            Return wMusicFilePlayer
        End Get
        Set(value As MusicFilePlayerClass)
            ' Frees the previous player's stream, which also takes it off the music submixer, then
            ' attaches the new player's stream and gives it its own level DSP.
            BASS_StreamFree(wMusicFilePlayer.BassMixHandle)
            wMusicFilePlayer = value
            ' StreamPut durch Mixer
            BASS_Mixer_StreamAddChannel(wMusicHandle, wMusicFilePlayer.BassMixHandle, 0)

            ' DSP für aktuelles Level einsetzen
            ' Musik: continuous GetLevelDSP setzen, Abruf: wenn NOT bypassML
            BASS_ChannelSetDSP(wMusicFilePlayer.BassMixHandle, gfDLLHeader_managed.GetLevelDSP_memaddress, IntPtr.Zero, 10000)

        End Set
    End Property
    Public Property LevelVoice As Integer
        ' -inf...0..50
        Get
            Return VoiceFilesPlayer.Level
        End Get
        Set(ByVal value As Integer)
            VoiceFilesPlayer.Level = value
        End Set
    End Property

    Public Property LevelMusic As Integer
        ' -inf...0..50
        Get
            Return wMusicFilePlayer.Level

        End Get
        Set(ByVal value As Integer)
            wMusicFilePlayer.Level = value

        End Set
    End Property
    Public Function GetCurTime() As Double
        Return wClock.GetTime()
    End Function

    ''' <summary>
    ''' The position is remembered so that the next Play starts the shared clock from it.
    ''' </summary>
    Public Sub Seek(TimePos As Double)
        wMusicFilePlayer.Seek(TimePos)
        VoiceFilesPlayer.Seek(TimePos)
        LastSeekTime = TimePos
    End Sub

    ''' <summary>
    ''' This does nothing unless Play has run. Voice files are stopped only when they are enabled.
    ''' </summary>
    Public Sub [Stop]()
        If IsPlaying Then
            wMusicFilePlayer.Stop()
            MusicFX.StreamRemoveFX()
            If PlayVoiceFiles Then
                VoiceFilesPlayer.Stop()
                VoiceFX.StreamRemoveFX()
            End If
        End If
    End Sub

    Public Sub InitPlayback()
        wMusicFilePlayer.wClock = wClock
        wMusicFilePlayer.InitPlayback()
        ' Effects are applied to each player's stream only after its InitPlayback.
        MusicFX.StreamApplyFX(wMusicFilePlayer.BassMixHandle)
        If PlayVoiceFiles Then
            wMusicFilePlayer.wClock = wClock
            VoiceFilesPlayer.InitPlayback()
            VoiceFX.StreamApplyFX(VoiceFilesPlayer.BassMixHandle)
        End If
    End Sub

    Public Sub Play(bypassML As Boolean)
        ' für korrekte Level: erst ab hier wird der Level angepasst

        BASS_ChannelPlay(BassMixHandle, False)

        ' The clock is set right before the players start, so both players begin from the last
        ' seek position.
        wClock.SetTime(LastSeekTime)

        wMusicFilePlayer.Play(bypassML)
        If PlayVoiceFiles Then VoiceFilesPlayer.Play()
        IsPlaying = True
    End Sub


    '.....................................................................................
    ' Sonstiges
    '.....................................................................................
    Public Sub New(MusicFilePath As String, VoiceFilesList As VoiceFilesListClass)
        ' This is the master mixer. Only this stream is played, and the submixers feed into it.
        BassMixHandle = BASS_Mixer_StreamCreate(App.AudioSettings.DeviceFreq, 2, 0) ' mono (1 Stream) oder stereo (2 Streams)

        ' These submixers produce data only when the master mixer pulls them, so they cannot be
        ' played on their own.
        wMusicHandle = BASS_Mixer_StreamCreate(App.AudioSettings.DeviceFreq, 2, BASS_STREAM_DECODE)
        wVoiceHandle = BASS_Mixer_StreamCreate(App.AudioSettings.DeviceFreq, 2, BASS_STREAM_DECODE)

        wMusicFilePlayer = New MusicFilePlayerClass(MusicFilePath)
        VoiceFilesPlayer = New VoiceFilesPlayerClass(VoiceFilesList)

        ' an Musik- und VoiceFiles-Player jeweils gleiche Clock weitergeben: zeigt Variable "wClock" in diesem Modul
        wMusicFilePlayer.wClock = wClock
        ' Both players get the same clock instance, which keeps music and voice in sync.
        VoiceFilesPlayer.wClock = wClock

        ' reinsteigend (höchste stelle zuerst) --> Master Mixer - Sub Mixer - Musik + VoiceFiles
        BASS_Mixer_StreamAddChannel(BassMixHandle, wMusicHandle, 0)
        BASS_Mixer_StreamAddChannel(BassMixHandle, wVoiceHandle, 0)

        BASS_Mixer_StreamAddChannel(wMusicHandle, wMusicFilePlayer.BassMixHandle, 0)
        BASS_Mixer_StreamAddChannel(wVoiceHandle, VoiceFilesPlayer.BassMixHandle, 0)

        ' DSP für MeterLevel: continuous GetLevelDSP setzen, Abruf: wenn NOT bypassML
        BASS_ChannelSetDSP(wMusicHandle, GetLevelDSP_memaddress, IntPtr.Zero, 10000)
        ' Level DSPs sit on both submixers and drive the separate music and voice meters.
        BASS_ChannelSetDSP(wVoiceHandle, GetLevelDSP_memaddress, IntPtr.Zero, 10000)
    End Sub


End Class
