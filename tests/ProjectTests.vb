Imports System.IO

''' <summary>
''' Takes, projects and the exported mix, through ProjectClass and ProjectModule on the stand-in
''' audio devices.
''' </summary>
Public Class ProjectTests

    Public Sub New()
        UseTempSettings()
    End Sub

    ''' <summary>
    ''' Starts a new project whose music is a sine at amplitude 8000 on both channels, and returns
    ''' the music's path.
    ''' </summary>
    Private Function NewSongProject(ByVal Seconds As Double) As String
        EnsureStarted()
        CreateNewProject()
        Dim Music As String = Path.Combine(NewTempDir(), "music.wav")
        MakeWav(Music, Seconds, 440, 8000, 8000)
        Project.MusicFile = Music
        Return Music
    End Function

    ''' <summary>
    ''' Records from an input that is 12000 on the left and silent on the right, for the given time,
    ''' then returns the newest take. The collection is 1-based, so the newest take is at index
    ''' Count.
    ''' </summary>
    Private Function RecordTake(ByVal StartTime As Double, ByVal Milliseconds As Integer) As VoiceFileClass
        Dim Input As String = Path.Combine(NewTempDir(), "input.wav")
        MakeWav(Input, 5, 1000, 12000, 0)
        Environment.SetEnvironmentVariable("BASS_STUB_INPUT_WAV", Input)
        Assert.True(Project.RecordStart(StartTime))
        Wait(Milliseconds)
        Project.RecordStop()
        Environment.SetEnvironmentVariable("BASS_STUB_INPUT_WAV", Nothing)
        Dim Takes As Collection = Project.VoiceFileList.GetFileCollection
        Return Takes(Takes.Count)
    End Function

    <Fact>
    Public Sub RecordedTakeLandsAtItsStartTimeWithTheInputsAudio()
        NewSongProject(3)
        Dim Take As VoiceFileClass = RecordTake(1.0, 1500)
        Assert.Equal(1, Project.VoiceFileList.GetFileCollection.Count)
        ' The first take is stored as 0.wma in the work folder. Slashes are made uniform so the
        ' paths compare alike.
        Assert.Equal(Path.Combine(Project.WorkPath, "0.wma").Replace("/", "\"), Take.Filename.Replace("/", "\"))
        Assert.Equal(1.0, Take.StartTime)
        ' A recording of 1500 ms gives a length between 1.0 and 2.5 seconds.
        Assert.InRange(Take.Length, 1.0, 2.5)
        ' The input has sound on the left only, so the take is treated as mono from the left.
        Assert.True(Take.TreatAsMono)
        Assert.Equal(0, Take.MonoChannel)
        Dim Peaks As Integer() = PeakLevels(Take.Filename, 0, 1)
        ' The left peak stays close to the input's 12000 after encoding.
        Assert.InRange(Peaks(0), 11000, 12100)
        Assert.Equal(0, Peaks(1))
        Assert.True(Project.NewRecordingAdded)
        ' A take shorter than one batch of the recorder keeps its audio.
        Assert.InRange(PeakLevels(RecordTake(2.0, 100).Filename, 0, 0.02)(0), 11000, 12100)
    End Sub

    <Fact>
    Public Sub RecorderClassKeepsTheAudioStillInTheDeviceAtStop()
        EnsureStarted()
        Dim Input As String = Path.Combine(NewTempDir(), "input.wav"), Output As String = Path.Combine(NewTempDir(), "take.wma")
        MakeWav(Input, 5, 1000, 12000, 0)
        Environment.SetEnvironmentVariable("BASS_STUB_INPUT_WAV", Input)
        ' Records to the output file at 44100 Hz in stereo. The meaning of the -1 is not tested
        ' here.
        Dim Recorder As New RecorderClass(Output, 44100, 2, -1)
        Assert.True(Recorder.InitRecording())
        Recorder.Start()
        Wait(100)
        Recorder.Stop()
        Environment.SetEnvironmentVariable("BASS_STUB_INPUT_WAV", Nothing)
        ' The audio recorded in the first 100 ms ends up in the file after Stop.
        Assert.InRange(PeakLevels(Output, 0, 0.02)(0), 11000, 12100)
    End Sub

    <Fact>
    Public Sub UndoRedoAndClearRecordedData()
        NewSongProject(2)
        RecordTake(0.5, 300)
        ' Each recorded take adds one undo step.
        Assert.Equal(1, Project.UndoCount)
        Project.Undo()
        Assert.Equal(0, Project.VoiceFileList.GetFileCollection.Count)
        Assert.Equal(1, Project.RedoCount)
        Project.Redo()
        Assert.Equal(1, Project.VoiceFileList.GetFileCollection.Count)
        ' Clearing takes away every take and the total length, and it can be undone like a take.
        Project.ClearRecordedData()
        Assert.Equal(0, Project.VoiceFileList.GetFileCollection.Count)
        Assert.Equal(0.0, Project.VoiceFileList.GetLength)
        Project.Undo()
        Assert.Equal(1, Project.VoiceFileList.GetFileCollection.Count)
        ' A take recorded after an undo stays when Redo is pressed.
        Project.Undo()
        RecordTake(1.0, 300)
        Project.Redo()
        Assert.Equal({1.0}, Project.VoiceFileList.GetFileCollection.Cast(Of VoiceFileClass).Select(Function(x) x.StartTime))
    End Sub

    <Fact>
    Public Sub SavedProjectMovesItsTakesAndLoadsBackWithMarksLevelsAndEffects()
        Dim Music As String = NewSongProject(3)
        Dim Take As VoiceFileClass = RecordTake(0.5, 300)
        Project.Marks(3) = 1.25
        Project.MusicLevel = 70
        Project.VoiceFX.Reverb.Enabled = True
        Project.StemLevel(1) = 0.5
        Dim ProjectFile As String = Path.Combine(NewTempDir(), "My Song" & ProjectsExtension)
        Assert.True(SaveProject(ProjectFile))
        ' On save, takes are moved into a folder named after the project file plus " - Audio",
        ' placed next to that file.
        Dim Moved As String = Path.Combine(Path.GetDirectoryName(ProjectFile), "My Song - Audio", Path.GetFileName(Take.Filename))
        Assert.True(File.Exists(Moved))
        ' The take no longer exists at its old path in the work folder.
        Assert.False(File.Exists(Take.Filename))

        ' A fresh project, so that every value checked below comes from the file that is loaded.
        CreateNewProject()
        Assert.True(LoadProject(ProjectFile))
        Assert.Equal(Music, Project.MusicFile)
        Dim Loaded As VoiceFileClass = Project.VoiceFileList.GetFileCollection(1)
        Assert.Equal(Moved.Replace("/", "\"), Loaded.Filename.Replace("/", "\"))
        Assert.True(File.Exists(Moved))
        Assert.Equal(0.5, Loaded.StartTime)
        Assert.Equal(1.25, Project.Marks(3))
        Assert.Equal(70, Project.MusicLevel)
        Assert.True(Project.VoiceFX.Reverb.Enabled)
        Assert.Equal(0.5, Project.StemLevel(1))
    End Sub

    <Fact>
    Public Sub ChangedDefaultProjectIsSavedAndComesBackWithTheSong()
        EnsureStarted()
        ' The song sits in the Music folder under the temporary root.
        Dim Music As String = Path.Combine(Root, "Music", "default song.wav")
        MakeWav(Music, 2, 440)
        ' With no current project, LoadCreateDefaultProject builds the song's default project.
        Project = Nothing
        Player.LoadCreateDefaultProject(Music)
        Assert.True(Project.AudioLibrarySettings.IsDefaultProject)
        Project.Marks(2) = 1.5
        ' Calls the player's private save step through reflection and expects True.
        Assert.True(Invoke(Player, "SaveProject_Continue"))
        ' The default project is saved in the default project folder under the song's name plus
        ' the project extension.
        Dim ProjectFile As String = Path.Combine(UTIL_GetAbsolutePath(My.Settings.DefaultProjectPath), "default song" & ProjectsExtension)
        Assert.True(File.Exists(ProjectFile))
        ' The library item for the song records the name of its project file.
        Assert.Equal("default song" & ProjectsExtension, CType(AudioLibrary.AudioFilesList(Music), AudioLibraryFileHolder).DefaultProjectName)

        ' Frees the project's player before the project is dropped, so the reload below starts
        ' from nothing.
        Project.Player.Free()
        Project = Nothing
        Player.LoadCreateDefaultProject(Music)
        Assert.Equal(ProjectFile.Replace("/", "\"), Project.ProjectFilename.Replace("/", "\"))
        ' The mark changed before the save comes back, so the saved file was the one loaded.
        Assert.Equal(1.5, Project.Marks(2))
    End Sub

    <Fact>
    Public Sub ExportedMixHasTheTakeAtItsStartTimeOverTheMusic()
        NewSongProject(2)
        Dim Take As String = Path.Combine(Project.WorkPath, "7.wma")
        MakeWav(Take, 0.5, 1000, 12000, 12000)
        ' The take, 0.5 s long at 12000 on both channels, is placed at 1.0 s and covers 1.0 to 1.5
        ' s.
        Project.Test_AddVoiceFile(Take, 1.0)
        Dim Mix As String = Path.Combine(NewTempDir(), "mix.wma")
        Assert.True(Project.ExportToWMA(Mix))
        Assert.InRange(UTIL_GetAudioFileLength(Mix), 2.0, 2.6)
        ' Before the take, only the music plays, near its 8000.
        Assert.InRange(PeakLevels(Mix, 0.1, 0.9)(0), 7500, 8100)
        ' While the take plays, the music and the take add up, to as much as 8000 + 12000 = 20000.
        Assert.InRange(PeakLevels(Mix, 1.1, 1.4)(0), 15000, 20100)
        ' After the take ends, the right channel falls back to the music's 8000.
        Assert.InRange(PeakLevels(Mix, 1.6, 1.9)(1), 7500, 8100)
    End Sub
End Class
