' Plays a music file mixed with a stream of voice recordings through a tree of BASSmix mixers, and
' exposes the controls for that mix. Music goes from the file, optionally through a
' stem-separation chain, into a tempo stream, then into BassMixMusic, OutMixMusic and
' BassMixGlobal. Voice data from vfPlayer goes through BassMixVoice and OutMixVoice into the same
' global mixer. Gain, balance and level effects are DSPs attached to the inner mixers, and their
' handles are kept so each setter can replace its previous DSP. The expected call order is
' construction, InitPlayback, Seek or QuickSeek, Play, Stop and then Free.
Imports AIStreamEngine
Imports AIStreamEngine.DataFlow
Imports AIStreamEngine.BassExtensions
Imports AIStreamEngine.DataFlow.Media

Public Class PUSHPlayerClass
    'AIStreamEngine/BASS audio

    'Stem separation streams
    Private _downMixStream As DownMix ' Needed to adjust channel balance
    ''' <summary>
    ''' _createMLStream resets both stem fields to Nothing whenever a new music file is loaded, so
    ''' the stem setters below do nothing for files played without separation.
    ''' </summary>
    Private _mlStream As TensorFlowModelStream ' Needed to set bypass mode
    ''' <summary>
    ''' This is the last stage of the stem chain, and its BASS handle becomes the source of the
    ''' tempo stream. It is Nothing when no model is loaded, the file is missing or the model fails
    ''' to initialise.
    ''' </summary>
    Private _stemSeparationStream As StemSeparationStream_v1
    ''' <summary>
    ''' Returns 0 when the current file is played without stem separation.
    ''' </summary>
    Public Function GetBassHandle() As Integer
        If (_stemSeparationStream Is Nothing) Then Return 0
        Return _stemSeparationStream.streamHandle
    End Function
    ''' <summary>
    ''' Voice push buffer size in bytes. With 4 bytes per frame, as InitPlayback's division assumes,
    ''' 88200 bytes are 22050 frames, which is half a second at 44100 Hz. PlayerThreadProc stops
    ''' pushing while at least this much is queued.
    ''' </summary>
    Private BufferSize As Integer = 88200
    'PlayerClock
    Private wClock As New PlayerClockClass

    'FX list
    Public VoiceFX As FXCollectionClass
    Public MusicFX As FXCollectionClass

    'Music file player
    Private wMusicFilePlayer As MusicFilePlayerClass
    Private musicHandle As Integer
    ''' <summary>
    ''' DSP on BassMixMusic that feeds the level meter; it is replaced each time MusicFile is set.
    ''' </summary>
    Private MusicLevelDSPHandle As Integer
    Private MusicEndByte As Integer

    'BASSMIX handles
    Private BassMixMusic As Integer
    Private BassMixVoice As Integer

    ''' <summary>
    ''' Intermediate mixers between the inner mixers and BassMixGlobal; the level DSP attached to
    ''' each in New is what GetMusicRMS and GetVoiceRMS read.
    ''' </summary>
    Private OutMixMusic As Integer
    Private OutMixVoice As Integer

    Private Playing As Boolean
    Private wPitch As Single
    Private wTempo As Single
    Private LastSeekTime As Double

    'Output source
    Private BassMixGlobal As Integer

    'Voice files list
    Public wVoiceFileList As VoiceFilesListClass

    'Music file path
    Private wMusicFilePath As String

    'effects handles
    Private wMusicLevel As Integer
    Private wVoiceLevel As Integer

    'BASS handle Balance effect
    Private wBalance As Double
    Private wMusicGaindB As Integer

    'Voice file player
    Private vfPlayer As VoiceFilePUSHPlayer

    'Threads
    Private PlayVoiceFiles As Boolean = False
    ''' <summary>
    ''' Guards ExitPlayerThread, which Stop sets and PlayerThreadProc reads.
    ''' </summary>
    Private ThreadLock As Object = New Object

    'Threads
    Private PlayerThread As System.Threading.Thread
    Private PrevFillTime As Double
    Private BufferRefillTime As Double
    Private ExitPlayerThread As Boolean

    ''' <summary>
    ''' Get the Mix handle
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property BassMixHandle As Integer
        Get
            Return BassMixGlobal
        End Get
    End Property

    'Gain
    Private VoiceGainDSPHandle As Integer
    Private wVoiceGaindB As Integer
    Public Property VoiceGain_dB As Integer
        Get
            Return wVoiceGaindB
        End Get
        Set(value As Integer)
            ' The previous gain DSP is removed before the new one is set, so at most one gain DSP
            ' runs on the voice mixer, and 0 dB leaves none at all.
            If (VoiceGainDSPHandle <> 0) Then
                BASSMain.BASS_ChannelRemoveDSP(BassMixVoice, VoiceGainDSPHandle)
                VoiceGainDSPHandle = 0
            End If
            wVoiceGaindB = value
            If (value <> 0) Then
                ' The linear factor is scaled by 10000 and passed as an integer through the DSP's
                ' user pointer.
                VoiceGainDSPHandle = BASSMain.BASS_ChannelSetDSP(BassMixVoice, gfDLLHeader_managed.GainDSP_memaddress, New IntPtr(CInt(Util.Get_Factor_from_dB(value) * 10000)), 0)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only indices 0 to 3 are accepted, one per separated stem, and other indices are ignored. The
    ''' balance is clamped to -1..1, and the whole array is assigned back through ChannelBalance
    ''' rather than edited in place.
    ''' </summary>
    Public Sub SetStemBalance(stemIndex As Integer, value As Double)
        If (stemIndex >= 0 And stemIndex <= 3) Then
            value = Math.Min(Math.Max(value, -1), 1)
            If (_downMixStream IsNot Nothing) Then
                Dim stemBalance = _downMixStream.ChannelBalance()
                stemBalance(stemIndex) = value
                _downMixStream.ChannelBalance = stemBalance
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clamps the level to 0..1, so 1.4 becomes 1 and -0.2 becomes 0; does nothing without a stem
    ''' chain.
    ''' </summary>
    Public Sub SetStemLevel(stemIndex As Integer, value As Double)
        If (stemIndex >= 0 And stemIndex <= 3) Then
            value = Math.Min(Math.Max(value, 0), 1)
            If (_downMixStream IsNot Nothing) Then
                _downMixStream.ChannelLevel(stemIndex) = value
            End If
        End If
    End Sub

    Public Sub SetStemSeparationBypass(value As Boolean)
        If (_mlStream IsNot Nothing) Then
            _mlStream.Bypass = value
        End If
    End Sub

    'Balance
    Private BalanceDSPHandle As Integer
    ''' <summary>
    ''' Music Balance from -1 to 1
    ''' </summary>
    ''' <returns></returns>
    Public Property Balance As Double
        Get
            Return wBalance
        End Get
        Set(value As Double)
            ' Values within ±0.05 snap to centre, so 0.03 becomes 0, which removes the balance DSP
            ' instead of installing a near-neutral one.
            If (value > -0.05 And value < 0.05) Then
                value = 0
            End If
            If (BalanceDSPHandle <> 0) Then
                BASSMain.BASS_ChannelRemoveDSP(BassMixMusic, BalanceDSPHandle)
                BalanceDSPHandle = 0
            End If
            wBalance = value
            If (value <> 0) Then
                ' The balance is passed scaled by 100000, so 0.5 becomes 50000, with priority
                ' 1000. BASS runs higher priorities first, so on BassMixMusic this follows the
                ' level DSP (10000) and precedes the gain DSP (-10).
                BalanceDSPHandle = BASSMain.BASS_ChannelSetDSP(BassMixMusic, gfDLLHeader_managed.BalanceDSP_memaddress, New IntPtr(CInt(value * 100000)), 1000)
            End If
        End Set
    End Property

    'Music gain
    Private MusicGainDSPHandle As Integer
    ''' <summary>
    ''' Get/Set the music gain, in dB. Each increment is 0.1 dB. 
    ''' </summary>
    ''' <returns></returns>
    Public Property MusicGain_dB As Integer
        Get
            Return wMusicGaindB
        End Get
        Set(value As Integer)
            If (MusicGainDSPHandle <> 0) Then
                BASSMain.BASS_ChannelRemoveDSP(BassMixMusic, MusicGainDSPHandle)
                MusicGainDSPHandle = 0
            End If
            wMusicGaindB = value
            If (value <> 0) Then
                ' Priority -10 places the gain after the balance and level DSPs on the same mixer.
                MusicGainDSPHandle = BASSMain.BASS_ChannelSetDSP(BassMixMusic, gfDLLHeader_managed.GainDSP_memaddress, New IntPtr(CInt(Util.Get_Factor_from_dB(value) * 10000)), -10)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Pitch and Tempo apply only to the tempo stream currently in musicHandle, and the MusicFile
    ''' setter does not reapply them. The copy constructor therefore sets Tempo and Pitch after
    ''' MusicFile so they reach the new stream.
    ''' </summary>
    Public Property Pitch As Single
        Get
            Return wPitch
        End Get
        Set(value As Single)
            wPitch = value
            'Tempo pitch attribute
            BASSMain.BASS_ChannelSetAttribute(musicHandle, &H10001, value)

        End Set
    End Property
    Public Property Tempo As Single
        Get
            Return wTempo
        End Get
        Set(value As Single)
            wTempo = value

            wClock.Tempo = value
            'Tempo attribute
            BASSMain.BASS_ChannelSetAttribute(musicHandle, &H10000, value)

        End Set
    End Property

    ''' <summary>
    ''' Loading replaces only the music source. The mixers and their balance and gain DSPs stay,
    ''' while the old tempo stream is freed and a new one is built and added to BassMixMusic.
    ''' </summary>
    Public Property MusicFile As String
        Get
            Return wMusicFilePath
        End Get
        Set(value As String)
            wMusicFilePath = value
            'If musicHandle is <> 0, stop it and delete the stream
            'Create the new music handle

            If (musicHandle <> 0) Then
                BASSMain.BASS_StreamFree(musicHandle)
            End If

            'Create stem separation stream instance
            _stemSeparationStream = _createMLStream(wMusicFilePath)
            ' Without a stem chain the file is decoded directly, so stem level, balance and bypass
            ' calls have no effect for this file.
            If (_stemSeparationStream Is Nothing) Then
                'Decode + prescan
                musicHandle = BASSMain.BASS_StreamCreateFileEX(0, value, 0, 0, &H220000)
            Else
                musicHandle = _stemSeparationStream.streamHandle
            End If

            'Decode, free the source with the tempo stream
            musicHandle = BASS_FX.BASS_FX_TempoCreate(musicHandle, &H210000)

            'Add the music stream to the mixer
            BASSmix.BASS_Mixer_StreamAddChannel(BassMixMusic, musicHandle, 0)

            'Add the level calculation DSP, in place of the previous file's
            If (MusicLevelDSPHandle <> 0) Then
                BASSMain.BASS_ChannelRemoveDSP(BassMixMusic, MusicLevelDSPHandle)
            End If
            MusicLevelDSPHandle = BASSMain.BASS_ChannelSetDSP(BassMixMusic, gfDLLHeader_managed.GetLevelDSP_memaddress, IntPtr.Zero, 10000)


        End Set
    End Property
    ''' <summary>
    ''' Builds the chain file stream, TensorFlowModelStream, DownMix, StemSeparationStream_v1, with
    ''' each stage reading from its parent. The stem fields are set only after the model
    ''' initialises, so a failed build leaves them Nothing.
    ''' </summary>
    Private Function _createMLStream(filepath As String) As StemSeparationStream_v1
        _downMixStream = Nothing
        _mlStream = Nothing
        If (mlModel_stems Is Nothing) Or Not IO.File.Exists(filepath) Then
            Return Nothing
        End If
        'Create file instance
        Dim fstream As New BassFileStream(filepath)
        ' The file length is read before the chain is built and passed as a sample count to the
        ' final stream.
        Dim fileLength = fstream.GetStreamLength

        'Create ml processing stream
        Dim mlStream As New TensorFlowModelStream
        mlStream.SetParentStream(fstream)
        Dim initOK = mlStream.Init(mlModel_stems, False)
        If (initOK = False) Then
            Return Nothing
        End If

        'Create DownMix stream. It is used to get sepaper levels (4 audio channels) after processing.
        Dim downMixStream = New DownMix
        downMixStream.SetParentStream(mlStream)
        ' DownMix takes as many inputs as the model produces output channels.
        downMixStream.InputChannels = mlStream.OutputFormat.Channels

        _downMixStream = downMixStream
        _mlStream = mlStream

        'Create the BASS integration stream (decode, float samples).
        Return New StemSeparationStream_v1(downMixStream, &H200100, CInt(fileLength.SamplePos))
    End Function

    ''' <summary>
    ''' The last handled music file instance.
    ''' This music file played by this class.
    ''' </summary>
    ''' <returns></returns>
    Public Property MusicFilePlayer As MusicFilePlayerClass
        Get
            Return wMusicFilePlayer
        End Get
        Set(value As MusicFilePlayerClass)
            wMusicFilePlayer = value
            ' Setting the player also loads its file through MusicFile, which rebuilds the music
            ' stream.
            MusicFile = value.FileName
        End Set
    End Property

    ''' <summary>
    ''' Get/Set the voice level. The value represents a percentage level from 0 to 100.
    ''' </summary>
    ''' <returns></returns>
    Public Property LevelVoice As Integer
        Get
            Return wVoiceLevel
        End Get
        Set(value As Integer)
            ' VB's / operator yields a Double, so 75 becomes a volume of 0.75 rather than an
            ' integer 0.
            wVoiceLevel = value
            'Volume attribute
            BASSMain.BASS_ChannelSetAttribute(BassMixVoice, BASSMain.BASS_ATTRIB_VOL, wVoiceLevel / 100)
        End Set

    End Property

    ''' <summary>
    ''' Get/Set the music level. The value represents a percentage level from 0 to 100.
    ''' </summary>
    ''' <returns></returns>
    Public Property LevelMusic As Integer
        Get
            Return wMusicLevel
        End Get
        Set(value As Integer)
            wMusicLevel = value
            'Volume attribute
            BASSMain.BASS_ChannelSetAttribute(BassMixMusic, BASSMain.BASS_ATTRIB_VOL, wMusicLevel / 100)
        End Set
    End Property

    ''' <summary>
    ''' Averages left and right. Assigning the Double result to Integer rounds half to even, so 3
    ''' and 4 give 4, while 2 and 3 give 2.
    ''' </summary>
    Public Function GetVoiceRMS() As Integer
        Dim rmsL, rmsR As Integer
        gfDLLHeader_managed.GetRMSLevel(OutMixVoice, rmsL, rmsR)
        GetVoiceRMS = (rmsL + rmsR) / 2
    End Function

    Public Function GetMusicRMS() As Integer
        Dim rmsL, rmsR As Integer
        gfDLLHeader_managed.GetRMSLevel(OutMixMusic, rmsL, rmsR)
        GetMusicRMS = (rmsL + rmsR) / 2
    End Function

    ''' <summary>
    ''' Must run before each Play when voice files are enabled, because it creates the thread object
    ''' that Play starts, and a .NET thread can be started only once. Music effects are attached in
    ''' every case.
    ''' </summary>
    Public Sub InitPlayback()
        If (PlayVoiceFiles = True) Then
            'Voiace files player
            vfPlayer = New VoiceFilePUSHPlayer
            PlayerThread = New Threading.Thread(AddressOf PlayerThreadProc)
            vfPlayer.Init(wVoiceFileList, BufferSize)
            BASSmix.BASS_Mixer_StreamAddChannel(BassMixVoice, vfPlayer.OutStream, 0)

            'Apply Vignette DSP
            VoiceFX.StreamApplyFX(BassMixVoice)
        End If

        MusicFX.StreamApplyFX(BassMixMusic)
        ' 88200 / 4 / 44100 * 0.7 gives 0.35 s, which is 70% of the half second that BufferSize
        ' holds.
        BufferRefillTime = BufferSize / 4 / 44100 * 0.7
    End Sub

    'Seek method, use to set the initial playback position.
    'Not Thread Safe
    Public Sub Seek(TimePos As Double)
        ' Stored so that Play and QuickSeek can reset the player clock to this time.
        LastSeekTime = TimePos
        'Calc bypte position
        Dim BytePos As Long = BASSMain.BASS_ChannelSeconds2Bytes(musicHandle, TimePos)

        BASSMain.BASS_ChannelSetPosition(musicHandle, BytePos, BASSMain.BASS_POS_BYTE)

        If (PlayVoiceFiles = True) Then
            vfPlayer.Seek(TimePos)
            ' Pushes voice data at once so the voice mixer has input before the output restarts.
            vfPlayer.Push()
        End If
        ' Playing with the restart flag clears the output buffer, and the 400 ms update then
        ' refills it from the new position. This also starts the output mixer, so audio runs after
        ' Seek even before Play.
        BASSMain.BASS_ChannelPlay(BassMixGlobal, 1)
        BASSMain.BASS_ChannelUpdate(BassMixGlobal, 400)


    End Sub

    ''' <summary>
    ''' Does the same as Seek, and also resets the fill timer and moves the player clock to the
    ''' sought time.
    ''' </summary>
    Public Sub QuickSeek(TimePos As Double)

        Seek(TimePos)
        PrevFillTime = DateAndTime.Timer
        wClock.SetTime(LastSeekTime)

    End Sub

    ''' <summary>
    ''' Starts playback. It blocks untill playback is stopped or reaches end of file.
    ''' </summary>
    ''' <param name="BypassML"> When true, it bypass the ML stream and let the original file to be played</param>
    Public Sub Play(BypassML As Boolean)
        'Init fill times.
        PrevFillTime = DateAndTime.Timer
        ExitPlayerThread = False
        wClock.SetTime(LastSeekTime)
        If (_mlStream IsNot Nothing) Then
            _mlStream.Bypass = BypassML
        End If

        ' Starts the output and returns at once; voice data is then fed by PlayerThread, not by
        ' this method.
        BASSMain.BASS_ChannelPlay(BassMixGlobal, 0)
        If (PlayVoiceFiles = True) Then
            PlayerThread.Start()
        End If
        Playing = True

    End Sub

    Public Sub [Stop]()
        If (Playing = True) Then

            'Stop the playerthread
            If (PlayVoiceFiles = True) Then
                ' The flag is set under ThreadLock, and Join waits for the push loop to end, so
                ' vfPlayer is stopped only after the last push.
                SyncLock ThreadLock
                    ExitPlayerThread = True
                End SyncLock
                PlayerThread.Join()

                'Stop the voice file player
                vfPlayer.Stop()
                VoiceFX.StreamRemoveFX()
                BASSmix.BASS_Mixer_ChannelRemove(vfPlayer.OutStream)
            End If

            MusicFX.StreamRemoveFX()
            BASSMain.BASS_ChannelStop(musicHandle)

            'Stop the mixer
            BASSMain.BASS_ChannelStop(BassMixGlobal)

            Playing = False
        End If

    End Sub

    Public Function GetCurTime() As Double
        Dim CurPosByte As Long

        'Byte position
        CurPosByte = BASSMain.BASS_ChannelGetPosition(musicHandle, BASSMain.BASS_POS_BYTE)
        ' BASS returns -1 on error; the length is then used instead, so the time reads as the end
        ' of the file.
        If (CurPosByte < 0) Then
            CurPosByte = BASSMain.BASS_ChannelGetLength(musicHandle, BASSMain.BASS_POS_BYTE)
        End If

        GetCurTime = BASSMain.BASS_ChannelBytes2Seconds(musicHandle, CurPosByte)

    End Function
    ''' <summary>
    ''' Runs a GoTo loop: one Push first, then a wait in 5 ms steps while at least BufferSize bytes
    ''' are still queued in vfPlayer.OutStream, then another push. The loop ends when Push returns
    ''' False or the exit flag is seen.
    ''' </summary>
    Private Sub PlayerThreadProc()
        Dim ExitThread As Boolean

        GoTo PushData
Fill:
        SyncLock ThreadLock
            ExitThread = ExitPlayerThread
        End SyncLock

        If (ExitThread <> True) Then
            ' PutData with no buffer and a length of 0 only queries the amount already queued.
            If (BASSMain.BASS_StreamPutData(vfPlayer.OutStream, Nothing, 0) >= BufferSize) Then
                Threading.Thread.Sleep(5)
                GoTo Fill
            End If
        End If

PushData:
        ' And does not short-circuit, so after Stop sets the flag, Push still runs once before the
        ' loop exits.
        If (vfPlayer.Push() = True) And (ExitThread = False) Then
            GoTo Fill
        End If
    End Sub

    ''' <summary>
    ''' The mixers are created before MusicFile is set because its setter adds the tempo stream to
    ''' BassMixMusic.
    ''' </summary>
    Public Sub New(MusicFilePath As String, VoiceFilesList As VoiceFilesListClass)
        'Decode + non-stop mixers
        BassMixMusic = BASSmix.BASS_Mixer_StreamCreate(44100, 2, &H220000)
        BassMixVoice = BASSmix.BASS_Mixer_StreamCreate(44100, 2, &H220000)
        OutMixMusic = BASSmix.BASS_Mixer_StreamCreate(44100, 2, &H220000)
        OutMixVoice = BASSmix.BASS_Mixer_StreamCreate(44100, 2, &H220000)

        ' This is the only mixer without the decode flag, so it is the one that plays; it stays
        ' stopped until Seek or Play.
        BassMixGlobal = BASSmix.BASS_Mixer_StreamCreate(44100, 2, &H20000)
        BASSMain.BASS_ChannelStop(BassMixGlobal)

        BASSmix.BASS_Mixer_StreamAddChannel(OutMixMusic, BassMixMusic, 0)
        BASSmix.BASS_Mixer_StreamAddChannel(OutMixVoice, BassMixVoice, 0)


        BASSmix.BASS_Mixer_StreamAddChannel(BassMixGlobal, OutMixMusic, 0)
        BASSmix.BASS_Mixer_StreamAddChannel(BassMixGlobal, OutMixVoice, 0)

        'Add level monitor DSP
        BASSMain.BASS_ChannelSetDSP(OutMixMusic, gfDLLHeader_managed.GetLevelDSP_memaddress, IntPtr.Zero, 10000)
        BASSMain.BASS_ChannelSetDSP(OutMixVoice, gfDLLHeader_managed.GetLevelDSP_memaddress, IntPtr.Zero, 10000)

        'Set the music file
        MusicFile = MusicFilePath
        wVoiceFileList = VoiceFilesList
    End Sub

    ''' <summary>
    ''' Builds a separate mixer tree that reuses the source's file, voice list, effects and
    ''' settings, and copies the output volume from the source's global mixer.
    ''' </summary>
    Public Sub New(SrcObj As PUSHPlayerClass)
        Dim Level As Single

        BASSMain.BASS_ChannelGetAttribute(SrcObj.BassMixHandle, BASSMain.BASS_ATTRIB_VOL, Level)

        BassMixMusic = BASSmix.BASS_Mixer_StreamCreate(44100, 2, &H220000)
        BassMixVoice = BASSmix.BASS_Mixer_StreamCreate(44100, 2, &H220000)
        OutMixMusic = BASSmix.BASS_Mixer_StreamCreate(44100, 2, &H220000)
        OutMixVoice = BASSmix.BASS_Mixer_StreamCreate(44100, 2, &H220000)

        BassMixGlobal = BASSmix.BASS_Mixer_StreamCreate(44100, 2, &H20000)
        BASSMain.BASS_ChannelStop(BassMixGlobal)
        BASSMain.BASS_ChannelSetAttribute(BassMixGlobal, BASSMain.BASS_ATTRIB_VOL, Level)

        BASSmix.BASS_Mixer_StreamAddChannel(OutMixMusic, BassMixMusic, 0)
        BASSmix.BASS_Mixer_StreamAddChannel(OutMixVoice, BassMixVoice, 0)


        BASSmix.BASS_Mixer_StreamAddChannel(BassMixGlobal, OutMixMusic, 0)
        BASSmix.BASS_Mixer_StreamAddChannel(BassMixGlobal, OutMixVoice, 0)

        'Add level monitor DSP
        BASSMain.BASS_ChannelSetDSP(OutMixMusic, gfDLLHeader_managed.GetLevelDSP_memaddress, IntPtr.Zero, 10000)
        BASSMain.BASS_ChannelSetDSP(OutMixVoice, gfDLLHeader_managed.GetLevelDSP_memaddress, IntPtr.Zero, 10000)

        'Set the music file
        MusicFile = SrcObj.MusicFile
        wVoiceFileList = SrcObj.wVoiceFileList
        VoiceFX = SrcObj.VoiceFX
        MusicFX = SrcObj.MusicFX
        ' Assigning through the properties creates new DSPs on this instance's mixers instead of
        ' reusing the source's handles.
        VoiceGain_dB = SrcObj.VoiceGain_dB
        MusicGain_dB = SrcObj.MusicGain_dB
        Balance = SrcObj.Balance
        Tempo = SrcObj.Tempo
        Pitch = SrcObj.Pitch

    End Sub

    Public Sub Free()
        If (Not _stemSeparationStream Is Nothing) Then
            BASSMain.BASS_StreamFree(_stemSeparationStream.streamHandle)
        End If

        'Free music handle
        BASSMain.BASS_StreamFree(musicHandle)

        'Free mixers
        BASSMain.BASS_StreamFree(BassMixMusic)
        BASSMain.BASS_StreamFree(BassMixVoice)
        BASSMain.BASS_StreamFree(OutMixMusic)
        BASSMain.BASS_StreamFree(OutMixVoice)
        BASSMain.BASS_StreamFree(BassMixGlobal)

    End Sub
End Class
