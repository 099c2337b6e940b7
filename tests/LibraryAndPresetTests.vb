Imports System.IO

''' <summary>
''' The library file, playlists, EQ presets and effect settings as the program saves and loads
''' them.
''' </summary>
Public Class LibraryAndPresetTests

    ''' <summary>
    ''' Saves a two-item library to disk, loads it into a fresh instance and checks that every text
    ''' field and the length survive the round trip.
    ''' </summary>
    <Fact>
    Public Sub SavedLibraryLoadsBackWithItsFields()
        Dim wDir As String = NewTempDir()
        Dim Library As New AudioLibraryClass
        ' The holder takes its path, artist and title in this order; the remaining fields are set
        ' after it is built.
        Dim Item As New AudioLibraryFileHolder(Path.Combine(wDir, "a.mp3"), "The Band", "Song")
        With Item
            .Album = "Album" : .Year = "1999" : .Comment = "c" : .Composer = "Comp" : .Copyright = "(c)"
            .DefaultProjectName = "Song.jamapp project" : .Length = 123.5
        End With
        Library.AddFileToList(Item)
        Library.AddFileToList(New AudioLibraryFileHolder(Path.Combine(wDir, "b.mp3"), "Other", "Tune"))
        ' False keeps the items in the file. The True call further down saves with the list
        ' cleared.
        Library.SaveToFile(Path.Combine(wDir, "library.dat"), False)

        Dim Loaded As New AudioLibraryClass
        Assert.True(Loaded.LoadFromFile(Path.Combine(wDir, "library.dat")))
        Assert.Equal(2, Loaded.AudioFilesList.Count)
        ' The loaded collection is keyed by file path, so the item is looked up by the path it was
        ' saved under.
        Dim Back As AudioLibraryFileHolder = Loaded.AudioFilesList(Item.FilePath)
        Assert.Equal({"The Band", "Song", "Album", "1999", "c", "Comp", "(c)", "Song.jamapp project"},
                     {Back.Artist, Back.Title, Back.Album, Back.Year, Back.Comment, Back.Composer, Back.Copyright, Back.DefaultProjectName})
        Assert.Equal(123.5, Back.Length)

        ' Saved with ClearList the library comes back empty.
        Library.SaveToFile(Path.Combine(wDir, "library.dat"), True)
        Dim Cleared As New AudioLibraryClass
        Assert.True(Cleared.LoadFromFile(Path.Combine(wDir, "library.dat")))
        Assert.Equal(0, Cleared.AudioFilesList.Count)
    End Sub

    ''' <summary>
    ''' Parsing of the "|"-separated scan folder setting.
    ''' </summary>
    <Fact>
    Public Sub ScanDirsDropASubfolderOfAListedFolder()
        Dim Library As New AudioLibraryClass
        ' The leading "|" gives an empty first entry, and no empty folder shows up in the result.
        ' C:\Music\Rock is dropped because it lies under C:\Music. C:\Music2 stays, since sharing
        ' the text prefix "C:\Music" does not make it a subfolder.
        Library.SetScanDirs("|C:\Music\Rock|C:\Music|D:\Songs|C:\Music2")
        ' Sorted with an ordinal comparer, so the check does not depend on the order the class
        ' stores the folders in.
        Assert.Equal({"C:\Music", "C:\Music2", "D:\Songs"}, Library.ScanDirs.OrderBy(Function(d) d, StringComparer.Ordinal))
    End Sub

    <Fact>
    Public Sub PlsPlaylistSavesAsM3UAndLoadsBack()
        Dim wDir As String = NewTempDir()
        MakeWav(Path.Combine(wDir, "one.wav"), 0.5, 440)
        MakeWav(Path.Combine(wDir, "two.wav"), 0.5, 440)
        ' File2 names a file that does not exist and has no title or length. The other entries are
        ' relative to the playlist's folder.
        File.WriteAllLines(Path.Combine(wDir, "list.pls"), {"[playlist]", "File1=one.wav", "Title1=Singer - First", "Length1=12",
                                                            "File2=" & Path.Combine(wDir, "missing.wav"), "File3=two.wav", "Title3=Second", "Length3=7"})
        Dim Playlist As New ctrlPlaylist
        Assert.True(Playlist.LoadPlaylist(Path.Combine(wDir, "list.pls")))
        ' Only the two files that exist are loaded; the entry for missing.wav is skipped.
        Assert.Equal(2, Playlist.TotalItems)
        Assert.True(Playlist.SaveM3UList(Path.Combine(wDir, "first.m3u")))
        Dim Saved As String() = File.ReadAllLines(Path.Combine(wDir, "first.m3u"))
        ' Relative entries come back as full paths. A title without " - " is written with an empty
        ' artist, as " - Second".
        Assert.Equal({"#EXTM3U", "#EXTINF:12,Singer - First", Path.Combine(wDir, "one.wav"), "#EXTINF:7, - Second", Path.Combine(wDir, "two.wav")}, Saved)

        Dim Reloaded As New ctrlPlaylist
        Assert.True(Reloaded.LoadPlaylist(Path.Combine(wDir, "first.m3u")))
        Reloaded.SaveM3UList(Path.Combine(wDir, "second.m3u"))
        ' A second save of the reloaded list matches the first line for line, so the M3U format
        ' reads back without change.
        Assert.Equal(Saved, File.ReadAllLines(Path.Combine(wDir, "second.m3u")))

        ' Paths outside ASCII, and titles with a comma, are found again on load.
        MakeWav(Path.Combine(wDir, "Björk.wav"), 0.5, 440)
        Dim Wide As New ctrlPlaylist
        ' The non-ASCII file name and the comma in the title both go through the save and load
        ' below.
        Wide.AddFilesToEndOfList(New List(Of AudioLibraryFileHolder) From {New AudioLibraryFileHolder(Path.Combine(wDir, "Björk.wav"), "Björk", "Hello, Goodbye")})
        Assert.True(Wide.SaveM3UList(Path.Combine(wDir, "wide.m3u")))
        Dim WideBack As New ctrlPlaylist
        Assert.True(WideBack.LoadPlaylist(Path.Combine(wDir, "wide.m3u")))
        Assert.Equal(1, WideBack.TotalItems)
    End Sub

    <Fact>
    Public Sub MusicEQPresetIsSavedFoundByItsGainsAndByName()
        Dim wDir As String = NewTempDir()
        ' The collection reads its presets from the folder in this setting, so the setting is
        ' pointed at this test's folder.
        My.Settings.JamAppMusicEQPath = wDir
        Dim Collection As New EQCollectionClass
        Assert.True(Collection.SavePreset(Path.Combine(wDir, "Rock.xml"), 3, -2, 0, 4, 6, -1))
        ' A file that is not XML sits next to the good preset. LoadPresets still succeeds, and
        ' only Rock is counted.
        File.WriteAllText(Path.Combine(wDir, "Broken.xml"), "not xml")

        Assert.True(Collection.LoadPresets())
        Assert.Equal(1, Collection.Presets.Count)
        Assert.Equal("Rock", Collection.GetCurrentPresetName(3, -2, 0, 4, 6, -1))
        ' One gain differs from Rock's, so no preset name matches and the result is empty.
        Assert.Equal("", Collection.GetCurrentPresetName(3, -2, 0, 4, 6, 0))
        ' "rock" in lower case still finds "Rock", so name lookup ignores case.
        Assert.Equal(4.0, Collection.GetPreset("rock").Band4Gain)

        My.Settings.JamAppMusicEQPath = Path.Combine(wDir, "missing")
        ' A missing folder makes LoadPresets return False and empties the preset list loaded
        ' earlier.
        Assert.False(Collection.LoadPresets())
        Assert.Empty(Collection.Presets)
    End Sub

    <Fact>
    Public Sub EffectSettingsSaveToFileAndLoadBack()
        Dim wFile As String = Path.Combine(NewTempDir(), "preset.xml")
        Dim FX As New FXCollectionClass
        FX.Reverb.Enabled = True : FX.Reverb.sfReverbTime = 1500 : FX.Reverb.sfReverbMix = -6
        FX.Delay.sfLeftDelay = 250 : FX.Delay.sfWetDryMix = 30
        FX.EQ.Enabled = True : FX.EQ.sPresetName = "Warm.xml" : FX.EQ.sLevel = 9
        FX.BassReduction.sfGain = -9
        FX.VoiceReduction.sFactor = 40
        Assert.True(FX.SaveSettingsToFile(wFile))

        Dim Loaded As New FXCollectionClass
        Assert.True(Loaded.LoadSettingsFromFile(wFile))
        Assert.True(Loaded.Reverb.Enabled)
        Assert.False(Loaded.Delay.Enabled)
        ' The last two values, 100 and 12, are never set in this test, so they are the defaults
        ' that come back from the load.
        Assert.Equal({1500.0F, -6, 250, 30, 9, -9, 40, 100, 12},
                     {Loaded.Reverb.sfReverbTime, Loaded.Reverb.sfReverbMix, Loaded.Delay.sfLeftDelay, Loaded.Delay.sfWetDryMix,
                      Loaded.EQ.sLevel, Loaded.BassReduction.sfGain, Loaded.VoiceReduction.sFactor, Loaded.BassReduction.sfCenter, Loaded.BassReduction.sfBandwidth})
        Assert.Equal("Warm.xml", Loaded.EQ.sPresetName)
        ' The loaded file can be saved over at once.
        Assert.True(Loaded.SaveSettingsToFile(wFile))
    End Sub
End Class
