''' <summary>
''' Keeps a library of audio file entries keyed by file path, together with the folders to scan for
''' them. ScanNewFiles drops entries whose files are gone and gathers audio files from every scan
''' folder plus any files passed in. It reads tags for the paths not yet listed and reports progress
''' through the three events. AddFilesToLibrary moves folders into the scan list before calling it.
''' Entries offered through AddFileToList during a scan are held back and merged at its end.
''' SaveToFile and LoadFromFile store the entries in a binary file as a header, a version, a count
''' and then an array of records.
''' </summary>
Public Class AudioLibraryClass

    ''' <summary>
    ''' Both constants are written as bare characters, and LoadFromFile reads each into a buffer of
    ''' fixed length (the header's length, and two characters for the version), so changing either
    ''' length breaks reading.
    ''' </summary>
    Private Const SaveFileVersion As String = "01"
    Private Const SaveFileHeader As String = "FileList"

    ''' <summary>
    ''' Entries are keyed by FilePath, so ScanNewFiles can remove missing files by path, and adding
    ''' a path a second time throws.
    ''' </summary>
    Public AudioFilesList As New Collection
    Public ScanDirs As New List(Of String)
    ''' <summary>
    ''' Set from outside to stop ScanNewFiles after the file it is tagging; nothing here resets it,
    ''' so it also cuts short later scans until cleared.
    ''' </summary>
    Public EndScanThread As Boolean
    ''' <summary>
    ''' While ScanningFiles is True, AddFileToList queues entries here instead of adding them to the
    ''' list being enumerated.
    ''' </summary>
    Private EndOfScanList As New List(Of AudioLibraryFileHolder)
    Private ScanningFiles As Boolean

    Private SyncLockOBJ As New Object

    Public Sub New()
        Dim DocumentsPath As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        ScanDirs.Add(DocumentsPath)
        ' The Music folder is added only when its path does not start with the Documents path,
        ' ignoring case; with Documents at C:\U\Documents and Music at C:\U\Documents\Music, only
        ' the first is kept.
        If Left(LCase(Environment.GetFolderPath(Environment.SpecialFolder.MyMusic)), Len(DocumentsPath)) <> LCase(DocumentsPath) Then
            ScanDirs.Add(Environment.GetFolderPath(Environment.SpecialFolder.MyMusic))
        End If
    End Sub

    ''' <summary>
    ''' Each folder is prefixed with a bar, so C:\A and D:\B give "|C:\A|D:\B" and an empty list
    ''' gives an empty string.
    ''' </summary>
    Public Function GetScanDirsString() As String
        Dim wString As String = ""

        For Each sDir As String In ScanDirs
            wString &= "|" & sDir
        Next

        Return wString
    End Function

    Public Sub SetScanDirs(ByVal wPaths As String)
        If wPaths <> "" Then
            ScanDirs.Clear()
            Dim w() As String = Split(wPaths, "|")
            ' An empty input leaves the folders as they are; sorting puts a parent such as C:\A
            ' before C:\A\B, so utilAddFolder drops the nested one, and the empty part before the
            ' leading bar is skipped.
            Array.Sort(w)
            For Each p As String In w
                If p <> "" Then utilAddFolder(p)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Paths whose attributes cannot be read are dropped silently; ScanNewFiles then rescans every
    ''' folder, the newly added ones included.
    ''' </summary>
    Public Sub AddFilesToLibrary(ByVal Files As List(Of String))
        Dim curFiles As New List(Of String)

        For Each File As String In Files
            Try
                If (IO.File.GetAttributes(File) And IO.FileAttributes.Directory) <> 0 Then
                    utilAddFolder(File)
                Else
                    curFiles.Add(File)
                End If
            Catch ex As Exception
            End Try
        Next
        ScanNewFiles(curFiles)
    End Sub

    ''' <summary>
    ''' A path equal to an existing folder or inside one, ignoring case, is skipped; with C:\Music
    ''' listed, c:\music\rock matches the first nine characters "C:\Music\". Existing folders inside
    ''' the new path are kept.
    ''' </summary>
    Private Sub utilAddFolder(ByVal path As String)
        Dim l As Integer = Len(path)
        For Each p As String In ScanDirs
            If StrComp(p, path, vbTextCompare) = 0 Then Exit Sub
            ' The trailing backslash keeps C:\Music from covering a sibling such as C:\Music2.
            p = p & "\"
            If l > Len(p) Then
                If StrComp(p, Left(path, Len(p)), vbTextCompare) = 0 Then Exit Sub
            End If
        Next
        ScanDirs.Add(path)
    End Sub

    Public Sub ScanNewFiles(ByVal ExtraFiles As List(Of String))
        SyncLock SyncLockOBJ
            ScanningFiles = True
            'remove invalid files
            Dim DumpCol As New Collection
            ' Missing paths are collected first and removed afterwards by key, so the collection
            ' is not changed while it is being enumerated.
            For Each afile As AudioLibraryFileHolder In AudioFilesList
                If My.Computer.FileSystem.FileExists(afile.FilePath) = False Then
                    DumpCol.Add(afile.FilePath)
                End If
            Next
            For Each item As String In DumpCol
                AudioFilesList.Remove(item)
            Next
            'scan for new files
            Dim NewList As Collection = New Collection
            Dim CurScanFiles As List(Of String)
            Dim FileIsInList As Boolean
            Dim ExtractDirs As List(Of String) = New List(Of String)
            ExtractDirs.AddRange(ScanDirs.ToArray)
            ' Passing Nothing scans only the folders; any list, even an empty one, adds the "-"
            ' marker so its files are checked after all folders.
            If Not ExtraFiles Is Nothing Then ExtractDirs.Add("-")
            For Each Folder As String In ExtractDirs
                If Folder = "-" Then
                    'add ExtraFiles
                    CurScanFiles = ExtraFiles
                Else
                    'get scan files
                    CurScanFiles = Util_ScanForAudioFiles(Folder)
                End If
                For Each File As String In CurScanFiles
                    FileIsInList = False
                    Dim LowerFile As String = LCase(File)
                    ' A case-insensitive linear search over the whole list is done for every
                    ' candidate file.
                    For Each fItem As AudioLibraryFileHolder In AudioFilesList
                        If LowerFile = LCase(fItem.FilePath) Then
                            FileIsInList = True
                            Exit For
                        End If
                    Next
                    'add file
                    If Not FileIsInList Then
                        ' NewList is not checked against itself, so a file found both in a folder
                        ' and in ExtraFiles is queued twice; the second keyed add below throws and
                        ' is swallowed.
                        NewList.Add(File)
                    End If
                Next
            Next
            ' The three progress events are raised only when at least one new file was found.
            If NewList.Count > 0 Then
                Dim AddProgCounter As Integer = 0
                RaiseEvent StartNewFilesScan(NewList.Count)
                For Each fpath As String In NewList
                    Dim wfile As New AudioLibraryFileHolder
                    Try
                        ' A file whose tags cannot be read throws here and is left out without
                        ' stopping the scan.
                        Dim tagReader As New TagReaderClass(fpath)
                        With wfile
                            .Album = tagReader.Album
                            .Artist = tagReader.Artist
                            .Comment = tagReader.Comment
                            .Composer = tagReader.Composer
                            .Copyright = tagReader.Copyright
                            .DefaultProjectName = ""
                            .FilePath = fpath
                            .Title = tagReader.Title
                            .TrackNumber = tagReader.TrackNumber
                            .Year = tagReader.Year
                            .Length = tagReader.Length
                        End With
                        AudioFilesList.Add(wfile, fpath)
                        AddProgCounter += 1
                    Catch ex As Exception
                    End Try
                    ' Raised for every candidate, but the count is only of successful adds, so
                    ' after failures it repeats and may never reach the count given to
                    ' StartNewFilesScan.
                    RaiseEvent UpdateFilesScan(AddProgCounter)
                    ' Cancelling still raises EndFilesScan and still merges the queued entries.
                    If EndScanThread Then Exit For
                Next
                RaiseEvent EndFilesScan()
            End If
            ' Files offered through AddFileToList during the scan are added here, once the list is
            ' no longer being enumerated. A file offered twice, or found by the scan too, is added
            ' once.
            If EndOfScanList.Count > 0 Then
                For Each filei As AudioLibraryFileHolder In EndOfScanList
                    If Not AudioFilesList.Contains(filei.FilePath) Then AudioFilesList.Add(filei, filei.FilePath)
                Next
                EndOfScanList.Clear()
            End If
            ScanningFiles = False
        End SyncLock
    End Sub

    ''' <summary>
    ''' Outside a scan, the entry is added at once and throws if its path is already listed.
    ''' </summary>
    Public Sub AddFileToList(ByVal fileInfo As AudioLibraryFileHolder)
        If ScanningFiles Then
            EndOfScanList.Add(fileInfo)
        Else
            AudioFilesList.Add(fileInfo, fileInfo.FilePath)
        End If
    End Sub

    ''' <summary>
    ''' One search is run per pattern and its FilesResult is copied out, so the result is grouped by
    ''' extension in FileTypes order.
    ''' </summary>
    Private Function Util_ScanForAudioFiles(ByVal Path As String) As List(Of String)
        Dim FileGetClass As New Util_GetFilesClass
        Dim FileTypes() As String = New String() {"*.wma", "*.mp3", "*.ogg", "*.wav", "*.flac", "*.m4a"}
        Dim wList As New List(Of String)
        For c As Integer = 0 To FileTypes.Length - 1
            FileGetClass.GetFiles(Path, FileTypes(c))
            For Each File As String In FileGetClass.FilesResult
                wList.Add(File)
            Next
        Next
        Return wList
    End Function

    Public Sub SaveToFile(ByVal FilePath As String, ByVal ClearList As Boolean)
        Dim wCol As Collection
        ' With ClearList an empty library (count 0) is written, and AudioFilesList itself is left
        ' unchanged.
        If ClearList Then
            wCol = New Collection
        Else
            wCol = AudioFilesList
        End If
        Dim wfile As Integer = FreeFile()
        ' The VB bound makes this Count + 1 records, the last left empty; LoadFromFile sizes its
        ' array the same way, so the bytes on disk and the bytes read agree.
        Dim wFileList(wCol.Count) As AudioLibraryFile_Struct
        FileOpen(wfile, FilePath, OpenMode.Binary, OpenAccess.Write, OpenShare.LockWrite)
        FilePut(wfile, SaveFileHeader)
        FilePut(wfile, SaveFileVersion)
        FilePut(wfile, wCol.Count)
        Dim AddC As Integer = 0
        For Each item As AudioLibraryFileHolder In wCol
            wFileList(AddC).Album = item.Album
            wFileList(AddC).Artist = item.Artist
            wFileList(AddC).Comment = item.Comment
            wFileList(AddC).Composer = item.Composer
            wFileList(AddC).Copyright = item.Copyright
            wFileList(AddC).DefaultProjectName = item.DefaultProjectName
            wFileList(AddC).FilePath = item.FilePath
            wFileList(AddC).Title = item.Title
            wFileList(AddC).Year = item.Year
            wFileList(AddC).Length = item.Length
            AddC += 1
        Next
        FilePut(wfile, wFileList)
        FileClose(wfile)
    End Sub

    Public Function LoadFromFile(ByVal FilePath As String) As Boolean
        Dim wfile As Integer = FreeFile()
        If FileExists(FilePath) Then
            On Error GoTo ErrorH
            FileOpen(wfile, FilePath, OpenMode.Binary, OpenAccess.Read, OpenShare.LockWrite)
            ' FileGet fills a string to its current length, so each buffer is sized to the text it
            ' expects.
            Dim wHead As String = Space(Len(SaveFileHeader))
            FileGet(wfile, wHead)
            If wHead = SaveFileHeader Then
                Dim wVer As String = "--"
                FileGet(wfile, wVer)
                If wVer = SaveFileVersion Then
                    Dim FileCount As Integer
                    FileGet(wfile, FileCount)
                    Dim wFileList(FileCount) As AudioLibraryFile_Struct
                    FileGet(wfile, wFileList)
                    ' Only the first FileCount records are used, which skips the trailing empty
                    ' one.
                    For i As Integer = 0 To FileCount - 1
                        Dim wfil As New AudioLibraryFileHolder
                        With wfil
                            .Album = wFileList(i).Album
                            .Artist = wFileList(i).Artist
                            .Comment = wFileList(i).Comment
                            .Composer = wFileList(i).Composer
                            .Copyright = wFileList(i).Copyright
                            .DefaultProjectName = wFileList(i).DefaultProjectName
                            .FilePath = wFileList(i).FilePath
                            .Title = wFileList(i).Title
                            .Year = wFileList(i).Year
                            .Length = wFileList(i).Length
                        End With
                        ' The list is not cleared before loading, so a path already present makes
                        ' this add fail and jumps to ErrorH.
                        AudioFilesList.Add(wfil, wfil.FilePath)
                    Next
                    LoadFromFile = True
                End If
            End If
        End If
        ' A missing file, a wrong header or a wrong version ends here with False.
        FileClose(wfile)
        Exit Function

ErrorH:
        On Error Resume Next
        FileClose(wfile)
        ' On any error the whole list is emptied, including entries held before the call, and
        ' False is returned.
        AudioFilesList.Clear()
    End Function

    Public Event StartNewFilesScan(ByVal FilesCount As Integer)
    Public Event UpdateFilesScan(ByVal CurFileCount As Integer)
    Public Event EndFilesScan()

End Class
