''' <summary>
''' Startup and shutdown for the player application, with EQ preset handling alongside. Main creates
''' the working folders, moves the current directory to the DLL folder, loads the snapshot cache and
''' settings, tries to load the stem separation model, and then places the player and library forms
''' from saved settings. It then fills the playlist from command-line files, the default playlist or
''' the demo folder, and loads the audio library. UnloadApp does the reverse: it writes settings,
''' library, playlist and snapshot cache back to the same paths. The module-level fields are the
''' shared state that both routines and the forms read. EQCollectionClass keeps EQ presets read from
''' XML files and can match a set of gains to a preset name.
''' </summary>
Module Module1
    Public Const AppName As String = "JamApp"
    Public Const AppVersion As String = "1.2"
    ''' <summary>
    ''' Marks a saved form position or size as absent, so the code leaves that form property as it
    ''' is instead of applying a saved value.
    ''' </summary>
    Public Const NullVal As Integer = Integer.MinValue
    Public ClosingApplicationFlag As Boolean
    Public AudioLibrary As New AudioLibraryClass
    Public App As New ApplicationClass
    Public StartUpFormOBJ As StartUpForm
    Public frmPlayerOBJ As frmPlayer
    Public frmAudioLibraryOBJ As New frmAudioLibrary
    Public SnapshotManager As New SnapshotManager
    ''' <summary>
    ''' Left as Nothing when the model fails to load, with the reason kept in
    ''' mlModel_stemErrorMessage, so other code can test for Nothing before using it.
    ''' </summary>
    Public mlModel_stems As AIStreamEngine.ML.OpenVINOModelWrapper 'stem separation model
    Public mlModel_stemErrorMessage As String

    Public Sub Main()
        ' Each folder failure shows the path and leaves Main before any form or setting is
        ' touched.
        If CreateWorkDir(UTIL_GetAbsolutePath(My.Settings.DefaultProjectPath)) = False Then
            MsgBox("Error creating default projects folder: " & vbNewLine & UTIL_GetAbsolutePath(My.Settings.DefaultProjectPath))
            Exit Sub
        End If
        If CreateWorkDir(UTIL_GetAbsolutePath(My.Settings.DefaultProjectAudioPath)) = False Then
            MsgBox("Error creating default projects audio folder: " & vbNewLine & UTIL_GetAbsolutePath(My.Settings.DefaultProjectAudioPath))
            Exit Sub
        End If
        If CreateWorkDir(UTIL_GetAbsolutePath(My.Settings.GlobalPresetsPath)) = False Then
            MsgBox("Error creating presets folder: " & vbNewLine & UTIL_GetAbsolutePath(My.Settings.GlobalPresetsPath))
            Exit Sub
        End If


        'set dir to the dll path so we can find the binary dependencies
        Dim DllPath As String = UTIL_GetAbsolutePath(My.Settings.DllPath)
        If IO.Directory.Exists(DllPath) Then
            My.Computer.FileSystem.CurrentDirectory = DllPath
        Else
            ' End stops the whole process at once, unlike the Exit Sub used for folder errors.
            MsgBox("Can't find DLL path")
            End
        End If



        If CreateWorkDir(UTIL_GetAbsolutePath(My.Settings.SnapshotCachePath)) = False Then
            MsgBox("Error creating Snapshot cache folder: " & vbNewLine & UTIL_GetAbsolutePath(My.Settings.SnapshotCachePath))
            Exit Sub
        End If

        SnapshotManager.LoadCache(UTIL_GetAbsolutePath(My.Settings.SnapshotCachePath) & "\cache.xml")

        App.LoadSettings()
        App.Init(False)

        Try
            mlModel_stems = New AIStreamEngine.ML.OpenVINOModelWrapper
            Dim tfModel As New AIStreamEngine.DataFlow.TensorFlowModelStream
            ' The wrapper's own error message is copied before the reference is cleared. Startup
            ' continues without the model either way.
            If tfModel.Init(mlModel_stems, False) = False Then
                mlModel_stemErrorMessage = mlModel_stems.errorMessage
                mlModel_stems = Nothing
            End If
        Catch ex As Exception
            ' Any exception is reported with this fixed text instead of the wrapper's message.
            mlModel_stemErrorMessage = "Error loading Stem separation model"
            mlModel_stems = Nothing
        End Try


        ' The saved position goes through UTIL_FixValue with the bounds 0 and the working area
        ' minus 100. On a 1920-wide working area, those bounds are 0 and 1820.
        If App.PlayerFormSettings.Left <> NullVal Then frmPlayerOBJ.Left = UTIL_FixValue(App.PlayerFormSettings.Left, 0, My.Computer.Screen.WorkingArea.Width - 100)
        If App.PlayerFormSettings.Top <> NullVal Then frmPlayerOBJ.Top = UTIL_FixValue(App.PlayerFormSettings.Top, 0, My.Computer.Screen.WorkingArea.Height - 100)

        'set EQ values
        frmPlayerOBJ.trkEQ1.Value = App.EQBand1Gain
        ' The saved gains are copied onto the controls before Init runs.
        frmPlayerOBJ.trkEQ2.Value = App.EQBand2Gain
        frmPlayerOBJ.trkEQ3.Value = App.EQBand3Gain
        frmPlayerOBJ.trkEQ4.Value = App.EQBand4Gain
        frmPlayerOBJ.trkEQ5.Value = App.EQBand5Gain
        frmPlayerOBJ.TrkGain.Value = App.EQGain


        frmPlayerOBJ.Init()

        Dim JumpToNext As Boolean = False
        Dim JumpPath As String = ""
        'check command line for important data
        For Each cmdObj In My.Application.CommandLineArgs
            ' Only the first argument is kept. JumpPath serves just as a sign that there was at
            ' least one argument.
            If JumpPath = "" Then JumpPath = cmdObj
        Next

        'check any files passed as arguments on startup
        CreateNewProject()
        ' If every argument is blank after Trim, nothing is added, JumpToNext stays False, and the
        ' default playlist is not loaded either.
        If JumpPath <> "" Then
            Dim lst As New List(Of String)
            For Each cmdObj In My.Application.CommandLineArgs
                Dim path As String = Trim(cmdObj)
                If path <> "" Then lst.Add(path)
            Next
            If lst.Count > 0 Then
                ' All non-blank arguments are appended. Playback moves to them only at the end of
                ' Main, after the library has loaded.
                frmPlayerOBJ.CtrlPlaylist1.AddFilesToEndOfList(lst.ToArray, -1)
                JumpToNext = True
            End If
        Else
            Dim DefaultPlaylistPath As String = UTIL_GetAbsolutePath(My.Settings.DefaultPlaylist)
            If IO.File.Exists(DefaultPlaylistPath) Then
                frmPlayerOBJ.CtrlPlaylist1.LoadPlaylist(DefaultPlaylistPath)
            Else
                'no default playlist.. load some files from demo folder..
                frmPlayerOBJ.LoadFilesFromFolder(My.Settings.DemoFolder)
            End If
        End If

        ' When the library form should stay hidden, it is made visible and then hidden at once, so
        ' it is still created and loaded.
        If App.AudioLibraryFormSettings.Visible Then frmAudioLibraryOBJ.Show(frmPlayerOBJ) Else frmAudioLibraryOBJ.Visible = True : frmAudioLibraryOBJ.Hide()
        ' With no saved position, the library form is placed to the right of the player form and
        ' aligned to its top.
        If App.AudioLibraryFormSettings.Left <> NullVal Then frmAudioLibraryOBJ.Left = UTIL_FixValue(App.AudioLibraryFormSettings.Left, 0, My.Computer.Screen.WorkingArea.Width - 100) Else frmAudioLibraryOBJ.Left = frmPlayer.Left + frmPlayer.Width
        If App.AudioLibraryFormSettings.Top <> NullVal Then frmAudioLibraryOBJ.Top = UTIL_FixValue(App.AudioLibraryFormSettings.Top, 0, My.Computer.Screen.WorkingArea.Height - 100) Else frmAudioLibraryOBJ.Top = frmPlayer.Top
        If App.AudioLibraryFormSettings.Width <> NullVal Then frmAudioLibraryOBJ.Width = UTIL_FixValue(App.AudioLibraryFormSettings.Width, 100, My.Computer.Screen.WorkingArea.Width)
        If App.AudioLibraryFormSettings.Height <> NullVal Then frmAudioLibraryOBJ.Height = UTIL_FixValue(App.AudioLibraryFormSettings.Height, 100, My.Computer.Screen.WorkingArea.Height)

        ' Pending window messages are handled before the resize handler is called directly with
        ' empty arguments.
        Application.DoEvents()
        frmAudioLibraryOBJ.frmAudioLibrary_Resize(Nothing, Nothing)
        'enough init..
        AudioLibrary.SetScanDirs(App.LibraryScanFolders)
        ' The setting is rewritten from the library's own scan list, so the stored text matches
        ' what SetScanDirs accepted.
        App.LibraryScanFolders = AudioLibrary.GetScanDirsString

        'load file library
        AudioLibrary.LoadFromFile(UTIL_GetAbsolutePath(My.Settings.LibraryDataFile))

        'update UI
        frmAudioLibraryOBJ.UpdateFileListView(Nothing)
        frmAudioLibraryOBJ.pvAudioLibrary = AudioLibrary

        'attempt docking
        Application.DoEvents()
        If JumpToNext = True Then frmPlayerOBJ.CtrlPlaylist1.JumpToNextItem()

        frmAudioLibraryOBJ.Debug_SelectDefaultItem()
    End Sub


    ''' <summary>
    ''' Writes everything back to the same paths Main read from, so the next start picks up this
    ''' session's state.
    ''' </summary>
    Public Sub UnloadApp()
        App.SaveSettings()

        'save library
        AudioLibrary.SaveToFile(UTIL_GetAbsolutePath(My.Settings.LibraryDataFile), App.ClearLibraryItems)

        'save playlist
        Dim DefaultPlaylistPath As String = UTIL_GetAbsolutePath(My.Settings.DefaultPlaylist)
        frmPlayerOBJ.CtrlPlaylist1.SaveM3UList(DefaultPlaylistPath)

        'save snapshot cache
        SnapshotManager.SaveCache(UTIL_GetAbsolutePath(My.Settings.SnapshotCachePath) & "\cache.xml")

        'clear temp files
        If ApplicationClass.BannerFile <> "" Then
            Try
                IO.File.Delete(ApplicationClass.BannerFile)
            Catch ex As Exception

            End Try
        End If

    End Sub


    Private Function CreateWorkDir(wPath As String) As Boolean
        'creates a directory
        If Dir(wPath, FileAttribute.Directory) <> "" Then
            If (GetAttr(wPath) And FileAttribute.Normal) = 0 Then
                'OK
            Else
                Try
                    MkDir(wPath)
                Catch err As Exception
                    Return False
                End Try
            End If
        Else
            Try
                MkDir(wPath)
            Catch err As Exception
                Return False
            End Try

        End If
        Return True
    End Function


End Module

''' <summary>
''' Presets are filled only by LoadPresets, one entry per readable XML file in the EQ preset folder.
''' </summary>
Public Class EQCollectionClass
    Public Presets As New List(Of EQPresetClass)
    Public Class EQPresetClass
        Public Band1Gain, Band2Gain, Band3Gain, Band4Gain, Band5Gain, Gain As Double
        ''' <summary>
        ''' The name is not stored in the file; LoadPresets sets it from the file name.
        ''' </summary>
        <Xml.Serialization.XmlIgnore()>
        Public Name As String
    End Class

    Public Function GetCurrentPresetName(ByVal Band1Gain As Double, ByVal Band2Gain As Double, ByVal Band3Gain As Double, ByVal Band4Gain As Double, ByVal Band5Gain As Double, ByVal Gain As Double) As String
        For Each psInstance In Presets
            ' Gains are compared with exact Double equality. The first match in folder listing
            ' order wins, and the result is an empty string when none match.
            If psInstance.Band1Gain = Band1Gain And psInstance.Band2Gain = Band2Gain And psInstance.Band3Gain = Band3Gain AndAlso psInstance.Band4Gain = Band4Gain And psInstance.Band5Gain = Band5Gain And psInstance.Gain = Gain Then
                Return psInstance.Name
            End If
            psInstance = Nothing
        Next
        Return ""
    End Function

    ''' <summary>
    ''' The saved preset is not added to Presets. It appears only after LoadPresets reads the folder
    ''' again, and only if FilePath lies in that folder.
    ''' </summary>
    Public Function SavePreset(ByVal FilePath As String, ByVal Band1Gain As Double, ByVal Band2Gain As Double, ByVal Band3Gain As Double, ByVal Band4Gain As Double, ByVal Band5Gain As Double, ByVal Gain As Double) As Boolean
        Dim psInstance As New EQPresetClass
        psInstance.Band1Gain = Band1Gain
        psInstance.Band2Gain = Band2Gain
        psInstance.Band3Gain = Band3Gain
        psInstance.Band4Gain = Band4Gain
        psInstance.Band5Gain = Band5Gain
        psInstance.Gain = Gain
        Return SerializeOBJ_ToFile(FilePath, psInstance)
    End Function

    Public Function LoadPresets() As Boolean
        ' The list is cleared first, so a folder that cannot be read leaves it empty.
        Presets.Clear()
        'read all xml files in the music eq preset folder
        Dim Files() As String
        Try
            Files = IO.Directory.GetFiles(UTIL_GetAbsolutePath(My.Settings.JamAppMusicEQPath), "*.xml", IO.SearchOption.TopDirectoryOnly)
        Catch ex As Exception
            Return False
        End Try
        For Each fInstance In Files
            Dim psInstance As New EQPresetClass
            ' Files that fail to deserialize are skipped silently, and the result is still True.
            If DeSerializeOBJ_FromFile(fInstance, psInstance) = True Then
                psInstance.Name = IO.Path.GetFileNameWithoutExtension(fInstance)
                Presets.Add(psInstance)
            End If
        Next
        Return True
    End Function


    Public Function GetPreset(ByVal Filename As String) As EQCollectionClass.EQPresetClass
        For Each psInstance In Presets
            ' Names are compared without regard to case, and Nothing is returned when no preset
            ' matches.
            If StrComp(psInstance.Name, Filename, CompareMethod.Text) = 0 Then
                Return psInstance
            End If
        Next
        Return Nothing
    End Function

End Class
