Imports System.IO

Public Class StartTests

    ''' <summary>
    ''' Points the settings to the temporary folder before the program's modules read them.
    ''' </summary>
    Public Sub New()
        UseTempSettings()
    End Sub

    <Fact>
    Public Sub StartCreatesFoldersLoadsSettingsAndPlaysTheFileGiven()
        EnsureStarted()
        ' The program creates these folders under the root at start.
        For Each wFolder In {"SongPresets", "SongPresets\DefaultAudio", "Presets", "SnapshotCache"}
            Assert.True(Directory.Exists(Path.Combine(Root, wFolder)), wFolder)
        Next
        ' The band gain of 5 comes from the settings file written by UseTempSettings.
        Assert.Equal(5, StartEQBand1)
        Assert.Equal(StartWav, StartMusicFile)
        ' The music is compared to two decimals with the start file's three seconds.
        Assert.Equal(3.0, StartMusicLength, 2)
        Assert.Equal(0.3, StartMark1, 2)
        Assert.True(StartPlaying)
        ' The stand-in output device pulls the music in real time.
        Assert.InRange(StartPlayTime, 0.3, 3.0)
    End Sub

    <Fact>
    Public Sub SnapshotComesFromTheSavedCacheUntilTheFileChanges()
        Dim wDir As String = NewTempDir()
        Dim Wav As String = Path.Combine(wDir, "song.wav")
        ' Tone on the left at 16384, right silent.
        MakeWav(Wav, 2, 440, 16384, 0)
        Dim Manager As New SnapshotManager
        Dim Snapshot As WaveSnapshot = Manager.LoadSnapshot(Wav)
        ' The envelope spans the file's two seconds and follows its level on the left only.
        Assert.Equal(2.0, Snapshot.TotalSamples / Snapshot.Channels * Snapshot.RatioMS / 1000, 1)
        ' Data holds left and right values in turn, so index 10 is left and index 11 is right.
        Assert.Equal(128, Snapshot.Data(10))
        Assert.Equal(0, Snapshot.Data(11))
        ' The value is changed so that a snapshot read from the cache can be told apart from one
        ' built again.
        Snapshot.Data(10) = 7
        Assert.True(Manager.SaveCache(Path.Combine(wDir, "cache.xml")))

        Dim NextRun As New SnapshotManager
        Assert.True(NextRun.LoadCache(Path.Combine(wDir, "cache.xml")))
        Assert.Equal(7, NextRun.LoadSnapshot(Wav).Data(10))

        MakeWav(Wav, 1, 440, 16384, 0)
        ' The file has been rewritten, so the snapshot is built again and the changed 7 no longer
        ' shows.
        Assert.Equal(128, NextRun.LoadSnapshot(Wav).Data(10))
    End Sub
End Class
