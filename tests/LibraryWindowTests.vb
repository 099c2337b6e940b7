Imports System.IO

''' <summary>
''' The library scan, the library window's filter and the options dialog's devices.
''' </summary>
Public Class LibraryWindowTests

    Public Sub New()
        UseTempSettings()
    End Sub

    ''' <summary>
    ''' Writes a one-second tone, then adds an artist and title tag with TagLib so the scan can read
    ''' them.
    ''' </summary>
    Private Sub MakeTaggedWav(ByVal FilePath As String, ByVal Artist As String, ByVal Title As String)
        MakeWav(FilePath, 1, 440)
        Using Tagged As TagLib.File = TagLib.File.Create(FilePath)
            Tagged.Tag.Performers = {Artist}
            Tagged.Tag.Title = Title
            Tagged.Save()
        End Using
    End Sub

    <Fact>
    Public Sub ScanAddsNewFilesWithTagsDropsMissingOnesAndTakesDroppedFiles()
        Dim Folder As String = NewTempDir()
        Directory.CreateDirectory(Path.Combine(Folder, "sub"))
        MakeTaggedWav(Path.Combine(Folder, "a.wav"), "Ann", "Alpha")
        MakeWav(Path.Combine(Folder, "sub", "b.wav"), 1, 440)
        Dim Library As New AudioLibraryClass
        ' Scan folders are given as a "|"-separated string, as in the settings file.
        Library.SetScanDirs("|" & Folder)
        ' An entry whose file does not exist, which the scan has to remove.
        Library.AddFileToList(New AudioLibraryFileHolder(Path.Combine(Folder, "gone.wav"), "X", "Gone"))
        ' Scans the folder and its subfolders. The count of 2 is a.wav plus sub\b.wav; gone.wav
        ' has been dropped.
        Library.ScanNewFiles(Nothing)
        Assert.Equal(2, Library.AudioFilesList.Count)
        Dim Item As AudioLibraryFileHolder = Library.AudioFilesList(Path.Combine(Folder, "a.wav"))
        Assert.Equal({"Ann", "Alpha"}, {Item.Artist, Item.Title})
        ' Length is compared to one decimal place, since the tone lasts one second.
        Assert.Equal(1.0, Item.Length, 1)
        Assert.False(Library.AudioFilesList.Contains(Path.Combine(Folder, "gone.wav")))

        ' Dropped files and folders outside the scan folders are added too; a dropped folder joins
        ' the scan folders.
        Dim Outside As String = NewTempDir(), OtherFolder As String = NewTempDir()
        MakeWav(Path.Combine(Outside, "c.wav"), 1, 440)
        MakeWav(Path.Combine(OtherFolder, "d.wav"), 1, 440)
        ' A file and a folder outside the scan folders, plus a path that does not exist. The count
        ' goes from 2 to 4 (c.wav and d.wav), so the missing path is ignored.
        Library.AddFilesToLibrary(New List(Of String) From {Path.Combine(Outside, "c.wav"), OtherFolder, Path.Combine(Outside, "missing.wav")})
        Assert.Equal(4, Library.AudioFilesList.Count)
        Assert.Contains(OtherFolder, Library.ScanDirs)
    End Sub

    <Fact>
    Public Sub SongsLoadedDuringAScanJoinTheLibraryOnce()
        ' The player offers each song it loads; during a scan the offer waits for the scan's end.
        ' A song loaded twice, or one the scan finds itself, is added once.
        Dim Folder As String = NewTempDir()
        MakeWav(Path.Combine(Folder, "a.wav"), 1, 440)
        Dim Library As New AudioLibraryClass
        Library.SetScanDirs("|" & Folder)
        ' The handler adds songs while the scan is running, as the player does when it loads a
        ' song.
        AddHandler Library.StartNewFilesScan,
            Sub(Count As Integer)
                ' One song is added twice, and the third is a file the scan finds on its own.
                For Each Song As String In {"/elsewhere/song.wav", "/elsewhere/song.wav", Path.Combine(Folder, "a.wav")}
                    Library.AddFileToList(New AudioLibraryFileHolder(Song, "X", "Song"))
                Next
            End Sub
        Library.ScanNewFiles(Nothing)
        ' Two items: the outside song once and a.wav once, with no duplicates.
        Assert.Equal(2, Library.AudioFilesList.Count)
    End Sub

    <Fact>
    Public Sub FilterShowsTheItemsHavingEveryWord()
        ' The library window belongs to the running program, so the program must have started.
        EnsureStarted()
        Dim Beatles As New AudioLibraryFileHolder("/filter/1.mp3", "The Beatles", "Come Together") With {.Year = "1969"}
        Dim Others As New AudioLibraryFileHolder("/filter/2.mp3", "The Beatles", "Help!") With {.Year = "1965"}
        AudioLibrary.AddFileToList(Beatles)
        AudioLibrary.AddFileToList(Others)
        Dim Library As Collection = AudioLibrary.AudioFilesList
        Try
            ' Both words have to match. "beat" matches both Beatles items, but "1969" matches only
            ' the first, whose year is 1965 on the other item.
            frmAudioLibraryOBJ.TextBox1.Text = "beat 1969"
            ' Waits up to two seconds, in 20 ms steps, for the filter timer to switch off. A
            ' disabled timer marks the end of the filter pass.
            For i As Integer = 1 To 100
                Wait(20)
                If Not frmAudioLibraryOBJ.FilterFilesTimer.Enabled Then Exit For
            Next
            Dim Shown = frmAudioLibraryOBJ.ListView1.Items.Cast(Of ListViewItem).Select(Function(x) x.Tag).ToList
            Assert.Equal({Beatles}, Shown)

            ' Typing on while a pass over a big library runs shows what the new words find.
            AudioLibrary.AudioFilesList = New Collection
            For i As Integer = 1 To 100000
                AudioLibrary.AudioFilesList.Add(New AudioLibraryFileHolder("/filter/many/" & i & ".mp3", "Other", "Song"))
            Next
            AudioLibrary.AudioFilesList.Add(Beatles)
            frmAudioLibraryOBJ.TextBox1.Text = "zzz"
            ' The text changes again 20 ms later, while the "zzz" pass may still be running.
            Threading.Thread.Sleep(20)
            frmAudioLibraryOBJ.TextBox1.Text = "beat 1969"
            ' With the larger list, the wait is allowed to grow to four seconds.
            For i As Integer = 1 To 200
                Wait(20)
                If Not frmAudioLibraryOBJ.FilterFilesTimer.Enabled Then Exit For
            Next
            Assert.Equal({Beatles}, frmAudioLibraryOBJ.ListView1.Items.Cast(Of ListViewItem).Select(Function(x) x.Tag))
        Finally
            ' Restores the program's own list and removes the two test items, so that later tests
            ' see the library as it was.
            AudioLibrary.AudioFilesList = Library
            AudioLibrary.AudioFilesList.Remove(Beatles.FilePath)
            AudioLibrary.AudioFilesList.Remove(Others.FilePath)
            frmAudioLibraryOBJ.TextBox1.Text = ""
            ' Gives the filter time to run with the cleared text before the next test uses the
            ' window.
            Wait(300)
        End Try
    End Sub

    <Fact>
    Public Sub OptionsListBothDevicesAndOKKeepsTheChosenOnes()
        EnsureStarted()
        Dim Options As New frmConfig
        Options.Show()
        ' Each list shows the single device the audio layer reports.
        Assert.Equal({"Stand-in output"}, Options.ListBox3.Items.Cast(Of String))
        Assert.Equal({"Stand-in input"}, Options.ListBox2.Items.Cast(Of String))
        Options.ListBox2.SelectedIndex = 0
        ' The input test measures a clipped input, whose left samples are all -32768.
        Dim Input As String = Path.Combine(NewTempDir(), "clipped.wav")
        ' A silent file, one second at 1000 Hz.
        MakeWav(Input, 1, 1000, 0, 0)
        Dim Bytes As Byte() = File.ReadAllBytes(Input)
        ' The data starts at byte 44 and each frame takes four bytes. Byte 45 is the high byte of
        ' the left sample, so setting it to &H80 with a zero low byte makes every left sample
        ' 0x8000, which is -32768.
        For i As Integer = 45 To Bytes.Length - 1 Step 4 : Bytes(i) = &H80 : Next
        File.WriteAllBytes(Input, Bytes)
        ' The recording device reads its input from the file named in this variable.
        Environment.SetEnvironmentVariable("BASS_STUB_INPUT_WAV", Input)
        Options.BtnTestInput.PerformClick()
        Threading.Thread.Sleep(200)
        ' Calls the private timer handler through reflection, so the measurement runs without
        ' waiting for the timer.
        Invoke(Options, "RecTestTimer_Tick", Nothing, EventArgs.Empty)
        Environment.SetEnvironmentVariable("BASS_STUB_INPUT_WAV", Nothing)
        Options.ListBox3.SelectedIndex = 0
        ' OK stores the chosen devices in the settings and closes the form, which disposes it.
        Options.btn_OK.PerformClick()
        Assert.Equal("Stand-in output", App.AudioSettings.DeviceName)
        Assert.Equal("Stand-in input", App.AudioSettings.RecDeviceName)
        ' The stored input number is the index chosen in the list.
        Assert.Equal(0, App.AudioSettings.RecDeviceN)
        Assert.True(Options.IsDisposed)
    End Sub
End Class
