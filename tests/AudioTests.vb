Imports System.IO
Imports System.Runtime.InteropServices

''' <summary>
''' The program's own audio code on the stand-in audio library: the takes' push player, the
''' cleanup of unused takes, its DSPs and effects, and the stem levels of the player.
''' </summary>
Public Class AudioTests

    ''' <summary>
    ''' xUnit builds a new instance of this class for every Fact, so UseTempSettings runs before
    ''' each test here.
    ''' </summary>
    Public Sub New()
        UseTempSettings()
    End Sub

    ''' <summary>
    ''' Pulls a decoding channel to its end, or until Seconds have come, as 16-bit stereo samples.
    ''' </summary>
    Private Function Pull(ByVal Handle As Integer, ByVal Seconds As Double) As Short()
        ' 44100 frames a second, 4 bytes a frame (2 channels of 2-byte samples): 0.5 s gives 22050
        ' frames, or 88200 bytes. This is only an upper bound; a channel that ends sooner gives
        ' fewer bytes.
        Dim Bytes As Integer = CInt(Seconds * 44100) * 4
        Dim Buffer As IntPtr = Marshal.AllocHGlobal(Bytes)
        ' BASS_ChannelGetData answers -1 on an error or at the end. Clamping it to 0 makes
        ' Samples(-1) an empty array instead of a negative length.
        Dim Got As Integer = Math.Max(BASSMain.BASS_ChannelGetData(Handle, Buffer, Bytes), 0)
        ' Got \ 2 samples of 2 bytes each; an odd trailing byte would be dropped.
        Dim Samples(Got \ 2 - 1) As Short
        Marshal.Copy(Buffer, Samples, 0, Got \ 2)
        Marshal.FreeHGlobal(Buffer)
        Return Samples
    End Function

    Private Function Peak(ByVal Samples As Short(), ByVal FromSec As Double, ByVal ToSec As Double, Optional ByVal Channel As Integer = 0) As Integer
        ' Samples are interleaved left, right. Frame f of Channel c is at f * 2 + c, and Step 2
        ' stays on that channel. The end is clamped to the array, so a window past the data is cut
        ' short. An empty window leaves the function's default result, 0.
        For i As Integer = CInt(FromSec * 44100) * 2 + Channel To Math.Min(CInt(ToSec * 44100) * 2, Samples.Length) - 1 Step 2
            Peak = Math.Max(Peak, Math.Abs(CInt(Samples(i))))
        Next
    End Function

    ''' <summary>
    ''' A decoding mixer fed by a push stream holding the given stereo samples.
    ''' </summary>
    Private Function MixerWith(ByVal Samples As Short()) As Integer
        ' A proc of -1 makes a push stream, fed only by BASS_StreamPutData. BASS_STREAM_DECODE
        ' means it is read by pulling instead of being played.
        Dim Source As Integer = BASSMain.BASS_StreamCreate(44100, 2, BASS_STREAM_DECODE, New IntPtr(-1), IntPtr.Zero)
        Dim Buffer As IntPtr = Marshal.AllocHGlobal(Samples.Length * 2)
        Marshal.Copy(Samples, 0, Buffer, Samples.Length)
        ' The length is given in bytes, two per Short.
        BASSMain.BASS_StreamPutData(Source, Buffer, Samples.Length * 2)
        Marshal.FreeHGlobal(Buffer)
        ' The mixer also decodes, so a DSP or effect set on it shapes exactly what Pull reads
        ' back.
        Dim Mixer As Integer = BASSmix.BASS_Mixer_StreamCreate(44100, 2, BASS_STREAM_DECODE)
        BASSmix.BASS_Mixer_StreamAddChannel(Mixer, Source, 0)
        Return Mixer
    End Function

    Private Function Sine(ByVal Seconds As Double, ByVal Freq As Double, ByVal AmpLeft As Integer, ByVal AmpRight As Integer) As Short()
        ' Two Shorts per frame: 0.2 s is 8820 frames, or 17640 samples. The left and right
        ' amplitudes scale the same sine separately.
        Dim Samples(CInt(Seconds * 44100) * 2 - 1) As Short
        For i As Integer = 0 To Samples.Length \ 2 - 1
            Dim s As Double = Math.Sin(2 * Math.PI * Freq * i / 44100)
            Samples(2 * i) = CShort(s * AmpLeft) : Samples(2 * i + 1) = CShort(s * AmpRight)
        Next
        Return Samples
    End Function

    <Fact>
    Public Sub PushPlayerPlaysTheHigherPriorityTakeAndSilenceInGaps()
        Dim Dir As String = NewTempDir()
        ' a plays 0–1 s at 5000, b 0.5–1.5 s at 12000, c 2–2.5 s at 3000, d 0.6–0.9 s at 7000. The
        ' song therefore ends at 2.5 s, with silence from 1.5 to 2 s.
        MakeWav(Path.Combine(Dir, "a.wav"), 1, 440, 5000, 5000)
        MakeWav(Path.Combine(Dir, "b.wav"), 1, 440, 12000, 12000)
        MakeWav(Path.Combine(Dir, "c.wav"), 0.5, 440, 3000, 3000)
        MakeWav(Path.Combine(Dir, "d.wav"), 0.3, 440, 7000, 7000)
        Dim Takes As New VoiceFilesListClass
        Takes.AddRecording(Path.Combine(Dir, "a.wav"), 0)
        Takes.AddRecording(Path.Combine(Dir, "b.wav"), 0.5)
        Takes.AddRecording(Path.Combine(Dir, "c.wav"), 2)
        ' Under b from start to end, with a lower priority: never heard.
        Takes.AddRecording(Path.Combine(Dir, "d.wav"), 0.6, 0)

        Dim Pusher As New VoiceFilePUSHPlayer
        ' 17640 bytes is 4410 frames, 0.1 s of 16-bit stereo, for each Push.
        Pusher.Init(Takes, 17640)
        Pusher.Seek(0)
        Dim Heard As New List(Of Short)
        ' Each push is drained at once. The Pull after the loop collects what is left after the
        ' last Push, the one that answered False.
        Do While Pusher.Push()
            Heard.AddRange(Pull(Pusher.OutStream, 10))
        Loop
        Heard.AddRange(Pull(Pusher.OutStream, 10))
        Dim Samples As Short() = Heard.ToArray
        Assert.InRange(Samples.Length / 2 / 44100, 2.45, 2.6)
        ' Every window stays 0.05 s clear of a take's edges. The amplitudes show b replaces a from
        ' 0.5 s, and d is never heard.
        Assert.InRange(Peak(Samples, 0.05, 0.45), 4900, 5000)
        Assert.InRange(Peak(Samples, 0.55, 1.45), 11900, 12000)
        Assert.Equal(0, Peak(Samples, 1.55, 1.95))
        Assert.InRange(Peak(Samples, 2.05, 2.45), 2900, 3000)

        Dim Used As New VoiceFilePUSHPlayer
        ' With the default buffer, GetUsedFilesList holds ids 0, 1 and 2 only: d, id 3, is hidden.
        ' The ids are sorted because their order is not part of the check.
        Used.Init(Takes)
        Assert.Equal({0, 1, 2}, Used.GetUsedFilesList.Cast(Of Integer).OrderBy(Function(id) id))

        ' A buffer above the default 100000 bytes still pushes silence in a gap.
        Dim Apart As New VoiceFilesListClass
        Apart.AddRecording(Path.Combine(Dir, "c.wav"), 0)
        Apart.AddRecording(Path.Combine(Dir, "d.wav"), 2)
        Dim Big As New VoiceFilePUSHPlayer
        ' 441000 bytes is 2.5 s, so one Push covers c (0–0.5 s), the whole gap, and d from 2 s.
        ' The gap must come out as zeros, not stale data.
        Big.Init(Apart, 441000)
        Big.Seek(0)
        Big.Push()
        Assert.Equal(0, Peak(Pull(Big.OutStream, 2.3), 0.55, 1.95))
    End Sub

    <Fact>
    Public Sub VoiceFilesPlayerSeeksAgainWhileATakeRuns()
        Dim Dir As String = NewTempDir()
        MakeWav(Path.Combine(Dir, "song.wav"), 4, 220)
        MakeWav(Path.Combine(Dir, "take.wav"), 3, 440)
        Dim Takes As New VoiceFilesListClass
        Takes.AddRecording(Path.Combine(Dir, "take.wav"), 0)
        Dim Player As New PlayerClass(Path.Combine(Dir, "song.wav"), Takes) With {.MusicFX = New FXCollectionClass, .VoiceFX = New FXCollectionClass}
        ' Both Seek calls land inside the take, which runs 0–3 s. The test passes if neither call
        ' throws.
        Player.InitPlayback()
        Player.Seek(1)
        Player.Seek(2)
    End Sub

    <Fact>
    Public Sub RemoveUnusedFilesDeletesHiddenTakesAndStrayNumberedFiles()
        Dim Project As New ProjectClass
        Project.WorkPath = NewTempDir()
        ' The files only need to exist; their names decide what RemoveUnusedFiles keeps.
        For Each Name In {"0.wma", "1.wma", "9.wma", "keep.wma"}
            MakeWav(Path.Combine(Project.WorkPath, Name), 1, 440)
        Next
        Project.Test_AddVoiceFile(Path.Combine(Project.WorkPath, "0.wma"), 0.2)
        ' 1.wma starts at the same 0.2 s as 0.wma with priority -5, so it is never heard. It is
        ' removed from disk and from the list. 9.wma is numbered but in no list, and keep.wma is
        ' not a numbered name.
        Project.VoiceFileList.AddRecording(Path.Combine(Project.WorkPath, "1.wma"), 0.2, -5)
        Project.RemoveUnusedFiles()
        Assert.Equal({"0.wma", "keep.wma"}, Directory.GetFiles(Project.WorkPath).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f))
        Assert.Equal(1, Project.VoiceFileList.GetFileCollection.Count)
    End Sub

    <Fact>
    Public Sub ProgramDSPsShapeTheMixersData()
        ' Three stereo frames: (1000, 3000), (30000, -20000), (0, 0).
        Dim Test As Short() = {1000, 3000, 30000, -20000, 0, 0}
        ' Gain 20000 doubles, so 60000 clips to 32767 and -40000 to -32768. Balance -100000 puts
        ' the left sample on both sides. Make-mono 1 puts the right sample on both sides. Vocal
        ' removal gives left minus right and its negative: 1000 - 3000 = -2000, and 30000 -
        ' (-20000) = 50000, which clips.
        Dim Cases = {
            ({gfDLLHeader_managed.GainDSP_memaddress, 20000}, New Short() {2000, 6000, 32767, -32768, 0, 0}),
            ({gfDLLHeader_managed.BalanceDSP_memaddress, -100000}, New Short() {1000, 1000, 30000, 30000, 0, 0}),
            ({gfDLLHeader_managed.MakeMonoDSP_memaddress, 1}, New Short() {3000, 3000, -20000, -20000, 0, 0}),
            ({gfDLLHeader_managed.RemoveVocalsDSP_memaddress, 10000}, New Short() {-2000, 2000, 32767, -32768, 0, 0})}
        For Each TestCase In Cases
            Dim Mixer As Integer = MixerWith(Test)
            ' BASS_ChannelSetDSP answers 0 on failure. The DSP's setting travels in its user
            ' pointer.
            Assert.NotEqual(0, BASSMain.BASS_ChannelSetDSP(Mixer, TestCase.Item1(0), New IntPtr(CInt(TestCase.Item1(1))), 0))
            ' 3 / 44100 s is exactly 3 frames, 12 bytes, so Pull reads the six samples.
            Assert.Equal(TestCase.Item2, Pull(Mixer, 3 / 44100))
            ' Each case gets a new mixer, so no DSP is left over for the next case.
            BASSMain.BASS_StreamFree(Mixer)
        Next

        ' The level DSP measures what passes, for the meters to read.
        Dim Metered As Integer = MixerWith(Sine(0.2, 440, 8000, 2000))
        BASSMain.BASS_ChannelSetDSP(Metered, gfDLLHeader_managed.GetLevelDSP_memaddress, IntPtr.Zero, 0)
        Pull(Metered, 0.2)
        Dim Left, Right As Integer
        gfDLLHeader_managed.GetRMSLevel(Metered, Left, Right)
        ' A steady sine of amplitude 8000 reads close to 8000, and 2000 reads close to 2000.
        Assert.InRange(Left, 7900, 8000)
        Assert.InRange(Right, 1950, 2000)

        ' Every 10 ms block of the buffer counts: 10 ms of silence, then 10 ms of tone.
        Dim Later As Short() = Sine(0.02, 1000, 8000, 8000)
        ' 882 Shorts are 441 frames, the first 10 ms.
        Array.Clear(Later, 0, 882)
        Metered = MixerWith(Later)
        BASSMain.BASS_ChannelSetDSP(Metered, gfDLLHeader_managed.GetLevelDSP_memaddress, IntPtr.Zero, 0)
        Pull(Metered, 0.02)
        gfDLLHeader_managed.GetRMSLevel(Metered, Left, Right)
        ' Half the buffer silent halves the power, so the full tone's 8000 becomes 8000 / √2 ≈
        ' 5657. The range sits on that value, not on 8000 or 0.
        Assert.InRange(Left, 5550, 5660)
    End Sub

    <Fact>
    Public Sub EffectSettingsReachTheStream()
        Dim Tone As Short() = Sine(1, 1000, 10000, 10000)
        ' -12 dB scales by about 0.251, so 10000 at the centre frequency peaks near 2512.
        Dim Band As New FXParamEQClass With {.sfCenter = 1000, .sfBandwidth = 12, .sfGain = -12}
        Dim Mixer As Integer = MixerWith(Tone)
        Band.StreamApplyFX(Mixer)
        Assert.InRange(Peak(Pull(Mixer, 0.5), 0.2, 0.5), 2000, 3000)
        Band.StreamRemoveFX()
        ' Once StreamRemoveFX has run, the next 0.5 s comes through at full amplitude.
        Assert.InRange(Peak(Pull(Mixer, 0.5), 0, 0.5), 9900, 10000)

        ' An echo of a short burst is heard after the burst.
        Dim Burst As Short() = Sine(0.1, 1000, 10000, 10000)
        ' ReDim Preserve pads the 0.1 s burst with zeros out to 0.6 s.
        ReDim Preserve Burst(CInt(0.6 * 44100) * 2 - 1)
        Dim Echo As New FXDelayClass With {.sfLeftDelay = 200, .sfRightDelay = 200, .sfWetDryMix = 50, .sfFeedback = 0}
        Mixer = MixerWith(Burst)
        Echo.StreamApplyFX(Mixer)
        Dim Echoed As Short() = Pull(Mixer, 0.6)
        ' A 200 ms delay puts the burst's echo at 0.2–0.3 s. Feedback 0 allows no second echo, so
        ' 0.35–0.6 s stays silent.
        Assert.InRange(Peak(Echoed, 0.2, 0.3), 3000, 10000)
        Assert.Equal(0, Peak(Echoed, 0.35, 0.6))
    End Sub

    <Fact>
    Public Sub VoiceEQPresetFileGivesItsBandsScaledByTheLevel()
        ' -6 dB at the default level 6 is -12 dB at level 12, as the band above; a missing file gives no bands.
        Dim PresetDir As String = UTIL_GetAbsolutePath(My.Settings.FXEqPresetsPathVoice)
        Directory.CreateDirectory(PresetDir)
        File.WriteAllText(PresetDir & "\cut.xml", "<Bands><Band width=""12"" centerfreq=""1000"" gain=""-6"" index=""0"" /></Bands>")
        Dim EQ As New FXEQClass With {.sPresetName = "cut.xml", .sLevel = 12}
        Dim Mixer As Integer = MixerWith(Sine(1, 1000, 10000, 10000))
        EQ.StreamApplyFX(Mixer)
        ' With the level at 12, the file's -6 dB band cuts like the -12 dB band above.
        Assert.InRange(Peak(Pull(Mixer, 0.5), 0.2, 0.5), 2000, 3000)
        EQ.sPresetName = "missing.xml"
        ' After the name points at a missing file, UpdateFXSettings leaves no bands, and the tone
        ' passes whole.
        EQ.UpdateFXSettings()
        Assert.InRange(Peak(Pull(Mixer, 0.5), 0, 0.5), 9900, 10000)
    End Sub

    <Fact>
    Public Sub StemLevelAndBalanceChangeWhatThePlayerPlays()
        EnsureStarted()
        Assert.NotNull(mlModel_stems)
        ' A tone on the left only is neither voice, drums nor bass: it is the "other" stem.
        Dim Song As String = Path.Combine(NewTempDir(), "other.wav")
        MakeWav(Song, 4, 440, 10000, 0)
        ' Balance 1 turns the left side down, as the "other to the right" box does.
        Dim Player As New PUSHPlayerClass(Song, New VoiceFilesListClass) With {.MusicFX = New FXCollectionClass, .VoiceFX = New FXCollectionClass}
        ' OutMixMusic is private, so it is read by reflection; it is the mixer the stem levels are
        ' measured on.
        Dim OutMix As Integer = GetType(PUSHPlayerClass).GetField("OutMixMusic", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Player)
        Dim Levels = Function() As Integer()
                         ' Allows 400 ms of playback after the last change before the level of
                         ' OutMixMusic is read.
                         Wait(400)
                         Dim Left, Right As Integer
                         gfDLLHeader_managed.GetRMSLevel(OutMix, Left, Right)
                         Return {Left, Right}
                     End Function
        Player.InitPlayback()
        Player.Seek(0)
        Player.Play(False)
        Try
            Dim Before As Integer() = Levels()
            Assert.InRange(Before(0), 8000, 10100)
            ' Stem 3 is the "other" stem. Balance -1 leaves the left side whole, balance 1 brings
            ' it below 500, and level 0 silences it even at balance 0.
            Player.SetStemBalance(3, -1)
            Assert.InRange(Levels()(0), 8000, 10100)
            Player.SetStemBalance(3, 1)
            Assert.InRange(Levels()(0), 0, 500)
            Player.SetStemBalance(3, 0)
            Player.SetStemLevel(3, 0)
            Assert.InRange(Levels()(0), 0, 500)
        Finally
            ' Stopping and freeing in Finally keeps this player from playing on after a failed
            ' check.
            Player.Stop()
            Player.Free()
        End Try
    End Sub
End Class
