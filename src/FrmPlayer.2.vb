Imports JamApp.ProjectClass
Imports JamApp.AudioTrackClass
Imports AIStreamEngine

Partial Public Class frmPlayer
    Inherits System.Windows.Forms.Form

    '------------------- RESIZE/MINIMIZE/FORMSTYLE SECTION --------------------
    Private _resizing As Boolean

    Public Sub SetResizing(ByVal newStatus As Boolean)
        _resizing = newStatus
        CtrlPlaylist1.Resizing = newStatus
        CtrlGradientFrame1.Resizing = newStatus
        If newStatus = False Then
            ' Clearing the path makes the rounded corners be rebuilt at the new size.
            topleftRect_Path = Nothing 'force update of rounded corners
        Else
            Invalidate(True)
        End If
    End Sub
    Public Sub MakeTopMost()
        ' NOMOVE and NOSIZE keep position and size, so only the z-order changes.
        SetWindowPos(Handle, HWND_TOPMOST, 0, 0, 0, 0, SWP_NOMOVE Or SWP_NOSIZE)
    End Sub
    Public Sub MakeNormal()
        SetWindowPos(Handle, HWND_NOTOPMOST, 0, 0, 0, 0, SWP_NOMOVE Or SWP_NOSIZE)
    End Sub

    '------------------- COMMON SECTION --------------------
    Private Sub frmPlayer_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim FileList() As String
            FileList = e.Data.GetData(DataFormats.FileDrop)
            CtrlPlaylist1.AddFilesToEndOfList(FileList, -1)
            ' This holds only for a single file dropped onto an empty list, which then starts
            ' loading; several files dropped at once do not jump.
            If CtrlPlaylist1.TotalItems = 1 Then CtrlPlaylist1.JumpToNextItem()
        End If
    End Sub

    Private Sub frmPlayer_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        ' Only file drops are accepted.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub frmPlayer_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Stopping first and letting queued messages run means the save prompt and teardown never
        ' happen during playback.
        If IsPlaying Or IsRecording Then
            StopPlaybackOrRecording()
            Application.DoEvents()
        End If

        ' If the user backs out of saving, the close is cancelled and nothing is freed.
        If SaveProject_Continue() Then
            ' From here any error is skipped, so the remaining teardown steps still run.
            On Error Resume Next
            If Project IsNot Nothing Then
                Project.Player.Stop()
                Project.Player.Free()
            End If
            UnloadApp()

            'kill everything
            ClosingApplicationFlag = True

            frmAudioLibraryOBJ.ScanFilesTimer.Enabled = False
            frmAudioLibraryOBJ.Close()
        Else
            e.Cancel = True
        End If
    End Sub

    Private Sub frmPlayer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblAppTitle.Text = "JamApp v1.2"

        ' This is set before Main() so the global form reference exists while Main runs.
        frmPlayerOBJ = Me
        Main()

        ' When the stem model did not load, its error is shown and the EQ tab opens instead of the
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
        ' DeviceN 3 gives the mixer name "2".
        PbMicX1.MixerName = CStr(App.AudioSettings.DeviceN - 1)
        UpdateMicLevel()

        ' Major version 5 or lower covers Windows XP and earlier; on newer systems TabPage5 is
        ' removed, and a failed removal is ignored.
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
        WaveformViewer1.Marks(MarkNumber) = Project.Marks(MarkNumber)
    End Sub

    Private Sub ProjectEvents_MusicFileChanged() Handles ProjectEvents.MusicFileChanged
        Dim tmpTagReader As TagReaderClass
        Dim TrackTitle As String
        Dim i As Integer

        If Project.MusicFile = "" Then
            Me.Text = " [No file loaded]"
            WaveformViewer1.Snapshot = Nothing
            lblLength.Text = "Length:"
        Else
            tmpTagReader = New TagReaderClass(Project.MusicFile)

            TrackTitle = tmpTagReader.Artist & " - " & tmpTagReader.Title
            ' When both tags are blank, the file name is used instead.
            If Trim(tmpTagReader.Artist & tmpTagReader.Title) = "" Then TrackTitle = IO.Path.GetFileName(Project.MusicFile)

            Me.Text = TrackTitle

            lblLength.Text = "Length: " & UTIL_GetTimeDisplay(Project.MusicLength)
            WaveformViewer1.Snapshot = Project.Snapshot

            ' The bounds are inclusive, so TotalMarks + 1 marks are copied.
            For i = 0 To WaveformViewer1.TotalMarks
                WaveformViewer1.Marks(i) = Project.Marks(i)
            Next
            WaveformViewer1.PlaybackCursorSEC = Project.Player.GetCurTime()
            ' -1 means no loop range; a new file always starts without one.
            WaveformViewer1.LoopMark = -1
        End If

        ' A scrollbar's highest reachable value is Maximum - LargeChange + 1, so LargeChange is
        ' added to make the full length reachable: length 200 with LargeChange 10 gives Maximum
        ' 210 and a top value of 201.
        HScrollBar1.Maximum = CInt(Project.GetAudioLength() + HScrollBar1.LargeChange)
        PictureBoxRecMap.Refresh()
    End Sub

    Private Sub BtnRewind_Click(ByVal sender As Object) Handles flatBtnREWIND.Clicked
        If HScrollBar1.Value = 0 Then
            CtrlPlaylist1.JumpToPreviousItem()
        Else
            HScrollBar1.Value = 0
        End If
    End Sub

    Private Sub BtnBack_Click(ByVal sender As Object) Handles flatBtnBACK.Clicked
        ' Each step is 10 seconds, clamped to 0..Maximum.
        HScrollBar1.Value = CInt(UTIL_FixValue(HScrollBar1.Value - 10, 0, HScrollBar1.Maximum))
    End Sub

    Private Sub BtnForward_Click(ByVal sender As Object) Handles flatBtnFORWARD.Clicked
        HScrollBar1.Value = CInt(UTIL_FixValue(HScrollBar1.Value + 10, 0, HScrollBar1.Maximum))
    End Sub

    Private Sub BtnPlay_Click(ByVal sender As Object) Handles flatBtnPLAY.Clicked
        ' Play does nothing while recording and acts as a stop while playing.
        If IsRecording Then Exit Sub

        If IsPlaying Then
            StopPlaybackOrRecording()
            Exit Sub
        End If

        ' The player must be initialised and positioned, with the EQ applied, before Play; its
        ' argument is True only when stem separation is off.
        Project.Player.InitPlayback()
        Project.Player.Seek(HScrollBar1.Value)
        ApplyCurEQ()
        Project.Player.Play(Not (chkEnableStemSeparation.Checked))

        flatBtnPLAY.Image = My.Resources.iconPause_trans
        IsPlaying = True

        TimerPlayback.Enabled = True
        TimerRMSLevel.Enabled = True
    End Sub

    Private Sub BtnStop_Click(ByVal sender As Object) Handles flatBtnSTOP.Clicked
        StopPlaybackOrRecording()
        BtnRewind_Click(Nothing)
    End Sub

    Private Sub StopPlaybackOrRecording()
        If IsRecording Then
            Project.RecordStop()
            Project.ResetPlayerOBJ()
            Util_SetRecControlsStatus(True)
            TabControl1.SelectedTab = prevTabPage

        ElseIf IsPlaying Then
            Project.Player.Stop()
            Project.ResetPlayerOBJ()
        Else
            Exit Sub
        End If

        flatBtnPLAY.Image = My.Resources.iconPlay_trans
        ' The knob value is in whole seconds, so any fraction of the stop position is dropped.
        CurTimePos = HScrollBar1.Value ' <- IMPORTANT: CurTimePos should be updated ONLY when not playing !!
        IsPlaying = False
        IsRecording = False

        TimerPlayback.Enabled = False
        ' This also clears the red left by the end-of-song blink.
        lblRepeat_MouseLeave(Nothing, Nothing)

        TimerRMSLevel.Enabled = False
    End Sub

    Private Sub TimerPlayback_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerPlayback.Tick
        Dim tmpCurTime As Double
        Dim tmpLength As Double

        If IsPlaying Or IsRecording Then
            If Project IsNot Nothing Then
                tmpCurTime = Project.Player.GetCurTime()
                TimeDisplay.Text = UTIL_GetTimeDisplay(tmpCurTime)

                ' The lock keeps ValueChanged from feeding this timer-driven knob move back into
                ' QuickSeek, so the player is not re-seeked to its own position on every tick.
                HScrollBar1_Lock() '-------------- HISCROLLBAR1 LOCK
                HScrollBar1.Value = CInt(UTIL_FixValue(tmpCurTime, 0, HScrollBar1.Maximum))

                HScrollBar1_Unlock() '----------- HISCROLLBAR1 UNLOCK (NON VIENE AZZERATO NELLO STOP)

                WaveformViewer1.PlaybackCursorSEC = tmpCurTime

                If IsRecording = False Then
                    Dim LoopStartsAt As Double
                    Dim LoopEndsAt As Double

                    tmpLength = Project.GetAudioLength()

                    If WaveformViewer1.LoopMark <> -1 Then
                        LoopStartsAt = Project.Marks(WaveformViewer1.LoopMark)

                        If tmpCurTime + 1 < LoopStartsAt Then
                            ' This write happens outside the lock, so ValueChanged runs QuickSeek;
                            ' that is how the loop jumps back. Being more than 1 second before the
                            ' loop start counts as outside the loop.
                            HScrollBar1.Value = CInt(UTIL_FixValue(Project.Marks(WaveformViewer1.LoopMark), 0, HScrollBar1.Maximum))
                            Exit Sub
                        Else
                            LoopEndsAt = tmpLength
                            ' The next mark ends the loop only when its index is below 9; with
                            ' LoopMark 8 the loop runs to the end of the audio.
                            If WaveformViewer1.LoopMark + 1 < 9 Then LoopEndsAt = Project.Marks(WaveformViewer1.LoopMark + 1)
                            If tmpCurTime > LoopEndsAt Then
                                HScrollBar1.Value = CInt(UTIL_FixValue(Project.Marks(WaveformViewer1.LoopMark), 0, HScrollBar1.Maximum))
                                Exit Sub
                            End If
                        End If
                    End If

                    ' Within 0.1 s of the length counts as the song's end, so a player that stops
                    ' just short still repeats or advances.
                    If tmpCurTime >= tmpLength - 0.1 Then
                        If RepeatSong Then
                            ' The knob is near the end here, so this sets it to 0 and ValueChanged
                            ' seeks the player back to the start.
                            BtnRewind_Click(Nothing)
                        Else
                            If CtrlPlaylist1.JumpToNextItem() = False Then
                                BtnStop_Click(Nothing)

                            End If
                        End If
                    ElseIf ((tmpCurTime > tmpLength - 5) AndAlso (RepeatSong)) Then
                        ' In the last 5 seconds with repeat on, each tick flips the label between
                        ' red and its normal look, so it blinks.
                        If lblRepeat.ForeColor <> Color.Red Then
                            lblRepeat.ForeColor = Color.Red
                        Else
                            lblRepeat_MouseLeave(Nothing, Nothing)
                        End If
                    End If
                End If
            End If
        Else
            ' The timer turns itself off once neither playback nor recording is running.
            lblRepeat_MouseLeave(Nothing, Nothing)
            TimerPlayback.Enabled = False
            TimerRMSLevel.Enabled = False
        End If
    End Sub

    Private Function utilGetCurTime() As Double
        If IsPlaying Or IsRecording Then
            Return Project.Player.GetCurTime()
        Else
            Return CurTimePos
        End If
    End Function

    'hscrollBar1 Locking: 
    ' - the knob must be moved only to change the seek position
    Private Sub HScrollBar1_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HScrollBar1.Scroll
        If HScrollBar1_LockCounter = 0 Then TimeDisplay.Text = UTIL_GetTimeDisplay(HScrollBar1.Value)
    End Sub

    Private Sub HScrollBar1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HScrollBar1.ValueChanged
        ' While recording, the knob is moved only by the timer and must never seek.
        If (HScrollBar1_LockCounter <> 0) OrElse (IsRecording) Then
            Exit Sub
        End If

        If IsPlaying Then
            Project.Player.QuickSeek(HScrollBar1.Value)
        Else
            CurTimePos = HScrollBar1.Value
            TimeDisplay.Text = UTIL_GetTimeDisplay(CurTimePos)
            WaveformViewer1.PlaybackCursorSEC = CurTimePos
        End If
    End Sub

    Private Sub HScrollBar1_Lock()
        HScrollBar1_LockCounter += 1
    End Sub

    ''' <summary>
    ''' The counter is clamped at 0, so an extra unlock cannot leave later locks unbalanced.
    ''' </summary>
    Private Sub HScrollBar1_Unlock()
        HScrollBar1_LockCounter -= 1
        If HScrollBar1_LockCounter < 0 Then HScrollBar1_LockCounter = 0
    End Sub

    Private Sub BtnRec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRec.Click
        ' The current tab is kept so stopping a recording returns to it.
        prevTabPage = TabControl1.SelectedTab
        TabControl1.SelectedTab = TabPage4

        'CHANGED IN VB6 - 20160207: you can start rec while playing!
        If IsPlaying = True Then
            ' StopPlaybackOrRecording overwrites CurTimePos with the whole-second knob value, so
            ' the exact player time is saved first and restored after.
            Dim tmpCurTime As Double = Project.Player.GetCurTime() 'salva la posizione attuale
            StopPlaybackOrRecording() 'finisce la playback prima di procedere
            CurTimePos = tmpCurTime
        End If

        Util_SetRecControlsStatus(False) 'disabilita manopole di controllo
        TimerPlayback.Enabled = True 'abilita timer playback per aggiornare la timedisplay mentre racrd
        TimerRMSLevel.Enabled = True

        ' On failure, the controls and timers enabled above are switched back.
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

        ' The level slider is inverted so its top means 100: a level of 80 gives a value of 20.
        VScrVoiceLevel.Value = 100 - Project.VoiceLevel

        voiceGainVal = CInt(Project.VoiceGainDB)
        ' The radio button whose Tag equals the gain in dB is checked; if none matches, no button
        ' changes.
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
        ScrollBars_LoadMode = True
        frmPlayerOBJ.HScrollTempo.Value = CInt(Project.Tempo)
        ' Pitch is stored times 10 and balance times 100: a pitch of 1.5 gives 15 and a balance of
        ' -0.25 gives -25.
        frmPlayerOBJ.HScrollPitch.Value = CInt(Project.Pitch * 10)
        frmPlayerOBJ.hscrollBalance.Value = CInt(Project.Balance * 100)
        ScrollBars_LoadMode = False
        VScrMusicLevel.Value = 100 - Project.MusicLevel
    End Sub

    Private Sub HScrDelayTime_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HScrDelayTime.Scroll
        Project.VoiceFX.Delay.sfLeftDelay = HScrDelayTime.Value
        ' The right delay always mirrors the left, so both channels stay equal.
        Project.VoiceFX.Delay.sfRightDelay = Project.VoiceFX.Delay.sfLeftDelay
        ' Changes reach the engine at once only while playing; otherwise they are only stored, and
        ' FileChanged marks the project as needing a save.
        If IsPlaying Then Project.VoiceFX.Delay.UpdateFXSettings()
        Project.FileChanged = True
    End Sub

    Private Sub HScrDelayMix_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HScrDelayMix.Scroll
        Project.VoiceFX.Delay.sfWetDryMix = HScrDelayMix.Value
        If IsPlaying Then Project.VoiceFX.Delay.UpdateFXSettings()
        Project.FileChanged = True
    End Sub


    Private Sub HScrReverbSize_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HScrReverbSize.Scroll
        Project.VoiceFX.Reverb.sfReverbTime = HScrReverbSize.Value
        If IsPlaying Then Project.VoiceFX.Reverb.UpdateFXSettings()
        Project.FileChanged = True
    End Sub

    Private Sub HScrReverbMix_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HScrReverbMix.Scroll
        Project.VoiceFX.Reverb.sfReverbMix = HScrReverbMix.Value
        If IsPlaying Then Project.VoiceFX.Reverb.UpdateFXSettings()
        Project.FileChanged = True
    End Sub

End Class
