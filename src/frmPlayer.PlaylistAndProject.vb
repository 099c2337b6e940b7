Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports System.Math
Imports System.Security.Cryptography
Imports System.Net
Imports System.ComponentModel
Imports JamApp.My.Resources

Partial Public Class frmPlayer
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The key check through user_Class runs before InitializeComponent, so it happens before any
    ''' designer-created control exists. An exception from it stops the form from being built.
    ''' </summary>
    Public Sub New()
        user_Class.CheckKey()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub
    ''' <summary>
    ''' Paints the framed gradient panel at the top left, then a one-pixel frame around the waveform
    ''' viewer and another around the playlist.
    ''' </summary>
    Private Sub frmPlayer_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' _resizing is set by SetResizing from ResizeBegin. While a resize drag is in progress
        ' nothing is painted. ResizeEnd clears the flag and invalidates the form and its children,
        ' so one full repaint follows.
        If _resizing Then Return
        Dim borderPen = Pens.SlateGray
        With e.Graphics
            Dim x = 1
            Dim y = -1
            Dim x1 = 2
            Dim y1 = 4
            Dim x2 = CtrlGradientFrame1.Left - 8
            Dim y2 = 136
            'Topleft brush
            If topleftRect_Path Is Nothing Then
                topleftRect_Path = New GraphicsPath
                ' The offsets x=1 and y=-1 shorten every side by one pixel at each end, and the
                ' path joins consecutive lines, so each corner is cut diagonally. With x1=2, y1=4
                ' and y2=136: the top runs from (3,4) to (x2-1,4), the right side from (x2,5) to
                ' (x2,135), the bottom from (x2-1,136) to (3,136), and the left side from (2,135)
                ' back to (2,5).
                topleftRect_Path.AddLine(x1 + x, y1, x2 + y, y1)  'Top side
                topleftRect_Path.AddLine(x2, y1 + x, x2, y2 + y) 'Right side
                topleftRect_Path.AddLine(x2 + y, y2, x1 + x, y2)  'Bottom side
                topleftRect_Path.AddLine(x1, y2 + y, x1, y1 + x)  'Left side
                ' The gradient runs diagonally from the panel's top-left corner (white) to its
                ' bottom-right corner (white smoke).
                topleftBrush = New LinearGradientBrush(New PointF(x1, y1), New PointF(x2, y2), Color.White,
                            Color.WhiteSmoke)
            End If

            .SmoothingMode = SmoothingMode.AntiAlias
            .FillPath(topleftBrush, topleftRect_Path)
            .DrawPath(borderPen, topleftRect_Path)

            ' DrawRectangle with width w draws its edges at x and x+w. So Left-1 with Width+1 puts
            ' the frame one pixel outside the control on both sides: at Left-1 and at Left+Width.
            With WaveformViewer1 'Add a rectangle around the waveformviewer
                e.Graphics.DrawRectangle(Pens.SlateBlue, .Left - 1, .Top - 1, .Width + 1, .Height + 1)
            End With

            With CtrlPlaylist1 'Add a rectangle around the playlist
                e.Graphics.DrawRectangle(Pens.RoyalBlue, .Left - 1, .Top - 1, .Width + 1, .Height + 1)
            End With
        End With
    End Sub
    ''' <summary>
    ''' On first show the playlist is refreshed and the library scan for new files starts.
    ''' lblmlError appears when no stem model is loaded. tmrMoveForm then starts recording the form
    ''' rectangle that frmPlayer_Move compares against.
    ''' </summary>
    Private Sub frmPlayer_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown
        Me.CtrlPlaylist1.UpdateList()
        frmAudioLibraryOBJ.ScanNewFiles()
        If mlModel_stems Is Nothing Then lblmlError.Visible = True
        tmrMoveForm.Enabled = True
    End Sub
    ''' <summary>
    ''' The temporary file name is stored in ApplicationClass.BannerFile before the download starts,
    ''' because BannerDownloaded reads it later. An exception while starting the download is
    ''' swallowed, so no banner appears.
    ''' </summary>
    Private Sub DownloadBannerFile()
        Try
            ApplicationClass.BannerFile = IO.Path.GetTempFileName
            Dim wc As New WebClient
            wc.DownloadFileAsync(New Uri(My.Settings.BannerURL), ApplicationClass.BannerFile)
            AddHandler wc.DownloadFileCompleted, AddressOf BannerDownloaded
        Catch ex As Exception

        End Try
    End Sub
    Private Sub TimerWelcome_Tick(sender As Object, e As EventArgs) Handles TimerWelcome.Tick
        ' The timer turns itself off first, so each enabling of TimerWelcome starts exactly one
        ' download.
        TimerWelcome.Enabled = False
        DownloadBannerFile()
    End Sub
    ''' <summary>
    ''' Parses marker comments in the downloaded page. The display line gives one option digit. The
    ''' WinSize line gives the banner size as WIDTHxHEIGHT. Any exception, including a non-numeric
    ''' size, ends the handler without showing a banner.
    ''' </summary>
    Private Sub BannerDownloaded(sender As Object, e As AsyncCompletedEventArgs)
        Try
            Dim BannerDisplayOptions As Integer
            Dim bWidth As Integer
            Dim bHeight As Integer
            ' A file with no marker lines leaves BannerDisplayOptions at 0, and the Select below
            ' never shows the banner for 0.
            For Each ln In System.IO.File.ReadAllLines(ApplicationClass.BannerFile)
                If Strings.Left(ln, 13) = "<!-- display:" Then
                    ' The marker "<!-- display:" is 13 characters, so Chars(13) is the first
                    ' character after it. Val gives 0 for a non-digit.
                    BannerDisplayOptions = Val(ln.Chars(13))
                End If

                If Strings.Left(ln, 13) = "<!-- WinSize:" Then
                    ' For the line "<!-- WinSize:400x300 -->", the text from position 14 is
                    ' "400x300". The space after it is at position 21, so Mid takes 21-14=7
                    ' characters and Split gives 400 and 300.
                    Dim SpaceLoc = InStr(14, ln, " ")
                    If SpaceLoc > 0 Then
                        Dim Sp() = Split(Mid(ln, 14, SpaceLoc - 14), "x")
                        bWidth = Sp(0)
                        bHeight = Sp(1)
                        ' Exit For ends the scan at the size line, so a display line placed after
                        ' it is never read.
                        Exit For
                    End If
                End If
            Next

            'Determine if we need to show the banner
            Dim DisplayBanner = False

            ' Option 1 shows the banner only when App.LastRun has a different day-of-year than
            ' today. Option 2 always shows it. Any other value never shows it.
            Select Case BannerDisplayOptions
                Case 1 'Once per day
                    If App.LastRun.DayOfYear <> Now.DayOfYear Then
                        DisplayBanner = True
                    End If
                Case 2 'All the time
                    DisplayBanner = True
            End Select

            ' When user_Class.Global_RegVersion is True, the banner also needs App.AllowBanners.
            ' Otherwise the display option alone decides.
            If user_Class.Global_RegVersion Then DisplayBanner = DisplayBanner And App.AllowBanners

            If DisplayBanner Then
                ' The client area is 20 pixels taller than the browser, which gets exactly
                ' bHeight. A 400x300 banner gives a 400x320 window.
                Dim frmBnr As New frmBanner With {.ClientSize = New Size(bWidth, bHeight + 20)}
                frmBnr.WebBrowser1.Height = bHeight

                ' The banner is shown from its own address, not from the downloaded copy, so it
                ' does not get a local file's rights.
                frmBnr.WebBrowser1.Navigate(My.Settings.BannerURL)
                frmBnr.ShowDialog(Me)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' EQCollection holds the music EQ presets read from disk. It is shared by the preset menu,
    ''' preset saving and LoadPresets.
    ''' </summary>
    Dim EQCollection As New EQCollectionClass
    Dim CurTimePos As Double = 0
    ''' <summary>
    ''' These flags are read here to decide two things: whether slider changes reach the project,
    ''' and whether newly opened files start playing.
    ''' </summary>
    Public IsPlaying As Boolean = False
    Public IsRecording As Boolean = False
    ''' <summary>
    ''' fPos is taken before appending, so it is the index of the first new file. With 5 items and 3
    ''' added, the new files sit at 5 to 7 and item 5 is played.
    ''' </summary>
    Public Sub AddToList(ByVal Files() As String, PlayFirstItem As Boolean)
        Dim fPos = CtrlPlaylist1.TotalItems
        CtrlPlaylist1.AddFilesToEndOfList(Files, -1)
        If PlayFirstItem Then
            CtrlPlaylist1.SelectAndPlayItem(fPos)
        End If
    End Sub
    ''' <summary>
    ''' Same indexing as the file-name overload, but for library entries.
    ''' </summary>
    Public Sub AddToList(ByVal FileList As List(Of AudioLibraryFileHolder), PlayFirstItem As Boolean)
        Dim fPos = CtrlPlaylist1.TotalItems
        CtrlPlaylist1.AddFilesToEndOfList(FileList)

        If PlayFirstItem Then
            CtrlPlaylist1.SelectAndPlayItem(fPos)
        End If
    End Sub
    Public Sub ClearPlaylist()
        CtrlPlaylist1.ClearPlaylist()
    End Sub
#Region "Playlist"
    Private Sub btnShowLibrary_Click(sender As Object, e As System.EventArgs) Handles btnShowLibrary.Click
        ShowLibrary_Click(Nothing, Nothing)
    End Sub

    Private Sub CtrlPlaylist1_AddFilesClicked() Handles CtrlPlaylist1.AddFilesClicked
        btnOpen_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Playback stops before the save prompt. If SaveProject_Continue returns False, the
    ''' current project and playlist selection stay as they are.
    ''' </summary>
    Private Sub CtrlPlaylist1_ItemDoubleClicked(ByVal Item As ctrlPlaylist.MusicFileItem) Handles CtrlPlaylist1.ItemDoubleClicked

        StopPlaybackOrRecording()
        If SaveProject_Continue() Then
            ' The player is freed before the project reference is dropped, so the old stream
            ' is released and not left to the garbage collector.
            Project.Player.Free()
            Project = Nothing
            ' LoadCreateDefaultProject throws if a project is still open, which is why Project is
            ' cleared just before it.
            Me.LoadCreateDefaultProject(Item.FilePath)
            ' A song that can't be loaded leaves an empty project, as New project does.
            If Project Is Nothing Then CreateNewProject()
            ' The newly loaded project starts unchanged, so the next song switch does not
            ' prompt to save it.
            Project.FileChanged = False

            Me.BtnPlay_Click(Nothing)
            ' The active item changes only after play is started.
            CtrlPlaylist1.ActiveFile = Item

        End If
    End Sub

    ''' <summary>
    ''' OpenFileDialog1_OkPressed is reset before the dialog and set only by the FileOk handler. So
    ''' files are added only when the user confirms. While playing, files are appended without
    ''' interrupting. Otherwise playback stops and the first added file plays.
    ''' </summary>
    Private Sub CtrlPlaylist1_AddPlaylistClicked() Handles CtrlPlaylist1.AddPlaylistClicked
        OpenFileDialog1.AddExtension = True
        OpenFileDialog1.DefaultExt = "m3u"
        OpenFileDialog1.Filter = "Playlists|*.pls;*.m3u|All files|*.*"
        OpenFileDialog1_OkPressed = False
        OpenFileDialog1.RestoreDirectory = True
        OpenFileDialog1.CheckFileExists = True
        OpenFileDialog1.CheckPathExists = True
        OpenFileDialog1.Multiselect = True
        OpenFileDialog1.ShowDialog()
        ' The form stays disabled through the list update and the 200 ms wait, then is re-enabled
        ' and focused.
        Me.Enabled = False
        If OpenFileDialog1.FileName <> "" And OpenFileDialog1_OkPressed Then
            If IsPlaying Then
                AddToList(OpenFileDialog1.FileNames, False)
            Else
                StopPlaybackOrRecording()
                AddToList(OpenFileDialog1.FileNames, True)
            End If
        End If
        Wait(200)
        Me.Enabled = True
        Me.Focus()
    End Sub

#End Region
#Region "EQ"
    ''' <summary>
    ''' A right click puts the slider back to 0. The ValueChanged handler then applies that value to
    ''' the project like any other change.
    ''' </summary>
    Private Sub trkEQ1_MouseUp(sender As Object, e As MouseEventArgs) Handles trkEQ1.MouseUp, trkEQ2.MouseUp, trkEQ3.MouseUp, trkEQ4.MouseUp, trkEQ5.MouseUp, TrkGain.MouseUp
        If e.Button = MouseButtons.Right Then
            DirectCast(sender, TrackBar).Value = 0
        End If
    End Sub

    Private Sub TrackBar1_Scroll(sender As Object, e As EventArgs) Handles TrkGain.Scroll, trkEQ1.Scroll, trkEQ2.Scroll, trkEQ3.Scroll, trkEQ4.Scroll, trkEQ5.Scroll
        ' The EQ bands exist only from playback on; Play sets IsPlaying, then applies the sliders with ApplyCurEQ.
        If Project Is Nothing OrElse Project.MusicFile = "" OrElse Not (IsPlaying Or IsRecording) Then Exit Sub
        With DirectCast(sender, TrackBar)
            ' TrkGain sets the player gain in dB. Every other slider writes MusicFX.EQ at the
            ' index held in its Tag, so each EQ slider's Tag must hold its band index.
            If sender Is TrkGain Then
                Project.Player.MusicGain_dB = .Value
                Exit Sub
            End If
            Project.MusicFX.EQ(.Tag) = .Value
        End With
    End Sub

    ''' <summary>
    ''' Forwarding ValueChanged means changes made in code also reach the project: preset selection,
    ''' right-click reset and ApplyCurEQ.
    ''' </summary>
    Private Sub trkEQ1_ValueChanged(sender As Object, e As EventArgs) Handles trkEQ1.ValueChanged, trkEQ2.ValueChanged, trkEQ3.ValueChanged, trkEQ4.ValueChanged, trkEQ5.ValueChanged, TrkGain.ValueChanged
        TrackBar1_Scroll(sender, Nothing)
    End Sub

    ''' <summary>
    ''' Presets are re-read from disk each time the menu opens. Items tagged "preset" from the
    ''' previous opening are removed from the top, which leaves the fixed items such as the save
    ''' entry.
    ''' </summary>
    Private Sub btnEQPreset_Click(sender As Object, e As EventArgs) Handles btnEQPreset.Click
        EQCollection.LoadPresets()

        ' The menu must keep at least one item not tagged "preset"; otherwise Items(0) fails once
        ' every preset item has been removed.
        While mnuEQPreset.Items(0).Tag = "preset"
            mnuEQPreset.Items.RemoveAt(0)
        End While

        If EQCollection.Presets.Count > 0 Then
            ' The preset matching the current six slider values is looked up. Its menu entry is
            ' checked by a case-insensitive name comparison.
            Dim peq As String = EQCollection.GetCurrentPresetName(trkEQ1.Value, trkEQ2.Value, trkEQ3.Value, trkEQ4.Value, trkEQ5.Value, TrkGain.Value)
            Dim menus(EQCollection.Presets.Count - 1) As ToolStripItem
            Dim i = 0

            For Each it In EQCollection.Presets
                Dim mnu As New ToolStripMenuItem(it.Name)
                AddHandler mnu.Click, AddressOf mnuPresetItem_Click
                mnu.Tag = "preset"
                If StrComp(peq, it.Name, CompareMethod.Text) = 0 Then mnu.Checked = True
                menus(i) = mnu
                i += 1
            Next

            ' Inserting at index 0 in reverse order keeps the collection order. For presets A, B,
            ' C, inserting C, then B, then A leaves A, B, C at the top.
            For x = i - 1 To 0 Step -1
                mnuEQPreset.Items.Insert(0, menus(x))
            Next
        End If

        mnuEQPreset.Show(Me, PointToClient(Cursor.Position))


    End Sub

    ''' <summary>
    ''' Setting each slider fires ValueChanged, so a preset reaches the project only while playing
    ''' or recording. Each preset value must lie within its slider's Minimum to Maximum, or the
    ''' TrackBar rejects it.
    ''' </summary>
    Private Sub mnuPresetItem_Click(sender As ToolStripMenuItem, e As EventArgs)
        Dim pq = EQCollection.GetPreset(sender.Text)

        If pq IsNot Nothing Then
            trkEQ1.Value = pq.Band1Gain
            trkEQ2.Value = pq.Band2Gain
            trkEQ3.Value = pq.Band3Gain
            trkEQ4.Value = pq.Band4Gain
            trkEQ5.Value = pq.Band5Gain
            TrkGain.Value = pq.Gain
        End If
    End Sub

    ''' <summary>
    ''' The dialog opens in the music EQ preset folder and saves the current six slider values under
    ''' the chosen name.
    ''' </summary>
    Private Sub mnuSavePreset_Click(sender As Object, e As EventArgs) Handles mnuSavePreset.Click

        SavePresetDialog.InitialDirectory = UTIL_GetAbsolutePath(My.Settings.JamAppMusicEQPath)
        If SavePresetDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            EQCollection.SavePreset(SavePresetDialog.FileName, trkEQ1.Value, trkEQ2.Value, trkEQ3.Value, trkEQ4.Value, trkEQ5.Value, TrkGain.Value)
        End If
    End Sub

    ''' <summary>
    ''' Replays all six sliders through the ValueChanged path. Each call passes the same guard, so
    ''' nothing is applied unless a music file is loaded and playback or recording is on.
    ''' </summary>
    Private Sub ApplyCurEQ()
        trkEQ1_ValueChanged(trkEQ1, Nothing)
        trkEQ1_ValueChanged(trkEQ2, Nothing)
        trkEQ1_ValueChanged(trkEQ3, Nothing)
        trkEQ1_ValueChanged(trkEQ4, Nothing)
        trkEQ1_ValueChanged(trkEQ5, Nothing)
        trkEQ1_ValueChanged(TrkGain, Nothing)
    End Sub
#End Region

    ''' <summary>
    ''' Calling the MouseLeave handler repaints the label in the colour for the new repeat state
    ''' without waiting for the mouse to leave.
    ''' </summary>
    Private Sub lblRepeat_Click(sender As Object, e As EventArgs) Handles lblRepeat.Click
        RepeatSong = Not RepeatSong
        picRepeat.Visible = RepeatSong
        lblRepeat_MouseLeave(Nothing, Nothing)
    End Sub

    Private Sub lblRepeat_MouseEnter(sender As Object, e As EventArgs) Handles lblRepeat.MouseEnter
        lblRepeat.ForeColor = Color.RoyalBlue
    End Sub

    ''' <summary>
    ''' Dark blue marks repeat on and gray marks it off. MouseEnter overrides this with the hover
    ''' colour.
    ''' </summary>
    Private Sub lblRepeat_MouseLeave(sender As Object, e As EventArgs) Handles lblRepeat.MouseLeave
        If RepeatSong Then
            lblRepeat.ForeColor = Color.DarkBlue
        Else
            lblRepeat.ForeColor = Color.Gray
        End If
    End Sub
    Private Sub picRepeat_Click(sender As Object, e As EventArgs) Handles picRepeat.Click
        lblRepeat_Click(Nothing, Nothing)
    End Sub
    Private Sub flatBtnNEXT_Clicked(Sender As Object) Handles flatBtnNEXT.Clicked
        CtrlPlaylist1.JumpToNextItem()
    End Sub
#Region "Balance and Tempo"
    ''' <summary>
    ''' The slider value divided by 100 and held within -1 to 1 becomes Project.Balance.
    ''' ScrollBars_LoadMode stops the write while values are being loaded, but the label still
    ''' updates.
    ''' </summary>
    Private Sub hscrollBalance_Scroll(sender As Object, e As ScrollEventArgs) Handles hscrollBalance.Scroll
        If Not ScrollBars_LoadMode AndAlso Project IsNot Nothing Then
            Project.Balance = UTIL_FixValue(hscrollBalance.Value / 100.0#, -1, 1)
        End If
        Dim vSliderPos As Integer = hscrollBalance.Value
        ' A value of -37 shows "37% L", 5 shows "5% R", and anything from -4 to 4 shows "Center".
        If vSliderPos > 100 Then
            Label31.Text = "100% R"
        ElseIf vSliderPos <= -5 Then
            Label31.Text = Abs(hscrollBalance.Value) & "% L"
        ElseIf vSliderPos >= 5 Then
            Label31.Text = hscrollBalance.Value & "% R"
        Else
            Label31.Text = "Center"
        End If
    End Sub

    Private Sub ResetToolStripMenuItem_Click(sender As Object, e As EventArgs)
        DirectCast(sender, HScrollBar).Value = 0
    End Sub

    ''' <summary>
    ''' The three ValueChanged handlers pass Nothing to the Scroll handlers. This lets reset buttons
    ''' and loading go through the same path as dragging.
    ''' </summary>
    Private Sub HScrollPitch_ValueChanged(sender As Object, e As EventArgs) Handles HScrollPitch.ValueChanged
        HScrollPitch_Scroll(Nothing, Nothing)
    End Sub

    Private Sub HScrollTempo_ValueChanged(sender As Object, e As EventArgs) Handles HScrollTempo.ValueChanged
        HScrollTempo_Scroll(Nothing, Nothing)
    End Sub

    Private Sub hscrollBalance_ValueChanged(sender As Object, e As EventArgs) Handles hscrollBalance.ValueChanged
        hscrollBalance_Scroll(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Setting a scroll bar to 0 fires its ValueChanged handler, which writes the reset value to
    ''' the project.
    ''' </summary>
    Private Sub btnReset_Click(sender As Object, e As EventArgs) Handles btnResetTempo.Click, btnResetPitch.Click, btnResetBalance.Click
        If sender Is btnResetBalance Then
            hscrollBalance.Value = 0
        End If
        If sender Is btnResetPitch Then
            HScrollPitch.Value = 0
        End If
        If sender Is btnResetTempo Then
            HScrollTempo.Value = 0
        End If
    End Sub
#End Region
    Private Sub btnResetPitch_Click(sender As Object, e As EventArgs)

    End Sub
    ''' <summary>
    ''' Playback or recording stops first. A new frmConfig is created on every click and shown
    ''' modeless with this form as owner.
    ''' </summary>
    Private Sub btnOptions_Click(sender As Object, e As EventArgs) Handles btnOptions.Click, SettingsToolStripMenuItem.Click
        If IsPlaying Or IsRecording Then
            StopPlaybackOrRecording()
        End If

        frmConfigOBJ = New frmConfig
        frmConfigOBJ.Show(Me)

    End Sub

    Private Sub lblAppTitle_Click(sender As Object, e As EventArgs) Handles lblAppTitle.Click, AboutToolStripMenuItem.Click
        ShowAboutBox()
    End Sub

    Private Sub Lblhelp_MouseEnter(sender As Object, e As EventArgs) Handles lblhelp.MouseEnter
        lblhelp.ForeColor = Color.RoyalBlue
    End Sub

    Private Sub lblhelp_MouseLeave(sender As Object, e As EventArgs) Handles lblhelp.MouseLeave
        lblhelp.ForeColor = SystemColors.ControlText
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        System.Diagnostics.Process.Start("http://www.vendor.example")
    End Sub

    Private Sub lblhelp_Click(sender As Object, e As EventArgs) Handles lblhelp.Click
        mnuHelp.Show(Me, PointToClient(Cursor.Position))
    End Sub

    ''' <summary>
    ''' Process.Start opens the help file with its associated program. Any failure, such as a
    ''' missing file, only beeps.
    ''' </summary>
    Private Sub mnuHelp1_Click(sender As Object, e As EventArgs) Handles mnuHelp1.Click, HelpToolStripMenuItem.Click
        Try
            System.Diagnostics.Process.Start(UTIL_GetAbsolutePath(My.Settings.HelpFile))
        Catch ex As Exception
            Beep()
        End Try
    End Sub

    ''' <summary>
    ''' The shortcuts page is expected in the same folder as the configured help file.
    ''' </summary>
    Private Sub mnuKeyb1_Click(sender As Object, e As EventArgs) Handles mnuKeyb1.Click
        Try
            System.Diagnostics.Process.Start(IO.Path.GetDirectoryName(UTIL_GetAbsolutePath(My.Settings.HelpFile)) & "\keyboard-shortcuts.html")
        Catch ex As Exception
            Beep()
        End Try
    End Sub

    Private Sub mnuVideo1_Click(sender As Object, e As EventArgs) Handles mnuVideo1.Click
        Try
            System.Diagnostics.Process.Start(IO.Path.GetDirectoryName(UTIL_GetAbsolutePath(My.Settings.HelpFile)) & "\JamApp Overview.avi")
        Catch ex As Exception
            Beep()
        End Try
    End Sub

    Private Sub mnuVideo2_Click(sender As Object, e As EventArgs) Handles mnuVideo2.Click
        Try
            System.Diagnostics.Process.Start(IO.Path.GetDirectoryName(UTIL_GetAbsolutePath(My.Settings.HelpFile)) & "\Stereo balance.avi")
        Catch ex As Exception
            Beep()
        End Try
    End Sub

    ''' <summary>
    ''' Every key previewed by CtrlGradientFrame1 beeps.
    ''' </summary>
    Private Sub CtrlGradientFrame1_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles CtrlGradientFrame1.PreviewKeyDown
        Beep()
    End Sub

    ''' <summary>
    ''' Arrow keys are normally used by the focused control for navigation. Catching them here sends
    ''' them to frmPlayer_KeyDown whatever has focus. Returning True keeps the control from also
    ''' acting on them.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
        Select Case keyData
            Case Keys.Left, Keys.Right, Keys.Up, Keys.Down

                Dim e As New KeyEventArgs(keyData)
                frmPlayer_KeyDown(Nothing, e)
                Return True
        End Select
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    ''' <summary>
    ''' The form's Tag serves as the topmost flag: Nothing means normal, and "Top" means topmost.
    ''' </summary>
    Private Sub btnTopMost_Click(sender As Object, e As EventArgs) Handles btnTopMost.Click
        If Tag Is Nothing Then
            MakeTopMost()
            Tag = "Top"
        Else
            MakeNormal()
            Tag = Nothing
        End If
    End Sub

    ''' <summary>
    ''' PrevFormRect still holds the form's place before this move. If the library window touches
    ''' that rectangle grown by 10 pixels on each side, the library is shifted by the same amount,
    ''' so a docked library follows the player.
    ''' </summary>
    Private Sub frmPlayer_Move(sender As Object, e As EventArgs) Handles Me.Move
        Dim ClientRec As Rectangle = PrevFormRect
        ClientRec.X = PrevFormRect.X - 10
        ClientRec.Y = PrevFormRect.Y - 10
        ClientRec.Width = PrevFormRect.Width + 20
        ClientRec.Height = PrevFormRect.Height + 20

        Dim LibraryRec = frmAudioLibraryOBJ.ClientRectangle
        LibraryRec.Location = frmAudioLibraryOBJ.Location

        If ClientRec.IntersectsWith(LibraryRec) Then
            Dim formloc = PrevFormRect.Location
            Dim locthis = Me.Location
            Dim locLib = frmAudioLibraryOBJ.Location
            ' Moving from (100,100) to (130,90) gives XDiff=-30 and YDiff=10, so the library moves
            ' 30 right and 10 up.
            Dim XDiff = formloc.X - locthis.X
            Dim YDiff = formloc.Y - locthis.Y
            locLib.X = locLib.X - XDiff
            locLib.Y = locLib.Y - YDiff
            frmAudioLibraryOBJ.Location = locLib

        End If
        ' PrevFormRect is refreshed at once, so the next Move measures from this position.
        tmrMoveForm_Tick(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' The timer keeps PrevFormRect matching the form's location and client size. Any exception
    ''' leaves the previous value in place.
    ''' </summary>
    Private Sub tmrMoveForm_Tick(sender As Object, e As EventArgs) Handles tmrMoveForm.Tick
        Try
            PrevFormRect = Me.ClientRectangle
            PrevFormRect.Location = Me.Location
        Catch ex As Exception

        End Try
    End Sub
    Private Sub frmPlayer_ResizeBegin(sender As Object, e As EventArgs) Handles Me.ResizeBegin
        SetResizing(True)
    End Sub

    Private Sub frmPlayer_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        SetResizing(False)
        Invalidate(True)
    End Sub

    ''' <summary>
    ''' The bypass flag is the inverse of the checkbox. Nothing is stored while no project is open.
    ''' </summary>
    Private Sub chkEnableStemSeparation_CheckedChanged(sender As Object, e As EventArgs) Handles chkEnableStemSeparation.CheckedChanged
        If Project Is Nothing Then Exit Sub
        Project.StemSeparationBypass = Not chkEnableStemSeparation.Checked
    End Sub

#Region "Stem Separation"
    Private Sub frmPlayer_Resize(sender As Object, e As EventArgs) Handles Me.Resize

    End Sub
    ''' <summary>
    ''' The slider's Tag is the stem index: 0 voice, 1 drums, 2 bass, 3 other. The level is
    ''' Value/Maximum as a Double from 0 to 1. With Maximum 100 and voice at 50, the level is 0.5,
    ''' the total is 3.5, and separation is turned on.
    ''' </summary>
    Private Sub trkStem_Scroll(sender As Object, e As EventArgs) Handles trkInstVoice.Scroll, trkInstOther.Scroll, trkInstDrums.Scroll, trkInstBass.Scroll
        Dim trk = CType(sender, TrackBar)
        Dim trkIndex As Integer = trk.Tag
        If Project IsNot Nothing Then
            Project.StemLevel(trkIndex) = trk.Value / trk.Maximum
            Dim Total As Double = 0
            For i = 0 To 3
                Total += Project.StemLevel(i)
            Next
            ' Any stem below full level turns separation on. This handler never turns it off.
            If Total <> 4 Then chkEnableStemSeparation.Checked = True
        End If
    End Sub
    ''' <summary>
    ''' Copies the project's stem levels and other-stem balance into the controls, only when a stem
    ''' model is loaded. The controls' change handlers then write the values back to the project.
    ''' </summary>
    Private Sub ProjectEvents_ProjectCreated() Handles ProjectEvents.ProjectCreated
        If mlModel_stems IsNot Nothing Then
            ' Each level times Maximum is passed through UTIL_FixBound with 0 and Maximum before
            ' it is assigned to the slider.
            trkInstVoice.Value = UTIL_FixBound(Project.StemLevel(0) * trkInstVoice.Maximum, 0, trkInstVoice.Maximum)
            trkInstDrums.Value = UTIL_FixBound(Project.StemLevel(1) * trkInstDrums.Maximum, 0, trkInstDrums.Maximum)
            trkInstBass.Value = UTIL_FixBound(Project.StemLevel(2) * trkInstBass.Maximum, 0, trkInstBass.Maximum)
            trkInstOther.Value = UTIL_FixBound(Project.StemLevel(3) * trkInstOther.Maximum, 0, trkInstOther.Maximum)
            ' Writing back through trkStem_Scroll replaces each level with the slider's value. A
            ' level of 0.333 with Maximum 100 becomes 33 and then 0.33.
            trkStem_Scroll(trkInstVoice, Nothing)
            trkStem_Scroll(trkInstDrums, Nothing)
            trkStem_Scroll(trkInstBass, Nothing)
            trkStem_Scroll(trkInstOther, Nothing)
            ' Balance 0 checks both boxes, -1 checks only left, and any other value checks only
            ' right.
            If Project.StemBalance(3) = 0 Then
                chkStemOtherL.Checked = True
                chkStemOtherR.Checked = True
            ElseIf Project.StemBalance(3) = -1 Then
                chkStemOtherL.Checked = True
                chkStemOtherR.Checked = False
            Else
                chkStemOtherL.Checked = False
                chkStemOtherR.Checked = True
            End If
            Dim Total As Double = 0
            For i = 0 To 3
                Total += Project.StemLevel(i)
            Next
            ' Separation is turned off when all four levels are full. The balance handler is
            ' called afterwards, so a one-sided other-stem balance turns it back on.
            If Total = 4 Then chkEnableStemSeparation.Checked = False
            chkStemOtherBalance_CheckedChanged(Nothing, Nothing)
        End If
    End Sub
    Private Sub ProjectEvents_ProjectLoaded() Handles ProjectEvents.ProjectLoaded
        ' Loading a project syncs the stem controls exactly as creating one does.
        ProjectEvents_ProjectCreated()
    End Sub
#End Region
#Region "Balance"
    ''' <summary>
    ''' Both boxes checked, or both unchecked, centre the other stem at 0. Exactly one checked pans
    ''' it to -1 (left) or 1 (right) and turns separation on.
    ''' </summary>
    Private Sub chkStemOtherBalance_CheckedChanged(sender As Object, e As EventArgs) Handles chkStemOtherR.CheckedChanged, chkStemOtherL.CheckedChanged
        If Project Is Nothing Then Exit Sub
        If chkStemOtherL.Checked = chkStemOtherR.Checked Then
            Project.StemBalance(3) = 0
        Else
            chkEnableStemSeparation.Checked = True
            If chkStemOtherL.Checked Then
                Project.StemBalance(3) = -1
            Else
                Project.StemBalance(3) = 1
            End If
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Every file directly in the folder is appended, with no extension filter and no subfolders,
    ''' and nothing starts playing.
    ''' </summary>
    Public Sub LoadFilesFromFolder(ByVal folderPath As String)
        folderPath = UTIL_GetAbsolutePath(folderPath)
        AddToList(Directory.GetFiles(folderPath), False)
    End Sub
    ''' <summary>
    ''' An open default project with no file name but a music file is saved under its default name
    ''' only if it has a new recording or changes. If that save fails or no name is available, it
    ''' stops being a default project. A default project that already has a file name is saved when
    ''' changed.
    ''' </summary>
    Private Function SaveProject_Continue() As Boolean
        If Project Is Nothing Then
            Return True
        End If
        If Project.AudioLibrarySettings.IsDefaultProject And Project.ProjectFilename = "" And Project.MusicFile <> "" Then
            If Project.NewRecordingAdded Or Project.FileChanged Then
                Dim defaultProjectName = GetDefaultProjectName(Project.MusicFile)

                If defaultProjectName <> "" Then
                    If SaveProject(defaultProjectName) Then
                        Try
                            ' The library entry is looked up by the music file path. Only the file
                            ' name is stored, because LoadCreateDefaultProject joins it with
                            ' DefaultProjectPath. A missing entry is ignored and the save still
                            ' counts.
                            DirectCast(AudioLibrary.AudioFilesList(Project.MusicFile), AudioLibraryFileHolder).DefaultProjectName = Path.GetFileName(defaultProjectName)
                        Catch ex As Exception

                        End Try
                        Return True
                    Else
                        Project.AudioLibrarySettings.IsDefaultProject = False
                    End If
                Else
                    Project.AudioLibrarySettings.IsDefaultProject = False
                End If

            Else
                Return True
            End If

        ElseIf Project.AudioLibrarySettings.IsDefaultProject And Project.ProjectFilename <> "" Then
            If Project.FileChanged Then
                SaveProject(Project.ProjectFilename)
            End If
            Return True
        End If
        If Project.ProjectFilename <> "" Then
            If Project.FileChanged = False Then
                Return True
            End If
        Else 'Not opening from audio library:
            If Project.NewRecordingAdded Then
            End If
        End If

        Return True
    End Function
    ''' <summary>
    ''' Opens the song's saved default project when the library has one and it loads. Otherwise it
    ''' creates a new project for the file and marks it as default. A missing file or an unreadable
    ''' tag shows a message and leaves Project as Nothing.
    ''' </summary>
    Public Sub LoadCreateDefaultProject(ByVal AudioFilePath As String)
        If File.Exists(AudioFilePath) = False Then
            MsgBox("File not found: " & vbCrLf & AudioFilePath, MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        ' This is a precondition: callers must free and clear the current project first.
        If Project IsNot Nothing Then Throw New Exception("Calling with an open project")

        If AudioLibrary.AudioFilesList.Contains(AudioFilePath) Then
            Dim itm = DirectCast(AudioLibrary.AudioFilesList.Item(AudioFilePath), AudioLibraryFileHolder)
            'Load existing project:
            If itm.DefaultProjectName <> "" Then
                ' Dir returns an empty string when no file matches, so a project name stored in
                ' the library whose file has been deleted falls through to a new project.
                If Dir(UTIL_GetAbsolutePath(My.Settings.DefaultProjectPath) & "\" & itm.DefaultProjectName) <> "" Then
                    If LoadProject(UTIL_GetAbsolutePath(My.Settings.DefaultProjectPath) & "\" & itm.DefaultProjectName) Then
                        Exit Sub
                    End If
                End If
            End If
        Else
            Dim newItm As AudioLibraryFileHolder
            Dim tag As TagReaderClass
            Try
                ' A file not yet in the library is added to it, using an entry built from its
                ' tags.
                tag = New TagReaderClass(AudioFilePath)
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical)
                Exit Sub
            End Try
            newItm = tag.GetAudioLibraryItem()
            AudioLibrary.AddFileToList(newItm)
        End If


        CreateNewProject()

        'Load new project with audio file:

        Try
            ' Setting MusicFile starts loading the song. If it fails, the new project stays open
            ' but is not marked as the default project.
            Project.MusicFile = AudioFilePath 'Start loading project
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            Exit Sub
        End Try

        ' Marking the project as default lets SaveProject_Continue save it under the song's
        ' default project name.
        Project.AudioLibrarySettings.IsDefaultProject = True

    End Sub

    ''' <summary>
    ''' ToolStripButton6 is enabled when undo steps exist and ToolStripButton7 when redo steps
    ''' exist. Project must not be Nothing.
    ''' </summary>
    Public Sub UpdateUndoRedo()
        ToolStripButton6.Enabled = Project.UndoCount > 0
        ToolStripButton7.Enabled = Project.RedoCount > 0
    End Sub

    ''' <summary>
    ''' Voice EQ presets are "- None" and the files in the voice preset folder; music EQ presets
    ''' are the names EQCollection reads from the music preset folder.
    ''' </summary>
    Friend Sub LoadPresets()
        ' Voice presets are listed with their .xml extension. An unreadable folder leaves only the
        ' empty entry.
        ComboEQPreset.Items.Clear()
        ComboEQPreset.Items.Add(New FXEQClass().EmptyPresetName)
        Try
            For Each wFile As String In Directory.GetFiles(UTIL_GetAbsolutePath(My.Settings.FXEqPresetsPathVoice), "*.xml")
                ComboEQPreset.Items.Add(Path.GetFileName(wFile))
            Next
        Catch ex As Exception
        End Try

        ComboMusicEQ.Items.Clear()
        EQCollection.LoadPresets()
        For Each wPreset In EQCollection.Presets
            ComboMusicEQ.Items.Add(wPreset.Name)
        Next
    End Sub

    Private Sub Update_GlobalPresetsList()
        ' Global presets are listed without their extension, and the first one is selected when
        ' the list is not empty.
        ComboGlobalPresets.Items.Clear()
        Try
            For Each wFile As String In Directory.GetFiles(UTIL_GetAbsolutePath(My.Settings.GlobalPresetsPath), "*.xml")
                ComboGlobalPresets.Items.Add(Path.GetFileNameWithoutExtension(wFile))
            Next
        Catch ex As Exception
        End Try
        If ComboGlobalPresets.Items.Count > 0 Then ComboGlobalPresets.SelectedIndex = 0
    End Sub

    Private Sub UpdateMicLevel()
        ' LockMicStatusChange is True only during these two assignments. The device volume goes
        ' through UTIL_FixBound with the scroll bar's Minimum and Maximum.
        LockMicStatusChange = True
        HScrMicLevel.Value = UTIL_FixBound(PbMicX1.MicVolume, HScrMicLevel.Minimum, HScrMicLevel.Maximum)
        ChkMicMute.Checked = (PbMicX1.MicMute = pbMicX.pb_MUTE_STATE.On_Renamed)
        LockMicStatusChange = False
    End Sub

    Private Sub ShowAboutBox()
        MsgBox(AppName & " v" & AppVersion, MsgBoxStyle.Information, "About " & AppName)
    End Sub

    ''' <summary>
    ''' Works like adding a playlist but with audio file types, and without disabling the form or
    ''' waiting.
    ''' </summary>
    Private Sub btnOpen_Click(sender As Object, e As EventArgs) Handles btnOpen.Click
        OpenFileDialog1.AddExtension = True
        OpenFileDialog1.DefaultExt = "*.mp3"
        OpenFileDialog1.Filter = "Audio files|*.mp3;*.wav;*.wma;*.ogg;*.flac;*.m4a|All files|*.*"
        OpenFileDialog1_OkPressed = False
        OpenFileDialog1.RestoreDirectory = True
        OpenFileDialog1.CheckFileExists = True
        OpenFileDialog1.CheckPathExists = True
        OpenFileDialog1.Multiselect = True
        OpenFileDialog1.ShowDialog()
        If OpenFileDialog1.FileName <> "" And OpenFileDialog1_OkPressed Then
            If IsPlaying Then
                AddToList(OpenFileDialog1.FileNames, False)
            Else
                StopPlaybackOrRecording()
                AddToList(OpenFileDialog1.FileNames, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' FileOk fires only when the user confirms a choice, so this flag replaces checking the dialog
    ''' result.
    ''' </summary>
    Private Sub OpenFileDialog1_FileOk(sender As Object, e As CancelEventArgs) Handles OpenFileDialog1.FileOk
        OpenFileDialog1_OkPressed = True
    End Sub

    Private Sub SaveFileDialog1_FileOk(sender As Object, e As CancelEventArgs) Handles SaveFileDialog1.FileOk
        SaveFileDialog1_OkPressed = True
    End Sub

    Private Sub ShowLibrary_Click(sender As Object, e As EventArgs) Handles ShowLibraryToolStripMenuItem.Click
        If frmAudioLibraryOBJ.Visible Then
            frmAudioLibraryOBJ.Activate()
        Else
            ' Whenever the library is hidden, it reopens just to the right of the player, level
            ' with its top.
            frmAudioLibraryOBJ.Location = New Point(Me.Left + Me.Width, Me.Top)
            frmAudioLibraryOBJ.Show(Me)
        End If
    End Sub

    Private Sub HScrollPitch_Scroll(sender As Object, e As ScrollEventArgs) Handles HScrollPitch.Scroll
        ' The slider value is divided by 10, so 25 becomes 2.5. Project must exist unless
        ' ScrollBars_LoadMode is on.
        If Not ScrollBars_LoadMode Then Project.Pitch = HScrollPitch.Value / 10
    End Sub

    Private Sub HScrollTempo_Scroll(sender As Object, e As ScrollEventArgs) Handles HScrollTempo.Scroll
        ' Tempo takes the slider value unchanged. Like pitch, it needs a project outside load
        ' mode.
        If Not ScrollBars_LoadMode Then Project.Tempo = HScrollTempo.Value
    End Sub

    ''' <summary>
    ''' Left and Right step back and forward, Up and Down go to the previous and next song, Space
    ''' plays or stops. ProcessCmdKey sends the arrow keys here.
    ''' </summary>
    Private Sub frmPlayer_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            ' Stepping is skipped while its button is disabled. Changing songs is skipped while
            ' recording.
            Case Keys.Left : If flatBtnBACK.Enabled Then BtnBack_Click(Nothing)
            Case Keys.Right : If flatBtnFORWARD.Enabled Then BtnForward_Click(Nothing)
            Case Keys.Up : If Not IsRecording Then CtrlPlaylist1.JumpToPreviousItem()
            Case Keys.Down : If Not IsRecording Then CtrlPlaylist1.JumpToNextItem()
            Case Keys.Space : BtnPlay_Click(Nothing)
            ' Other keys leave before Handled is set, so they reach the focused control as usual.
            Case Else : Exit Sub
        End Select
        e.Handled = True
        e.SuppressKeyPress = True
    End Sub

End Class
