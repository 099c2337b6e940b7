''' <summary>
''' frmPlayer's controls, each raised as Windows Forms raises it, reaching the project and the
''' player through the handlers the program joins to them.
''' </summary>
Public Class FormHandlerTests

    ''' <summary>
    ''' xUnit builds a new instance for every Fact, so UseTempSettings runs before each test here.
    ''' </summary>
    Public Sub New()
        UseTempSettings()
    End Sub

    Private Shared Sub Raise(ByVal Target As Object, ByVal Method As String, ByVal Args As EventArgs)
        ' This calls the control's own protected On… method, the path Windows Forms takes, so
        ' every handler joined to the event runs.
        Target.GetType.GetMethod(Method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Target, {Args})
    End Sub

    Private Shared Sub ScrollTo(ByVal Bar As Object, ByVal Value As Integer)
        ' Setting Value raises no Scroll, and the handlers listen to Scroll. A TrackBar's OnScroll
        ' takes plain EventArgs; a ScrollBar's takes ScrollEventArgs.
        Bar.Value = Value
        If TypeOf Bar Is TrackBar Then Raise(Bar, "OnScroll", EventArgs.Empty) Else Raise(Bar, "OnScroll", New ScrollEventArgs(ScrollEventType.ThumbPosition, Value))
    End Sub

    ''' <summary>
    ''' A new, stopped project on a song of the given length, the same on both sides.
    ''' </summary>
    Private Shared Sub NewSong(ByVal Seconds As Double)
        EnsureStarted()
        ' Stops what an earlier test left playing or recording before the project is replaced on
        ' the shared Player form.
        Invoke(Player, "StopPlaybackOrRecording")
        CreateNewProject()
        ' Seconds of 0 leave the new project with no music file.
        If Seconds > 0 Then
            Dim Music As String = IO.Path.Combine(NewTempDir(), "song.wav")
            MakeWav(Music, Seconds, 440)
            Project.MusicFile = Music
        End If
    End Sub

    <Fact>
    Public Sub SettingsMenuOpensTheSettingsAsTheOptionsButtonDoes()
        NewSong(0)
        ' PerformClick returns while frmConfig is open, so it is shown modeless. Single also
        ' checks that exactly one is open, and closing it keeps later tests from counting it.
        Player.SettingsToolStripMenuItem.PerformClick()
        Dim Config As Form = Application.OpenForms.OfType(Of frmConfig).Single
        Config.Close()
    End Sub

    <Fact>
    Public Sub NewProjectStartsEmptyAndSaveWritesToTheProjectFile()
        NewSong(2)
        Dim OldProject As ProjectClass = Project
        ' The new-project button replaces Project, and Player.ProjectEvents follows it to the new
        ' instance.
        Player.ToolStripButton1.PerformClick()
        Assert.NotSame(OldProject, Project)
        Assert.Same(Project, Player.ProjectEvents)
        Assert.Equal("", Project.MusicFile)
        Assert.False(Project.FileChanged)

        Project.ProjectFilename = IO.Path.Combine(NewTempDir(), "Saved" & ProjectsExtension)
        ' A mark is changed first. PerformButtonClick clicks the split button's main part, not its
        ' drop-down, which writes the file and clears FileChanged.
        Project.Marks(2) = 1.5
        Player.ToolStripSplitButton1.PerformButtonClick()
        Assert.True(IO.File.Exists(Project.ProjectFilename))
        Assert.False(Project.FileChanged)
    End Sub

    <Fact>
    Public Sub TakesShowOnTheMapAndClearUndoRedoFollowThem()
        NewSong(2)
        Dim Take As String = IO.Path.Combine(NewTempDir(), "take.wav")
        MakeWav(Take, 1, 1000)
        ' A take past the music's end makes the song, and the seek bar, longer.
        Project.Test_AddVoiceFile(Take, 3)
        Assert.Equal(14, Player.HScrollBar1.Maximum)
        With Player.PictureBoxRecMap
            Using Map As New Drawing.Bitmap(.Width, .Height), g As Drawing.Graphics = Drawing.Graphics.FromImage(Map)
                Raise(Player.PictureBoxRecMap, "OnPaint", New PaintEventArgs(g, .ClientRectangle))
                ' The map spans 4 s. Seven eighths of its width is 3.5 s, inside the take, painted
                ' red; half its width is 2 s, where there is none.
                Assert.Equal(Drawing.Color.Red.ToArgb, Map.GetPixel(.Width * 7 \ 8, .Height \ 2).ToArgb)
                Assert.NotEqual(Drawing.Color.Red.ToArgb, Map.GetPixel(.Width \ 2, .Height \ 2).ToArgb)
            End Using
        End With

        ' ToolStripButton6 undoes the clear and ToolStripButton7 redoes it. Each is enabled only
        ' when its step has something to act on, as the asserts check.
        Assert.False(Player.ToolStripButton6.Enabled)
        Player.ClearRecordedDataToolStripMenuItem.PerformClick()
        Assert.Empty(Project.VoiceFileList.GetFileCollection)
        Assert.Equal(12, Player.HScrollBar1.Maximum)
        Assert.True(Player.ToolStripButton6.Enabled)

        Player.ToolStripButton6.PerformClick()
        Assert.Equal(1, Project.VoiceFileList.GetFileCollection.Count)
        Assert.Equal(14, Player.HScrollBar1.Maximum)
        Assert.False(Player.ToolStripButton6.Enabled)
        Assert.True(Player.ToolStripButton7.Enabled)

        Player.ToolStripButton7.PerformClick()
        Assert.Empty(Project.VoiceFileList.GetFileCollection)
        Assert.True(Player.ToolStripButton6.Enabled)
        Assert.False(Player.ToolStripButton7.Enabled)
    End Sub

    <Fact>
    Public Sub LoadPresetBringsBackTheVoiceEffects()
        NewSong(0)
        Dim PresetFile As String = IO.Path.Combine(UTIL_GetAbsolutePath(My.Settings.GlobalPresetsPath), "Handler test.xml")
        Dim Preset As New FXCollectionClass
        Preset.Reverb.Enabled = True
        Assert.True(Preset.SaveSettingsToFile(PresetFile))
        ' The list is rebuilt so the new file appears; the combo names presets without ".xml".
        Invoke(Player, "Update_GlobalPresetsList")
        Player.ComboGlobalPresets.SelectedItem = "Handler test"

        ' Reverb is unchecked and FileChanged cleared, so only ToolStripButton4's load can set
        ' both.
        Player.ChkReverb.Checked = False
        Project.FileChanged = False
        Player.ToolStripButton4.PerformClick()
        Assert.True(Project.VoiceFX.Reverb.Enabled)
        Assert.True(Player.ChkReverb.Checked)
        Assert.True(Project.FileChanged)

        Player.ChkReverb.Checked = False
        ' The preset is deleted and the list rebuilt, so no "Handler test" entry is left behind.
        IO.File.Delete(PresetFile)
        Invoke(Player, "Update_GlobalPresetsList")
    End Sub

    <Fact>
    Public Sub VoiceEffectControlsSetTheProjectsEffects()
        NewSong(0)
        Dim VoiceEQDir As String = UTIL_GetAbsolutePath(My.Settings.FXEqPresetsPathVoice)
        IO.Directory.CreateDirectory(VoiceEQDir)
        IO.File.WriteAllText(IO.Path.Combine(VoiceEQDir, "Bright.xml"), "<EQ><Bands/></EQ>")
        ' LoadPresets fills ComboEQPreset from the voice EQ folder; these entries keep their
        ' ".xml".
        Invoke(Player, "LoadPresets")
        With Player
            .ChkReverb.Checked = True : .ChkDelay.Checked = True : .ChkEQ.Checked = True : .ChkBassReduction.Checked = True
            ' Each scroll value is taken as is: 2000 as the reverb time, 9 as the EQ level, -10 as
            ' the bass gain.
            ScrollTo(.HScrReverbSize, 2000)
            ScrollTo(.HScrEQIntensity, 9)
            ScrollTo(.HScrBassIntensity, -10)
            .ComboEQPreset.SelectedItem = "Bright.xml"
        End With
        With Project.VoiceFX
            Assert.Equal({True, True, True, True}, {.Reverb.Enabled, .Delay.Enabled, .EQ.Enabled, .BassReduction.Enabled})
            Assert.Equal({2000.0F, 9, -10}, {.Reverb.sfReverbTime, .EQ.sLevel, .BassReduction.sfGain})
            Assert.Equal("Bright.xml", .EQ.sPresetName)
        End With
        Assert.True(Project.FileChanged)
        With Player
            ' The boxes belong to the shared form, so they are unchecked again, and the effects
            ' must follow.
            .ChkReverb.Checked = False : .ChkDelay.Checked = False : .ChkEQ.Checked = False : .ChkBassReduction.Checked = False
        End With
        Assert.False(Project.VoiceFX.Reverb.Enabled Or Project.VoiceFX.Delay.Enabled Or Project.VoiceFX.EQ.Enabled Or Project.VoiceFX.BassReduction.Enabled)
    End Sub

    <Fact>
    Public Sub VoiceRemovalAndSoloChangeThePlayingMusicAtOnce()
        NewSong(6)
        ' BtnPlay_Click gets Nothing as its one argument.
        Invoke(Player, "BtnPlay_Click", New Object() {Nothing})
        ' The meter has 600 ms to rise; the 440 Hz song reads 5000 or more.
        Wait(600)
        Assert.InRange(Player.VuMeterMusic.Value, 5000, 32767)

        ' The song is the same on both sides, so full voice removal cancels it.
        ScrollTo(Player.HScrVoiceRemoval, 100)
        ' The scroll value 100 becomes sFactor 100.
        Assert.Equal(100.0F, Project.MusicFX.VoiceReduction.sFactor)
        Wait(700)
        Assert.InRange(Player.VuMeterMusic.Value, 0, 100)
        ScrollTo(Player.HScrVoiceRemoval, 0)

        ' CheckBox6 is "Solo voice", CheckBox7 "Solo music"; one unchecks the other.
        Player.CheckBox6.Checked = True
        ' Solo voice sets music to 0 and voice to 100, and the music meter falls. Solo music
        ' reverses both. Clearing it sets both back to 100.
        Assert.Equal({0, 100}, {Project.Player.LevelMusic, Project.Player.LevelVoice})
        Wait(700)
        Assert.InRange(Player.VuMeterMusic.Value, 0, 100)
        Player.CheckBox7.Checked = True
        Assert.False(Player.CheckBox6.Checked)
        Assert.Equal({100, 0}, {Project.Player.LevelMusic, Project.Player.LevelVoice})
        Wait(700)
        Assert.InRange(Player.VuMeterMusic.Value, 5000, 32767)
        Player.CheckBox7.Checked = False
        Assert.Equal({100, 100}, {Project.Player.LevelMusic, Project.Player.LevelVoice})
        Invoke(Player, "StopPlaybackOrRecording")
    End Sub

    <Fact>
    Public Sub MusicEQPresetPutsItsGainsOnTheSliders()
        ' A song that has not played yet has no EQ bands; the sliders take the gains all the same.
        NewSong(2)
        ' The EQ folder and the slider values are kept so they can be put back at the end.
        Dim OldPath As String = My.Settings.JamAppMusicEQPath
        Dim OldGains As Integer() = {Player.trkEQ1.Value, Player.trkEQ2.Value, Player.trkEQ3.Value, Player.trkEQ4.Value, Player.trkEQ5.Value, Player.TrkGain.Value}
        My.Settings.JamAppMusicEQPath = NewTempDir()
        ' Five band gains, 6, 3, -2, 4, 7, then -3 for TrkGain.
        Assert.True(New EQCollectionClass().SavePreset(IO.Path.Combine(My.Settings.JamAppMusicEQPath, "Handler rock.xml"), 6, 3, -2, 4, 7, -3))
        Invoke(Player, "LoadPresets")
        With Player
            .ComboMusicEQ.SelectedItem = "Handler rock"
            Assert.Equal({6, 3, -2, 4, 7, -3}, { .trkEQ1.Value, .trkEQ2.Value, .trkEQ3.Value, .trkEQ4.Value, .trkEQ5.Value, .TrkGain.Value})
            ' Play builds the bands and puts the sliders on them, where they are heard.
            Invoke(Player, "BtnPlay_Click", Player)
            ' Once play has built the bands, EQ(0) is 6, EQ(4) is 7, and the music gain is -3 dB.
            Assert.Equal({6.0F, 7.0F, -3.0F}, {Project.MusicFX.EQ(0), Project.MusicFX.EQ(4), CSng(Project.Player.MusicGain_dB)})
            Wait(700)
            Assert.InRange(.VuMeterMusic.Value, 6500, 7500)
            .trkEQ1.Value = OldGains(0) : .trkEQ2.Value = OldGains(1) : .trkEQ3.Value = OldGains(2)
            .trkEQ4.Value = OldGains(3) : .trkEQ5.Value = OldGains(4) : .TrkGain.Value = OldGains(5)
            Invoke(Player, "StopPlaybackOrRecording")
        End With
        My.Settings.JamAppMusicEQPath = OldPath
    End Sub

    <Fact>
    Public Sub VoiceGainLevelsAndMainVolumeReachThePlayer()
        NewSong(2)
        Player.RadioButton3.Checked = True
        ' RadioButton3 gives +6 dB voice gain, and RadioButton5 gives 0 dB.
        Assert.Equal({6.0, 6}, {Project.VoiceGainDB, Project.Player.VoiceGain_dB})
        Player.RadioButton5.Checked = True
        Assert.Equal({0.0, 0}, {Project.VoiceGainDB, Project.Player.VoiceGain_dB})

        Project.FileChanged = False
        ' These bars run inverted: a value of 30 is a level of 70, and 45 is 55.
        ScrollTo(Player.VScrMusicLevel, 30)
        ScrollTo(Player.VScrVoiceLevel, 45)
        Assert.Equal({70, 55}, {Project.MusicLevel, Project.VoiceLevel})
        Assert.Equal({70, 55}, {Project.Player.LevelMusic, Project.Player.LevelVoice})
        Assert.True(Project.FileChanged)

        ' The volume slider sets both MainVolume and the project's MainLevel. It ends back at 100.
        ScrollTo(Player.TrkBarVolume, 40)
        Assert.Equal({40, 40}, {MainVolume, Project.MainLevel})
        ScrollTo(Player.TrkBarVolume, 100)
        Assert.Equal(100, MainVolume)
    End Sub

    <Fact>
    Public Sub BalanceSliderAndResetWorkWithOrWithoutAProject()
        NewSong(2)
        ' The balance bar's 50 becomes 0.5.
        ScrollTo(Player.hscrollBalance, 50)
        Assert.Equal(0.5, Project.Balance)
        ' With no project, as the handlers that check for one allow.
        Dim Current As ProjectClass = Project
        ' With Project Nothing, the scroll and reset handlers must not throw, and reset still
        ' shows "Center". Finally puts the project back even when a check fails.
        Project = Nothing
        Try
            ScrollTo(Player.hscrollBalance, 30)
            Raise(Player.btnResetBalance, "OnClick", EventArgs.Empty)
            Assert.Equal("Center", Player.Label31.Text)
        Finally
            Project = Current
        End Try
    End Sub

    <Fact>
    Public Sub DoubleClickOnAMissingSongLeavesAnEmptyProject()
        NewSong(2)
        Dim Gone As New ctrlPlaylist.MusicFileItem(New AudioLibraryFileHolder(IO.Path.Combine(NewTempDir(), "gone.wav"), "A", "Gone"))
        ' "File not found" is answered as a user would.
        Dim Closer As New Timer With {.Interval = 300}
        AddHandler Closer.Tick, Sub() Application.OpenForms.OfType(Of Form).Where(Function(f) f.Modal).ToList.ForEach(Sub(f) f.Close())
        Closer.Start()
        Invoke(Player, "CtrlPlaylist1_ItemDoubleClicked", Gone)
        Closer.Stop()
        ' After "File not found", a project is still there, with no music file.
        Assert.NotNull(Project)
        Assert.Equal("", Project.MusicFile)
        Invoke(Player, "StopPlaybackOrRecording")
    End Sub

    <Fact>
    Public Sub StartUpFormStopsAndEffectsWorkBeforeAnyPlayerAndPushesArePaced()
        EnsureStarted()
        Using Form As New StartUpForm
            ' Its stop buttons and effect boxes, before the buttons that make the players.
            For Each Handler In {"Button3_Click", "Button6_Click", "Button8_Click"}
                ' The stop buttons and effect boxes run while no player exists yet, and must not
                ' throw.
                Invoke(Form, Handler, Form, EventArgs.Empty)
            Next
            For Each Box In {Form.CheckBox1, Form.CheckBox2, Form.CheckBox3, Form.CheckBox4, Form.CheckBox5}
                Box.Checked = True
            Next
            ' Button14's takes end at 11 s (missing files push silence): about 20 pushes of 100000
            ' bytes, 0.1 s apart.
            Dim Watch As Stopwatch = Stopwatch.StartNew
            Invoke(Form, "Button14_Click", Form, EventArgs.Empty)
            Assert.InRange(Watch.Elapsed.TotalSeconds, 1.5, 4.0)
        End Using
    End Sub

    <Fact>
    Public Sub MicrophoneControlsAndTheMixerFollowEachOther()
        EnsureStarted()
        ' LockChanges is private. UnlockChanges clears it so the control changes reach PbMicX1;
        ' the last line sets it back to True.
        Dim Locked = GetType(pbMicX).GetField("LockChanges", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Player.PbMicX1.UnlockChanges()
        ScrollTo(Player.HScrMicLevel, 30000)
        Assert.Equal(30000, Player.PbMicX1.MicVolume)
        Player.ChkMicMute.Checked = True
        Assert.Equal(pbMicX.pb_MUTE_STATE.On_Renamed, Player.PbMicX1.MicMute)

        ' A change made on the mixer's side is shown on the controls.
        Player.PbMicX1.MicVolume = 1000
        Player.PbMicX1.MicMute = pbMicX.pb_MUTE_STATE.Off
        Assert.Equal(1000, Player.HScrMicLevel.Value)
        Assert.False(Player.ChkMicMute.Checked)
        Locked.SetValue(Player.PbMicX1, True)
    End Sub

    <Fact>
    Public Sub WaveformClickSeeksAndResetMarksMovesTheProjectsMarks()
        NewSong(4)
        With Player.WaveformViewer1
            ' Half the width of a 4 s song is 2 s, so the seek bar moves to 2.
            Raise(Player.WaveformViewer1, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, .ClientSize.Width \ 2, 60, 0))
            Assert.Equal(2, Player.HScrollBar1.Value)

            Project.Marks(3) = 0.1
            ' The reset spreads the marks evenly at 0.4 s apart, so Marks(3), set to 0.1, is back
            ' at 1.2. The checks compare to one decimal place.
            Raise(.mnuResetMarks, "OnClick", EventArgs.Empty)
            For i As Integer = 0 To ProjectClass.MaxMarks
                Assert.Equal(i * 0.4, Project.Marks(i), 1)
            Next
        End With
    End Sub

    <Fact>
    Public Sub PlaylistMouseOnAnEmptiedOrShrunkListRaisesNothing()
        Dim Playlist As New ctrlPlaylist
        ' Any double-click that reaches a row fails the test.
        AddHandler Playlist.ItemDoubleClicked, Sub(Item) Assert.Fail("A double-click on no row plays " & Item.Title)
        Playlist.AddFilesToEndOfList(New List(Of AudioLibraryFileHolder) From {New AudioLibraryFileHolder("a.wav", "A", "One")})
        Using Map As New Drawing.Bitmap(Playlist.Width, Playlist.Height), g As Drawing.Graphics = Drawing.Graphics.FromImage(Map)
            ' The list is painted once before the mouse events, as the form would.
            Raise(Playlist, "OnPaint", New PaintEventArgs(g, Playlist.ClientRectangle))
        End Using
        ' A click on the only row, Delete, then a double-click: the row pressed is gone.
        Raise(Playlist, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
        Raise(Playlist, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
        Raise(Playlist, "OnKeyUp", New KeyEventArgs(Keys.Delete))
        Raise(Playlist, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0))

        ' A left-drag over the emptied list moves nothing.
        Playlist.AddFilesToEndOfList(New List(Of AudioLibraryFileHolder) From {New AudioLibraryFileHolder("a.wav", "A", "One")})
        Raise(Playlist, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
        Raise(Playlist, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
        ' The list is emptied between the press on the row and the drag. Moving down 40 and then
        ' 80 px must move nothing, and the count stays 0.
        Playlist.ClearPlaylist()
        Raise(Playlist, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
        Raise(Playlist, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 5, 40, 0))
        Raise(Playlist, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 5, 80, 0))
        Assert.Equal(0, Playlist.TotalItems)
    End Sub
End Class
