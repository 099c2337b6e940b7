' Runs the player window: it drives playback and recording of the current project, keeps the seek
' bar, time display and waveform cursor in step, and links the effect, mix, microphone and toolbar
' controls to the project. The seek bar is the one place a position is chosen: its value in
' seconds becomes a seek while playing, or CurTimePos while stopped. TimerPlayback reads the
' player's time back onto the bar under a lock counter, so those updates are not taken as seeks.
' IsPlaying, IsRecording and CurTimePos are the shared state that decides whether a change acts
' live or is only stored. Effect controls write into Project, call the live update only while
' playing, and set FileChanged.
Imports JamApp.ProjectClass
Imports AIStreamEngine

Partial Public Class frmPlayer
    Inherits System.Windows.Forms.Form

    '------------------- RESIZE/MINIMIZE/FORMSTYLE SECTION --------------------
    Private _resizing As Boolean

    ''' <summary>
    ''' Passes the resizing flag on to the playlist and the gradient frame; when resizing starts,
    ''' the form and all its children are repainted at once.
    ''' </summary>
    Public Sub SetResizing(ByVal newStatus As Boolean)
        _resizing = newStatus
        CtrlPlaylist1.Resizing = newStatus
        CtrlGradientFrame1.Resizing = newStatus
        If newStatus = False Then
            topleftRect_Path = Nothing 'force update of rounded corners
        Else
            Invalidate(True)
        End If
    End Sub
    Public Sub MakeTopMost()
        ' SWP_NOMOVE and SWP_NOSIZE make Windows ignore the zero position and size, so only the
        ' z-order changes.
        SetWindowPos(Handle, HWND_TOPMOST, 0, 0, 0, 0, SWP_NOMOVE Or SWP_NOSIZE)
    End Sub
    Public Sub MakeNormal()
        SetWindowPos(Handle, HWND_NOTOPMOST, 0, 0, 0, 0, SWP_NOMOVE Or SWP_NOSIZE)
    End Sub

    '------------------- COMMON SECTION --------------------
    Private Sub frmPlayer_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        ' Only file drops are taken, which matches DragEnter offering Copy only for that format.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim FileList() As String
            FileList = e.Data.GetData(DataFormats.FileDrop)
            CtrlPlaylist1.AddFilesToEndOfList(FileList, -1)
            ' A count of exactly one means the list was empty before the drop, so the dropped file
            ' is loaded at once instead of waiting in the queue.
            If CtrlPlaylist1.TotalItems = 1 Then CtrlPlaylist1.JumpToNextItem()
        End If
    End Sub

    Private Sub frmPlayer_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub frmPlayer_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Playback or recording is stopped first, and pending messages are let run, before the
        ' save prompt appears.
        If IsPlaying Or IsRecording Then
            StopPlaybackOrRecording()
            Application.DoEvents()
        End If

        ' A False answer means the user cancelled, so the close is cancelled and everything stays
        ' open.
        If SaveProject_Continue() Then
            On Error Resume Next
            If Project IsNot Nothing Then
                Project.Player.Stop()
                Project.Player.Free()
            End If
            UnloadApp()

            'kill everything
            ClosingApplicationFlag = True

            ' The scan timer is switched off before the library form closes, so no scan tick runs
            ' during its close.
            frmAudioLibraryOBJ.ScanFilesTimer.Enabled = False
            frmAudioLibraryOBJ.Close()
        Else
            e.Cancel = True
        End If
    End Sub

    Private Sub frmPlayer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblAppTitle.Text = "JamApp v1.2"

        ' The global is set before Main runs, so anything Main does through frmPlayerOBJ reaches
        ' this instance.
        frmPlayerOBJ = Me
        Main()

        ' With no stem model loaded, its error is shown and the EQ tab is opened in place of the
        ' stem tab.
        If (mlModel_stems Is Nothing) Then
            lblmlError.Text = mlModel_stemErrorMessage
            lblmlError.Visible = True
            Me.TabControl3.SelectedTab = TabEQ
        Else
            Me.TabControl3.SelectedTab = tabStem
        End If


        TimerWelcome.Enabled = True
    End Sub

    Public Sub Init()
        ' The mixer is named by the device number minus one, given as a string.
        PbMicX1.MixerName = CStr(App.AudioSettings.DeviceN - 1)
        UpdateMicLevel()

        ' On OS major version 5 or lower the mic control is unlocked; on later versions TabPage5
        ' is removed, and a failed removal is ignored.
        If Environment.OSVersion.Version.Major <= 5 Then
            PbMicX1.UnlockChanges()
        Else
            Try
                TabControl1.TabPages.Remove(TabPage5)
            Catch ex As Exception
            End Try
        End If

        TimeDisplay.Text = UTIL_GetTimeDisplay(0)
        Label20.Text = ""
        Label21.Text = ""

        LoadPresets()
        Update_GlobalPresetsList() 'populate preset list + change current preset to 0
    End Sub

    Private Sub ProjectEvents_MarkChanged(ByVal MarkNumber As Integer) Handles ProjectEvents.MarkChanged
        ' Copies one mark from the project to the viewer; WaveformViewer1_MarkMoved copies in the
        ' other direction.
        WaveformViewer1.Marks(MarkNumber) = Project.Marks(MarkNumber)
    End Sub

    Private Sub ProjectEvents_MusicFileChanged() Handles ProjectEvents.MusicFileChanged
        Dim tmpTagReader As TagReaderClass
        Dim TrackTitle As String
        Dim i As Integer

        ' An empty file name clears the title, waveform and length; the seek bar range is still
        ' reset below.
        If Project.MusicFile = "" Then
            Me.Text = " [No file loaded]"
            WaveformViewer1.Snapshot = Nothing
            lblLength.Text = "Length:"
        Else
            tmpTagReader = New TagReaderClass(Project.MusicFile)

            TrackTitle = tmpTagReader.Artist & " - " & tmpTagReader.Title
            ' With both tags blank the title would read " - ", so the file name is used instead.
            If Trim(tmpTagReader.Artist & tmpTagReader.Title) = "" Then TrackTitle = IO.Path.GetFileName(Project.MusicFile)

            Me.Text = TrackTitle

            lblLength.Text = "Length: " & UTIL_GetTimeDisplay(Project.MusicLength)
            WaveformViewer1.Snapshot = Project.Snapshot

            ' Marks are copied again because the viewer still holds those of the previous file.
            For i = 0 To WaveformViewer1.TotalMarks
                WaveformViewer1.Marks(i) = Project.Marks(i)
            Next
            WaveformViewer1.PlaybackCursorSEC = Project.Player.GetCurTime()
            ' -1 clears any loop, so a new file starts without one.
            WaveformViewer1.LoopMark = -1
        End If

        ' The range is the audio length plus LargeChange; for a 200 s song and a LargeChange of 10
        ' the Maximum is 210.
        HScrollBar1.Maximum = CInt(Project.GetAudioLength() + HScrollBar1.LargeChange)
        PictureBoxRecMap.Refresh()
    End Sub

    Private Sub BtnRewind_Click(ByVal sender As Object) Handles flatBtnREWIND.Clicked
        ' A second Rewind at position 0 goes to the previous playlist item; otherwise setting the
        ' value to 0 seeks through HScrollBar1_ValueChanged.
        If HScrollBar1.Value = 0 Then
            CtrlPlaylist1.JumpToPreviousItem()
        Else
            HScrollBar1.Value = 0
        End If
    End Sub

    Private Sub BtnBack_Click(ByVal sender As Object) Handles flatBtnBACK.Clicked
        ' Moves 10 s back, clamped to the bar's range: from 5 s it goes to 0, not -5.
        HScrollBar1.Value = CInt(UTIL_FixValue(HScrollBar1.Value - 10, 0, HScrollBar1.Maximum))
    End Sub

    Private Sub BtnForward_Click(ByVal sender As Object) Handles flatBtnFORWARD.Clicked
        ' Moves 10 s forward, clamped to Maximum.
        HScrollBar1.Value = CInt(UTIL_FixValue(HScrollBar1.Value + 10, 0, HScrollBar1.Maximum))
    End Sub

    Private Sub BtnPlay_Click(ByVal sender As Object) Handles flatBtnPLAY.Clicked
        ' Play does nothing while recording; while playing it acts as pause.
        If IsRecording Then Exit Sub

        If IsPlaying Then
            StopPlaybackOrRecording()
            Exit Sub
        End If

        ' The player must be initialised and positioned, with the EQ applied, before Play; its
        ' argument is True only when stem separation is off. The sliders reach the new EQ bands
        ' only while IsPlaying is True, so it is set before ApplyCurEQ.
        Project.Player.InitPlayback()
        Project.Player.Seek(HScrollBar1.Value)
        IsPlaying = True
        ApplyCurEQ()
        Project.Player.Play(Not (chkEnableStemSeparation.Checked))

        ' The button shows the pause icon while playing; StopPlaybackOrRecording puts the play
        ' icon back.
        flatBtnPLAY.Image = My.Resources.iconPause_trans

        ' The playback timer moves the position display; the RMS timer feeds the level meters.
        TimerPlayback.Enabled = True
        TimerRMSLevel.Enabled = True
    End Sub

    Private Sub BtnStop_Click(ByVal sender As Object) Handles flatBtnSTOP.Clicked
        ' After stopping, the rewind sets the bar to 0, which now only moves CurTimePos and the
        ' cursor because IsPlaying is False; if already at 0 the previous playlist item is taken.
        StopPlaybackOrRecording()
        BtnRewind_Click(Nothing)
    End Sub

    Private Sub StopPlaybackOrRecording()
        ' Recording takes precedence; the recording branch also gives back the transport controls
        ' and the tab saved by BtnRec_Click.
        If IsRecording Then
            Project.RecordStop()
            Project.ResetPlayerOBJ()
            Util_SetRecControlsStatus(True)
            TabControl1.SelectedTab = prevTabPage

        ElseIf IsPlaying Then
            Project.Player.Stop()
            Project.ResetPlayerOBJ()
        Else
            ' With nothing running no state is touched, so a stray call is harmless.
            Exit Sub
        End If

        flatBtnPLAY.Image = My.Resources.iconPlay_trans
        ' The bar holds the last position the timer wrote, so stopping keeps the place where
        ' playback ended.
        CurTimePos = HScrollBar1.Value ' <- IMPORTANT: CurTimePos should be updated ONLY when not playing !!
        IsPlaying = False
        IsRecording = False

        TimerPlayback.Enabled = False
        ' Puts the repeat label back in case the end-of-song blink left it red.
        lblRepeat_MouseLeave(Nothing, Nothing)

        TimerRMSLevel.Enabled = False
    End Sub

    Private Sub TimerPlayback_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerPlayback.Tick
        Dim tmpCurTime As Double
        Dim tmpLength As Double

        ' The timer switches itself off once neither playing nor recording.
        If IsPlaying Or IsRecording Then
            If Project IsNot Nothing Then
                tmpCurTime = Project.Player.GetCurTime()
                TimeDisplay.Text = UTIL_GetTimeDisplay(tmpCurTime)

                ' Under the lock HScrollBar1_ValueChanged returns early, so writing the player's
                ' own time onto the bar does not seek.
                HScrollBar1_Lock() '-------------- HISCROLLBAR1 LOCK
                HScrollBar1.Value = CInt(UTIL_FixValue(tmpCurTime, 0, HScrollBar1.Maximum))

                HScrollBar1_Unlock() '----------- HISCROLLBAR1 UNLOCK (NON VIENE AZZERATO NELLO STOP)

                WaveformViewer1.PlaybackCursorSEC = tmpCurTime

                If IsRecording = False Then
                    Dim LoopStartsAt As Double
                    Dim LoopEndsAt As Double

                    tmpLength = Project.GetAudioLength()

                    ' A loop plays from its mark to the next one; the jumps below set the bar
                    ' outside the lock, so ValueChanged does a QuickSeek.
                    If WaveformViewer1.LoopMark <> -1 Then
                        LoopStartsAt = Project.Marks(WaveformViewer1.LoopMark)

                        ' The 1 s margin absorbs CInt rounding: a jump to a mark at 12.4 s lands
                        ' at 12 s, which must not trigger another jump on the next tick.
                        If tmpCurTime + 1 < LoopStartsAt Then
                            HScrollBar1.Value = CInt(UTIL_FixValue(Project.Marks(WaveformViewer1.LoopMark), 0, HScrollBar1.Maximum))
                            Exit Sub
                        Else
                            LoopEndsAt = tmpLength
                            ' When LoopMark + 1 is below 9 the loop ends at the next mark;
                            ' otherwise it ends at the audio length.
                            If WaveformViewer1.LoopMark + 1 < 9 Then LoopEndsAt = Project.Marks(WaveformViewer1.LoopMark + 1)
                            If tmpCurTime > LoopEndsAt Then
                                HScrollBar1.Value = CInt(UTIL_FixValue(Project.Marks(WaveformViewer1.LoopMark), 0, HScrollBar1.Maximum))
                                Exit Sub
                            End If
                        End If
                    End If

                    ' 0.1 s before the end counts as the end, since a timer tick may never see the
                    ' exact length.
                    If tmpCurTime >= tmpLength - 0.1 Then
                        If RepeatSong Then
                            BtnRewind_Click(Nothing)
                        Else
                            ' JumpToNextItem returns False when no further item exists, and only
                            ' then does playback stop and rewind.
                            If CtrlPlaylist1.JumpToNextItem() = False Then
                                BtnStop_Click(Nothing)

                            End If
                        End If
                    ElseIf ((tmpCurTime > tmpLength - 5) AndAlso (RepeatSong)) Then
                        If lblRepeat.ForeColor <> Color.Red Then
                            lblRepeat.ForeColor = Color.Red
                        Else
                            lblRepeat_MouseLeave(Nothing, Nothing)
                        End If
                    End If
                End If
            End If
        Else
            lblRepeat_MouseLeave(Nothing, Nothing)
            TimerPlayback.Enabled = False
            TimerRMSLevel.Enabled = False
        End If
    End Sub

    Private Function utilGetCurTime() As Double
        ' While playing or recording the player's live time is returned; otherwise the stored stop
        ' position.
        If IsPlaying Or IsRecording Then
            Return Project.Player.GetCurTime()
        Else
            Return CurTimePos
        End If
    End Function

    'hscrollBar1 Locking: 
    ' - the knob must be moved only to change the seek position
    Private Sub HScrollBar1_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HScrollBar1.Scroll
        ' Dragging the knob updates the time display; timer-driven moves under the lock leave it
        ' to the timer.
        If HScrollBar1_LockCounter = 0 Then TimeDisplay.Text = UTIL_GetTimeDisplay(HScrollBar1.Value)
    End Sub

    Private Sub HScrollBar1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HScrollBar1.ValueChanged
        ' Locked changes come from the timer, and during recording the position belongs to the
        ' recorder, so neither seeks.
        If (HScrollBar1_LockCounter <> 0) OrElse (IsRecording) Then
            Exit Sub
        End If

        If IsPlaying Then
            ' While playing, a new value seeks; while stopped it only becomes the start position
            ' for the next Play or recording.
            Project.Player.QuickSeek(HScrollBar1.Value)
        Else
            CurTimePos = HScrollBar1.Value
            TimeDisplay.Text = UTIL_GetTimeDisplay(CurTimePos)
            WaveformViewer1.PlaybackCursorSEC = CurTimePos
        End If
    End Sub

    Private Sub HScrollBar1_Lock()
        ' A counter rather than a flag lets locks nest; the bar is unlocked only when every lock
        ' is released.
        HScrollBar1_LockCounter += 1
    End Sub

    Private Sub HScrollBar1_Unlock()
        HScrollBar1_LockCounter -= 1
        ' Clamping at 0 keeps an extra unlock from leaving a negative count, which would let the
        ' next lock fail to lock.
        If HScrollBar1_LockCounter < 0 Then HScrollBar1_LockCounter = 0
    End Sub

    Private Sub BtnRec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRec.Click
        ' The tab is saved so StopPlaybackOrRecording can return to it after recording.
        prevTabPage = TabControl1.SelectedTab
        TabControl1.SelectedTab = TabPage4

        'CHANGED IN VB6 - 20160207: you can start rec while playing!
        If IsPlaying = True Then
            ' StopPlaybackOrRecording sets CurTimePos from the whole-second bar value, so the
            ' exact player time is put back to start recording at it.
            Dim tmpCurTime As Double = Project.Player.GetCurTime() 'salva la posizione attuale
            StopPlaybackOrRecording() 'finisce la playback prima di procedere
            CurTimePos = tmpCurTime
        End If

        ' Transport controls stay disabled until recording stops or fails to start.
        Util_SetRecControlsStatus(False) 'disabilita manopole di controllo
        TimerPlayback.Enabled = True 'abilita timer playback per aggiornare la timedisplay mentre racrd
        TimerRMSLevel.Enabled = True

        ' IsRecording is set only after a successful start, so a failure leaves the form stopped.
        If Project.RecordStart(CurTimePos) = True Then 'return = All Ok
            IsRecording = True
        Else
            MsgBox(Project.RecordInitErrorMsg, MsgBoxStyle.Critical, "Error")
            Util_SetRecControlsStatus(True)
            TimerPlayback.Enabled = False  'disabilita timer playback visto che non c'è nessuna registrazione
            TimerRMSLevel.Enabled = False
        End If
    End Sub

    Private Sub Util_SetRecControlsStatus(ByVal Enabled As Boolean)
        ' Every control that could move the position or start playback is switched together.
        BtnRec.Enabled = Enabled
        flatBtnFORWARD.Enabled = Enabled
        flatBtnREWIND.Enabled = Enabled
        flatBtnBACK.Enabled = Enabled
        flatBtnPLAY.Enabled = Enabled
        flatBtnNEXT.Enabled = Enabled
        HScrollBar1.Enabled = Enabled
    End Sub

    Public Sub VoiceFX_UpdateControls()
        Dim voiceGainVal As Integer
        Dim tmpCtrl As Object

        ' Setting Value does not raise the Scroll handlers, so the sliders don't write back; the
        ' check box and combo handlers do run and write the same values back.
        ChkDelay.Checked = Project.VoiceFX.Delay.Enabled
        HScrDelayTime.Value = CInt(Project.VoiceFX.Delay.sfLeftDelay)
        HScrDelayMix.Value = CInt(Project.VoiceFX.Delay.sfWetDryMix)


        ChkReverb.Checked = Project.VoiceFX.Reverb.Enabled
        HScrReverbSize.Value = CInt(Project.VoiceFX.Reverb.sfReverbTime)
        HScrReverbMix.Value = CInt(Project.VoiceFX.Reverb.sfReverbMix)

        ChkBassReduction.Checked = Project.VoiceFX.BassReduction.Enabled
        HScrBassIntensity.Value = CInt(Project.VoiceFX.BassReduction.sfGain)

        ChkEQ.Checked = Project.VoiceFX.EQ.Enabled
        ComboEQPreset.Text = Project.VoiceFX.EQ.sPresetName
        HScrEQIntensity.Value = CInt(Project.VoiceFX.EQ.sLevel)

        ' The bar is inverted: a voice level of 80 puts it at 20.
        VScrVoiceLevel.Value = 100 - Project.VoiceLevel

        ' The gain is matched to the radio button whose Tag holds the same integer; the first
        ' match stops the loop, and with no match no button changes.
        voiceGainVal = CInt(Project.VoiceGainDB)
        For Each tmpCtrl In GroupBox6.Controls
            If TypeOf (tmpCtrl) Is RadioButton Then
                If tmpCtrl.Tag = voiceGainVal Then
                    tmpCtrl.Checked = True
                    Exit Sub
                End If
            End If
        Next
    End Sub

    Public Sub MusicFX_UpdateControls()
        Me.ComboMusicEQ.Text = Project.MusicFX.EQ.sPresetName
        Me.HScrVoiceRemoval.Value = CInt(Project.MusicFX.VoiceReduction.sFactor)
        ' ScrollBars_LoadMode is up only while tempo, pitch and balance are loaded into their
        ' bars.
        ScrollBars_LoadMode = True
        frmPlayerOBJ.HScrollTempo.Value = CInt(Project.Tempo)
        ' Pitch is stored in tenths on the bar (1.5 gives 15) and balance in hundredths (-0.25
        ' gives -25).
        frmPlayerOBJ.HScrollPitch.Value = CInt(Project.Pitch * 10)
        frmPlayerOBJ.hscrollBalance.Value = CInt(Project.Balance * 100)
        ScrollBars_LoadMode = False
        VScrMusicLevel.Value = 100 - Project.MusicLevel
    End Sub

    Private Sub HScrDelayTime_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HScrDelayTime.Scroll
        ' The right delay follows the left, so both channels use one delay time.
        Project.VoiceFX.Delay.sfLeftDelay = HScrDelayTime.Value
        Project.VoiceFX.Delay.sfRightDelay = Project.VoiceFX.Delay.sfLeftDelay
        ' Live settings change only while playing; when stopped only the stored value and the
        ' changed flag move.
        If IsPlaying Then Project.VoiceFX.Delay.UpdateFXSettings()
        Project.FileChanged = True
    End Sub

    Private Sub HScrDelayMix_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HScrDelayMix.Scroll
        ' Same pattern as the delay time: store, update live while playing, mark the project
        ' changed.
        Project.VoiceFX.Delay.sfWetDryMix = HScrDelayMix.Value
        If IsPlaying Then Project.VoiceFX.Delay.UpdateFXSettings()
        Project.FileChanged = True
    End Sub


    Private Sub HScrReverbSize_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HScrReverbSize.Scroll
        ' The reverb sliders follow the same store-then-update pattern as the delay.
        Project.VoiceFX.Reverb.sfReverbTime = HScrReverbSize.Value
        If IsPlaying Then Project.VoiceFX.Reverb.UpdateFXSettings()
        Project.FileChanged = True
    End Sub

    Private Sub HScrReverbMix_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HScrReverbMix.Scroll
        Project.VoiceFX.Reverb.sfReverbMix = HScrReverbMix.Value
        If IsPlaying Then Project.VoiceFX.Reverb.UpdateFXSettings()
        Project.FileChanged = True
    End Sub

    '------------------- TOOLBAR SECTION --------------------
    ' New and Open stop playback and let SaveProject_Continue deal with the old project first; its
    ' player is freed once the next project has taken its place.
    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        StopPlaybackOrRecording()
        ' A False answer from SaveProject_Continue leaves the current project and its player
        ' untouched.
        If SaveProject_Continue() Then
            Project.Player.Free()
            CreateNewProject()
            Project.FileChanged = False
        End If
    End Sub

    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        StopPlaybackOrRecording()
        If SaveProject_Continue() = False Then Exit Sub

        ' The extension, filter and OK flag are set each time because the dialog keeps its
        ' settings between uses.
        OpenFileDialog1.AddExtension = True
        OpenFileDialog1.DefaultExt = ProjectsExtension
        OpenFileDialog1.Filter = "JamApp projects|*" & ProjectsExtensionOPEN & "|All files|*.*"
        ' The OK flag is cleared before the dialog opens, so a cancelled dialog cannot pass the
        ' check below.
        OpenFileDialog1_OkPressed = False
        OpenFileDialog1.RestoreDirectory = True
        OpenFileDialog1.CheckFileExists = True
        OpenFileDialog1.CheckPathExists = True
        OpenFileDialog1.Multiselect = False
        OpenFileDialog1.ShowDialog()
        If OpenFileDialog1.FileName <> "" And OpenFileDialog1_OkPressed Then
            ' LoadProject leaves the current project as it is when the file can't be read.
            Dim OldPlayer As PUSHPlayerClass = Project.Player
            If LoadProject(OpenFileDialog1.FileName) Then OldPlayer.Free()
        End If
    End Sub

    Private Sub ToolStripSplitButton1_ButtonClick(sender As Object, e As EventArgs) Handles ToolStripSplitButton1.ButtonClick
        ' A project that was never saved has no file name, so Save goes through Save As.
        If Project.ProjectFilename = "" Then
            SaveAsToolStripMenuItem_Click(Nothing, Nothing)
        ElseIf SaveProject(Project.ProjectFilename) = False Then
            MsgBox("Can't save the project to " & Project.ProjectFilename, MsgBoxStyle.Exclamation)
        End If
    End Sub

    Private Sub SaveAsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveAsToolStripMenuItem.Click
        ' The dialog is shared with the export, so a name left from there is not offered.
        SaveFileDialog1.FileName = ""
        SaveFileDialog1.AddExtension = True
        SaveFileDialog1.DefaultExt = ProjectsExtension
        SaveFileDialog1.Filter = "JamApp projects|*" & ProjectsExtension
        SaveFileDialog1_OkPressed = False
        SaveFileDialog1.RestoreDirectory = True
        SaveFileDialog1.ShowDialog()
        If SaveFileDialog1.FileName <> "" And SaveFileDialog1_OkPressed Then
            If SaveProject(SaveFileDialog1.FileName) = False Then MsgBox("Can't save the project to " & SaveFileDialog1.FileName, MsgBoxStyle.Exclamation)
        End If
    End Sub

    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        ' ExportToWMA lets messages run while it writes, so a second click could start another.
        If ExportDialogShown Then Exit Sub
        ' The flag is cleared only after the export returns, whether it succeeded or not.
        ExportDialogShown = True
        StopPlaybackOrRecording()

        ' The file name is cleared so a project name left from Save As is not offered for the
        ' export.
        SaveFileDialog1.FileName = ""
        SaveFileDialog1.AddExtension = True
        SaveFileDialog1.DefaultExt = "wma"
        SaveFileDialog1.Filter = "Windows Media Audio|*.wma"
        SaveFileDialog1_OkPressed = False
        SaveFileDialog1.RestoreDirectory = True
        SaveFileDialog1.ShowDialog()
        If SaveFileDialog1.FileName <> "" And SaveFileDialog1_OkPressed Then
            If Project.ExportToWMA(SaveFileDialog1.FileName) = False Then MsgBox("Can't export to " & SaveFileDialog1.FileName, MsgBoxStyle.Exclamation)
        End If
        ExportDialogShown = False
    End Sub

    Private Sub ToolStripButton6_Click(sender As Object, e As EventArgs) Handles ToolStripButton6.Click
        Project.Undo()
    End Sub

    Private Sub ToolStripButton7_Click(sender As Object, e As EventArgs) Handles ToolStripButton7.Click
        Project.Redo()
    End Sub

    ' A global preset is the voice effects saved as <name>.xml in the presets folder.
    Private Sub ToolStripButton4_Click(sender As Object, e As EventArgs) Handles ToolStripButton4.Click
        ' Nothing selected means no file name can be built, so nothing is loaded.
        If ComboGlobalPresets.SelectedIndex < 0 Then Exit Sub
        Project.LoadGlobalPreset(UTIL_GetAbsolutePath(My.Settings.GlobalPresetsPath) & "\" & ComboGlobalPresets.Text & ".xml")
        Project.FileChanged = True
    End Sub

    Private Sub SaveAsNewPresetToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveAsNewPresetToolStripMenuItem.Click, ToolStripSplitButton2.ButtonClick
        ' InputBox returns an empty string on cancel; after trimming, blank names are treated the
        ' same way.
        Dim PresetName As String = Trim(InputBox("Name of the new preset:", "Save as new preset"))
        If PresetName = "" Then Exit Sub
        Project.VoiceFX.SaveSettingsToFile(UTIL_GetAbsolutePath(My.Settings.GlobalPresetsPath) & "\" & PresetName & ".xml")
        ' The list is rebuilt so the new file appears, then the new preset is selected in it.
        Update_GlobalPresetsList()
        ComboGlobalPresets.SelectedItem = PresetName
    End Sub

    Private Sub ClearRecordedDataToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ClearRecordedDataToolStripMenuItem.Click
        Project.ClearRecordedData()
    End Sub

    '------------------- VOICE EFFECTS SECTION --------------------
    ' Switching an effect restarts the chain, which attaches only the enabled effects.
    Private Sub ChkDelay_CheckedChanged(sender As Object, e As EventArgs) Handles ChkDelay.CheckedChanged
        ' Project can be Nothing while the form loads, when setting the check boxes raises this
        ' handler.
        If Project Is Nothing Then Exit Sub
        Project.VoiceFX.Delay.Enabled = ChkDelay.Checked
        If IsPlaying Then Project.VoiceFX.StreamRestartFX()
        Project.FileChanged = True
    End Sub

    Private Sub ChkReverb_CheckedChanged(sender As Object, e As EventArgs) Handles ChkReverb.CheckedChanged
        If Project Is Nothing Then Exit Sub
        Project.VoiceFX.Reverb.Enabled = ChkReverb.Checked
        If IsPlaying Then Project.VoiceFX.StreamRestartFX()
        Project.FileChanged = True
    End Sub

    Private Sub ChkEQ_CheckedChanged(sender As Object, e As EventArgs) Handles ChkEQ.CheckedChanged
        If Project Is Nothing Then Exit Sub
        Project.VoiceFX.EQ.Enabled = ChkEQ.Checked
        If IsPlaying Then Project.VoiceFX.StreamRestartFX()
        Project.FileChanged = True
    End Sub

    Private Sub ChkBassReduction_CheckedChanged(sender As Object, e As EventArgs) Handles ChkBassReduction.CheckedChanged
        If Project Is Nothing Then Exit Sub
        Project.VoiceFX.BassReduction.Enabled = ChkBassReduction.Checked
        If IsPlaying Then Project.VoiceFX.StreamRestartFX()
        Project.FileChanged = True
    End Sub

    ' The EQ's bands are rebuilt from its preset and level when it is attached again; the restart
    ' leaves a switched-off EQ detached.
    Private Sub ComboEQPreset_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboEQPreset.SelectedIndexChanged
        If Project Is Nothing Then Exit Sub
        Project.VoiceFX.EQ.sPresetName = ComboEQPreset.Text
        If IsPlaying Then Project.VoiceFX.StreamRestartFX()
        Project.FileChanged = True
    End Sub

    Private Sub HScrEQIntensity_Scroll(sender As Object, e As ScrollEventArgs) Handles HScrEQIntensity.Scroll
        ' The EQ level follows the same restart path as its preset.
        Project.VoiceFX.EQ.sLevel = HScrEQIntensity.Value
        If IsPlaying Then Project.VoiceFX.StreamRestartFX()
        Project.FileChanged = True
    End Sub

    Private Sub HScrBassIntensity_Scroll(sender As Object, e As ScrollEventArgs) Handles HScrBassIntensity.Scroll
        ' Bass reduction takes new settings live, without restarting the chain.
        Project.VoiceFX.BassReduction.sfGain = HScrBassIntensity.Value
        If IsPlaying Then Project.VoiceFX.BassReduction.UpdateFXSettings()
        Project.FileChanged = True
    End Sub

    Private Sub HScrVoiceRemoval_Scroll(sender As Object, e As ScrollEventArgs) Handles HScrVoiceRemoval.Scroll
        ' Voice removal acts on the music effects, not the voice chain.
        Project.MusicFX.VoiceReduction.sFactor = HScrVoiceRemoval.Value
        If IsPlaying Then Project.MusicFX.VoiceReduction.UpdateFXSettings()
        Project.FileChanged = True
    End Sub

    ' The chosen preset goes on the sliders as a preset picked from the EQ button's menu does.
    Private Sub ComboMusicEQ_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboMusicEQ.SelectedIndexChanged
        ' A throwaway menu item carries the preset name into the menu's click handler.
        mnuPresetItem_Click(New ToolStripMenuItem(ComboMusicEQ.Text), Nothing)
    End Sub

    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged, RadioButton2.CheckedChanged, RadioButton3.CheckedChanged, RadioButton4.CheckedChanged, RadioButton5.CheckedChanged, RadioButton6.CheckedChanged, RadioButton7.CheckedChanged
        ' The gain is the chosen button's Tag converted to decibels.
        If Project Is Nothing Then Exit Sub
        ' Unchecking the previous button raises this too; only the checked one counts.
        With DirectCast(sender, RadioButton)
            If .Checked Then
                Project.VoiceGainDB = CDbl(.Tag)
                Project.FileChanged = True
            End If
        End With
    End Sub

    '------------------- MIX SECTION --------------------
    ' CheckBox6 is "Solo voice" and CheckBox7 "Solo music". Checking one unchecks the other; the
    ' lock keeps that second change from acting on its own.
    Private Sub CheckBox6_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox6.CheckedChanged, CheckBox7.CheckedChanged
        If LockSoloCheckbox Or Project Is Nothing Then Exit Sub
        LockSoloCheckbox = True
        ' Checking one box unchecks the other; unchecking either leaves the other as it is.
        If sender Is CheckBox6 AndAlso CheckBox6.Checked Then CheckBox7.Checked = False
        If sender Is CheckBox7 AndAlso CheckBox7.Checked Then CheckBox6.Checked = False
        LockSoloCheckbox = False

        ' The resulting state picks voice solo, music solo or none.
        If CheckBox6.Checked Then
            Project.SoloChannel(SoloChannelPar_ENUM.Voice)
        ElseIf CheckBox7.Checked Then
            Project.SoloChannel(SoloChannelPar_ENUM.Music)
        Else
            Project.SoloChannel(SoloChannelPar_ENUM.None)
        End If
    End Sub

    ' The level bars have 100% at the top, so the level is 100 minus the value.
    Private Sub VScrMusicLevel_Scroll(sender As Object, e As ScrollEventArgs) Handles VScrMusicLevel.Scroll
        Project.MusicLevel = 100 - VScrMusicLevel.Value
        Project.FileChanged = True
    End Sub

    Private Sub VScrVoiceLevel_Scroll(sender As Object, e As ScrollEventArgs) Handles VScrVoiceLevel.Scroll
        Project.VoiceLevel = 100 - VScrVoiceLevel.Value
        Project.FileChanged = True
    End Sub

    ' The main volume belongs to the program, not to the project, and new projects start at it.
    Private Sub TrkBarVolume_Scroll(sender As Object, e As EventArgs) Handles TrkBarVolume.Scroll
        MainVolume = TrkBarVolume.Value
        Project.MainLevel = MainVolume
    End Sub

    Private Sub TimerRMSLevel_Tick(sender As Object, e As EventArgs) Handles TimerRMSLevel.Tick
        If Project Is Nothing Then Exit Sub
        ' The meters are polled on each tick; the timer runs only while playing or recording.
        VuMeterMusic.Value = Project.GetMusicRMS()
        VuMeterVoice.Value = Project.GetVoiceRMS()
    End Sub

    '------------------- MICROPHONE SECTION --------------------
    ' UpdateMicLevel sets these controls under LockMicStatusChange, so they don't write back.
    Private Sub HScrMicLevel_Scroll(sender As Object, e As ScrollEventArgs) Handles HScrMicLevel.Scroll
        If LockMicStatusChange Then Exit Sub
        ' Sets the mic control's volume from the slider; the control's change event then calls
        ' UpdateMicLevel.
        PbMicX1.MicVolume = HScrMicLevel.Value
    End Sub

    Private Sub ChkMicMute_CheckedChanged(sender As Object, e As EventArgs) Handles ChkMicMute.CheckedChanged
        If LockMicStatusChange Then Exit Sub
        If ChkMicMute.Checked Then
            ' The check box maps straight onto the control's mute state.
            PbMicX1.MicMute = pbMicX.pb_MUTE_STATE.On_Renamed
        Else
            PbMicX1.MicMute = pbMicX.pb_MUTE_STATE.Off
        End If
    End Sub

    Private Sub PbMicX1_MicChange() Handles PbMicX1.MicMuteChange, PbMicX1.MicVolumeChange
        ' The mic control's volume and mute events both refresh the level controls.
        UpdateMicLevel()
    End Sub

    '------------------- RECORDINGS AND MARKS SECTION --------------------
    ' Each take is a bar from its start for its length, on the scale of the whole song.
    Private Sub PictureBoxRecMap_Paint(sender As Object, e As PaintEventArgs) Handles PictureBoxRecMap.Paint
        If Project Is Nothing Then Exit Sub
        ' A song length of zero or less would divide by zero, so nothing is drawn.
        Dim SongLength As Double = Project.GetAudioLength()
        If SongLength <= 0 Then Exit Sub
        ' With a 400-pixel box and a 200 s song there are 2 pixels per second: a take at 50 s
        ' lasting 10 s is drawn from x 100, 20 pixels wide.
        Dim PixelsPerSec As Double = PictureBoxRecMap.ClientSize.Width / SongLength

        For Each Take As VoiceFileClass In Project.VoiceFileList.GetFileCollection
            ' Width is at least 1 pixel, so very short takes stay visible.
            e.Graphics.FillRectangle(Brushes.Red, CInt(Take.StartTime * PixelsPerSec), 0, Math.Max(1, CInt(Take.Length * PixelsPerSec)), PictureBoxRecMap.ClientSize.Height)
        Next
    End Sub

    ' Takes can make the song longer than its music, so the seek bar follows the takes' length.
    Private Sub ProjectEvents_VoiceFileListChanged() Handles ProjectEvents.VoiceFileListChanged, ProjectEvents.UndoRedo_Action
        PictureBoxRecMap.Refresh()
        HScrollBar1.Maximum = CInt(Project.GetAudioLength() + HScrollBar1.LargeChange)
        UpdateUndoRedo()
    End Sub

    Private Sub ProjectEvents_UndoUpdated() Handles ProjectEvents.UndoUpdated
        ' Only the undo and redo buttons need refreshing here.
        UpdateUndoRedo()
    End Sub

    Private Sub ProjectEvents_VoiceFXChanged() Handles ProjectEvents.VoiceFXChanged
        ' Effects changed elsewhere, such as by a preset or an undo, are shown again on the
        ' controls.
        VoiceFX_UpdateControls()
    End Sub

    Private Sub WaveformViewer1_Clicked(X As Integer, Sec As Double) Handles WaveformViewer1.Clicked
        ' The click goes through the seek bar, so it seeks while playing or moves the start
        ' position while stopped.
        HScrollBar1.Value = CInt(UTIL_FixValue(Sec, 0, HScrollBar1.Maximum))
    End Sub

    Private Sub WaveformViewer1_MarkMoved(Index As Integer) Handles WaveformViewer1.MarkMoved
        ' Copies a dragged mark from the viewer into the project; ProjectEvents_MarkChanged copies
        ' in the other direction.
        Project.Marks(Index) = WaveformViewer1.Marks(Index)
    End Sub

End Class
