Imports System.IO

Module ProjectModule


    ''' <summary>
    ''' The extension contains a space, so Path.GetExtension returns ".jamapp project" whole and
    ''' GetFileNameWithoutExtension strips all of it.
    ''' </summary>
    Public Const ProjectsExtension As String = ".jamapp project"
    Public Const ProjectsExtensionOPEN As String = ".jamapp*"

    'Current loaded project
    Public WithEvents Project As ProjectClass

    Public MainVolume As Integer = 100


    ''' <summary>
    ''' The form's event source is switched before the UI refresh and before ProjectCreated is
    ''' raised, so the form handles events from the new project.
    ''' </summary>
    Public Sub CreateNewProject()
        Project = New ProjectClass

        'Set the project Event object to frmPlayerOBJ
        frmPlayerOBJ.ProjectEvents = Project

        Project.MusicFile = ""
        ' An unsaved project records into the default audio folder. SaveProject later copies those
        ' files into the project's own folder and then deletes the originals.
        Project.WorkPath = UTIL_GetAbsolutePath(My.Settings.DefaultProjectAudioPath)

        'reload eq presets
        frmPlayerOBJ.LoadPresets()
        frmPlayerOBJ.VoiceFX_UpdateControls()
        frmPlayerOBJ.MusicFX_UpdateControls()
        frmPlayerOBJ.UpdateUndoRedo()

        frmPlayerOBJ.HScrollBar1.Value = 0

        Project.RaiseEvent_ProjectCreated()

    End Sub

    ''' <summary>
    ''' The file is parsed into a separate object, so a failed load returns False and leaves the
    ''' current Project untouched.
    ''' </summary>
    Public Function LoadProject(ByVal FileName As String) As Boolean
        Dim NewProject As ProjectClass = New ProjectClass
        Dim IsLoaded As Boolean

        IsLoaded = NewProject.LoadFromXML(FileName)

        If (IsLoaded) Then

            'workpath è la subfolder dove è salvato il progetto
            NewProject.WorkPath = GetAudioPathFromFilename(FileName)

            Project = NewProject

            'Set the project Event object to frmPlayerOBJ
            frmPlayerOBJ.ProjectEvents = Project

            frmPlayerOBJ.VoiceFX_UpdateControls()
            frmPlayerOBJ.MusicFX_UpdateControls()

            Project.RaiseEvent_MusicFileChanged()


            'If audio path Exists ****************************************************************************************
            Dim fpath As String = GetAudioPathFromFilename(FileName)

            ' The voice file paths are redirected only when the audio folder exists.
            ' RemoveUnusedFiles runs in both cases.
            If Dir$(fpath, FileAttribute.Directory) <> "" Then
                Project.VoiceFileList.UpdateFilesPath(fpath)
            End If
            'RemoveUnusedFiles
            Project.RemoveUnusedFiles()

            frmPlayerOBJ.UpdateUndoRedo()

            frmPlayerOBJ.HScrollBar1.Value = 0

            ' The flags are cleared after all load steps, so the loaded project starts out
            ' unmodified.
            Project.FileChanged = False
            Project.NewRecordingAdded = False

            Project.RaiseEvent_ProjectLoaded()

            Return True
        Else
            Return False

        End If

    End Function

    Public Function SaveProject(ByVal Filename As String) As Boolean
        Dim OldProjectFilename As String
        Dim wSafeCopyObject As util_SafeFileMoveClass
        Dim wSrcPath As String
        Dim wProjectAudioDestPath As String
        Dim wFilename As String
        Dim wFolderExists As Boolean

        ' The old name is captured before SaveToXML runs, because the comparison below decides
        ' whether audio has to be copied.
        OldProjectFilename = Project.ProjectFilename

        If (Project.SaveToXML(Filename)) Then

            'If it is a new project or the audio file path is changed:
            'need to copy files to new path
            If (Filename <> OldProjectFilename) Then

                'Copies audio files to the new project audio subfolder
                wSafeCopyObject = New util_SafeFileMoveClass
                wSrcPath = Project.WorkPath
                wProjectAudioDestPath = GetAudioPathFromFilename(Filename)

                'Copy the files in the new audiofile
                '****************************************************************************************************+
                'Create path
                If (Project.VoiceFileList.GetFileCollection.Count > 0) Then
                    'Private subfolder
                    If (Dir$(wProjectAudioDestPath, FileAttribute.Directory) = "") Then
                        Try
                            MkDir(wProjectAudioDestPath)
                        Catch ex As Exception
                            Return False
                        End Try
                    End If


                    ' A project with no filename has never been saved, so its files are in the
                    ' shared default folder. For that case the copy acts as a move. On a save-as,
                    ' the old project keeps its files.
                    wFolderExists = True
                    If (Project.ProjectFilename = "") Then
                        wFolderExists = False
                    End If

                    'Copy the files
                    For Each File As VoiceFileClass In Project.VoiceFileList.GetFileCollection
                        wFilename = Path.GetFileName(File.Filename)

                        ' Any failed copy returns False before the sources are deleted and before
                        ' ProjectFilename and WorkPath change, so the project still points at the
                        ' old files. The XML, however, has already been written.
                        If (wSafeCopyObject.CopyFile(wSrcPath & "\" & wFilename, wProjectAudioDestPath & "\" & wFilename) = False) Then
                            Return False
                        End If
                    Next

                    ' If the destination folder didn't exist, the left over files are deleted
                    If (wFolderExists = False) Then
                        wSafeCopyObject.DeleteSourceFiles()
                    End If

                End If  'If there are files
            End If  'If ProjectFilename <> OldProjectFilename

            Project.ProjectFilename = Filename
            'Path to file will be the project path + Audio
            Project.WorkPath = GetAudioPathFromFilename(Filename)

            'Set the filelist path
            Project.VoiceFileList.UpdateFilesPath(Project.WorkPath)

            Project.NewRecordingAdded = False
            Project.FileChanged = False
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' For example, "C:\P\Song.jamapp project" gives "C:\P\Song - Audio".
    ''' </summary>
    Public Function GetAudioPathFromFilename(ByVal filename As String) As String
        GetAudioPathFromFilename = Path.GetDirectoryName(filename) & "\" & Path.GetFileNameWithoutExtension(filename) & " - Audio"
    End Function
    Private Sub Project_MusicFileChanged() Handles Project.MusicFileChanged

    End Sub

    Public Function GetDefaultProjectName(ByVal MusicFile As String) As String
        Dim wProjectFilename As String
        Dim wMusicFilename As String

        wMusicFilename = Path.GetFileNameWithoutExtension(MusicFile)

        wProjectFilename = UTIL_GetAbsolutePath(My.Settings.DefaultProjectPath) & "\" & wMusicFilename & ProjectsExtension

        'Adda counter if project already exists
        If (Dir$(wProjectFilename, FileAttribute.Normal) <> "") Then
            'Try project file filename(1).jamapp project, filename(2).jamapp project, etc.
            For i As Integer = 1 To 1000
                wProjectFilename = UTIL_GetAbsolutePath(My.Settings.DefaultProjectPath) & "\" & wMusicFilename & "(" & i & ")" & ProjectsExtension
                If (Dir$(wProjectFilename, FileAttribute.Normal) = "") Then
                    Exit For
                Else
                    wProjectFilename = ""
                End If
            Next

        End If

        Return wProjectFilename

    End Function

End Module
