Imports System.IO

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Shared test helpers: a fresh temporary folder and WAV files of known content.
''' </summary>
Module TestEnv
    Public Function NewTempDir() As String
        Dim wDir As String = Path.Combine(Path.GetTempPath(), "jamapp-test-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(wDir)
        Return wDir
    End Function

    ''' <summary>
    ''' Writes 16-bit stereo 44100 Hz PCM: left and right each a sine of the given frequency and
    ''' amplitude (0 for silence on that side).
    ''' </summary>
    Public Sub MakeWav(ByVal FilePath As String, ByVal Seconds As Double, ByVal Freq As Double, Optional ByVal AmpLeft As Integer = 10000, Optional ByVal AmpRight As Integer = 10000)
        Dim Frames As Integer = CInt(Seconds * 44100)
        Using w As New BinaryWriter(File.Create(FilePath))
            w.Write(Text.Encoding.ASCII.GetBytes("RIFF")) : w.Write(36 + Frames * 4)
            w.Write(Text.Encoding.ASCII.GetBytes("WAVEfmt ")) : w.Write(16) : w.Write(CShort(1)) : w.Write(CShort(2))
            w.Write(44100) : w.Write(44100 * 4) : w.Write(CShort(4)) : w.Write(CShort(16))
            w.Write(Text.Encoding.ASCII.GetBytes("data")) : w.Write(Frames * 4)
            For i As Integer = 0 To Frames - 1
                Dim s As Double = Math.Sin(2 * Math.PI * Freq * i / 44100)
                w.Write(CShort(s * AmpLeft)) : w.Write(CShort(s * AmpRight))
            Next
        End Using
    End Sub
End Module

''' <summary>
''' The program started once for all tests that need it, as its main form's Load starts it, with
''' every setting path in a temporary folder and a WAV file as its command line. What the start
''' produced is kept before later tests change it.
''' </summary>
Module TestApp
    Public Root As String
    Public StartWav As String
    Public Player As frmPlayer
    Public StartMusicFile As String, StartMusicLength As Double, StartMark1 As Double, StartEQBand1 As Integer, StartPlaying As Boolean, StartPlayTime As Double

    Public Sub EnsureStarted()
        If Player IsNot Nothing Then Exit Sub
        UseTempSettings()
        Dim CommandLine = GetType(ApplicationServices.ConsoleApplicationBase).GetProperty("InternalCommandLine", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        CommandLine.SetValue(My.Application, New ObjectModel.ReadOnlyCollection(Of String)({StartWav}))

        ' The main form is the default instance, as My.Application makes it.
        Player = My.MyProject.Forms.frmPlayer
        Player.Show()
        StartMusicFile = Project.MusicFile
        StartMusicLength = Project.MusicLength
        StartMark1 = Project.Marks(1)
        StartEQBand1 = Player.trkEQ1.Value
        StartPlaying = Player.IsPlaying
        Wait(500)
        StartPlayTime = Project.Player.GetCurTime
        Invoke(Player, "StopPlaybackOrRecording")
    End Sub

    ''' <summary>
    ''' Points every setting path into a new temporary folder. The program's modules read the
    ''' settings once, when a method that uses them is first compiled, so each test class that
    ''' reaches them calls this from its constructor.
    ''' </summary>
    Public Sub UseTempSettings()
        If Root IsNot Nothing Then Exit Sub
        Root = NewTempDir()
        With My.Settings
            .DefaultProjectPath = Root & "\SongPresets"
            .DefaultProjectAudioPath = Root & "\SongPresets\DefaultAudio"
            .LibraryDataFile = Root & "\library.dat"
            .IniPath = Root & "\settings.xml"
            .FXEqPresetsPathVoice = Root & "\EQ"
            .FXEqPresetsPathMusic = Root & "\EQ Music"
            .JamAppMusicEQPath = Root & "\EQ"
            .GlobalPresetsPath = Root & "\Presets"
            .SnapshotCachePath = Root & "\SnapshotCache"
            .DefaultPlaylist = Root & "\default.m3u"
            .SettingsPath = Root
            .BannerURL = New Uri(IO.Path.Combine(Root, "no-banner.html")).AbsoluteUri
        End With
        IO.Directory.CreateDirectory(Root & "\Music")
        StartWav = Root & "\Music\start.wav"
        MakeWav(StartWav, 3, 440)
        IO.File.WriteAllText(Root & "\settings.xml", "<Settings><LibraryScanFolders>|" & Root & "\Music</LibraryScanFolders><Player.EQBand1Gain>5</Player.EQBand1Gain></Settings>")
    End Sub

    ''' <summary>
    ''' Calls a private method of the program, as its own event handlers do.
    ''' </summary>
    Public Function Invoke(ByVal Target As Object, ByVal MethodName As String, ParamArray Args() As Object) As Object
        Return Target.GetType.GetMethod(MethodName, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).Invoke(Target, Args)
    End Function
End Module

''' <summary>
''' Reads back what the program wrote, through the audio library it plays with.
''' </summary>
Module AudioCheck
    ''' <summary>
    ''' The highest left and right sample of a file between two times, in seconds.
    ''' </summary>
    Public Function PeakLevels(ByVal FilePath As String, ByVal FromSec As Double, ByVal ToSec As Double) As Integer()
        Dim Handle As Integer = BASSMain.BASS_StreamCreateFileEX(0, FilePath, 0, 0, BASS_STREAM_DECODE)
        Assert.NotEqual(0, Handle)
        BASSMain.BASS_ChannelSetPosition(Handle, BASSMain.BASS_ChannelSeconds2Bytes(Handle, FromSec), 0)
        Dim Bytes As Integer = CInt(BASSMain.BASS_ChannelSeconds2Bytes(Handle, ToSec - FromSec))
        Dim Buffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Bytes)
        Dim Got As Integer = BASSMain.BASS_ChannelGetData(Handle, Buffer, Bytes)
        Dim Samples(Math.Max(Got \ 2, 1) - 1) As Short
        Runtime.InteropServices.Marshal.Copy(Buffer, Samples, 0, Got \ 2)
        Runtime.InteropServices.Marshal.FreeHGlobal(Buffer)
        BASSMain.BASS_StreamFree(Handle)
        Dim Peaks(1) As Integer
        For i As Integer = 0 To Got \ 2 - 1
            Peaks(i Mod 2) = Math.Max(Peaks(i Mod 2), Math.Abs(CInt(Samples(i))))
        Next
        Return Peaks
    End Function
End Module
