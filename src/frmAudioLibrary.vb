' Shows the audio library in a list view, runs library scans and text filtering on background
' threads, and sends the selected files to the player. A scan starts from a file drop or
' ScanNewFiles and runs ScanFilesThread. The handlers for pvAudioLibrary's scan events only post
' text messages into ThreadMSG, and ScanFilesTimer reads them on the UI thread to drive the
' progress bar and reload the list. Typing in TextBox1 starts or restarts FilterListThread, which
' fills filterResultsCOL and posts "Finished" to filterMSG, which FilterFilesTimer polls.
Imports System.Threading

Public Class frmAudioLibrary
    Public WithEvents pvAudioLibrary As New AudioLibraryClass
    Dim lvwColumnSorter As New ListViewColumnSorter()

    ''' <summary>
    ''' Shared across every instance of the form. ThreadEnded is True while no scan runs, and the
    ''' scan thread itself sets it.
    ''' </summary>
    Dim Shared wThread As Thread
    Dim Shared ThreadEnded As Boolean = True
    Dim Shared ThreadMSG As Util_ThreadMessage

    Dim filterThread As Thread
    Dim filterResultsCOL As Collection
    Dim filterMSG As Util_ThreadMessage
    Dim filterlock As New Object
    ''' <summary>
    ''' The UI thread sets this under filterlock, and the filter thread reads it to start its pass
    ''' over with the new FilterString.
    ''' </summary>
    Dim filterRestart As Boolean
    Dim FilterString As String
    ''' <summary>
    ''' Holds dropped paths. When it is non-empty, the scan thread adds these files instead of
    ''' running a full library scan.
    ''' </summary>
    Dim ScanExtraFiles As New List(Of String)

    ''' <summary>
    ''' The last bounds while not minimized, kept up to date by Resize and LocationChanged.
    ''' </summary>
    Public curWidth As Integer
    Public curHeight As Integer
    Public curTop As Integer
    Public curLeft As Integer

    Private Sub frmAudioLibrary_DragDrop(sender As Object, e As DragEventArgs) Handles Me.DragDrop
        If e.Data.GetDataPresent(DataFormats.FileDrop) = True Then

            Dim MyFiles() As String

            ' Drops are ignored while a scan is running.
            If ThreadEnded Then
                'Get a list of all the files dragged in.
                MyFiles = CType(e.Data.GetData(DataFormats.FileDrop), String())

                ScanExtraFiles.Clear()
                ScanExtraFiles.AddRange(MyFiles)

                ' Cleared so that the guard in ScanNewFiles, which needs both ThreadEnded and a
                ' Nothing wThread, lets the new scan start.
                wThread = Nothing

                ScanNewFiles()
            End If
        End If

    End Sub

    Private Sub frmAudioLibrary_DragEnter(sender As Object, e As DragEventArgs) Handles Me.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) = True Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub frmAudioLibrary_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

    End Sub

    Private Sub frmAudioLibrary_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' A user close outside application shutdown only hides the form, so it keeps its state and
        ' can be shown again. Any other close asks the scan to end, waits up to two seconds, then
        ' aborts the thread.
        If e.CloseReason = CloseReason.UserClosing And ClosingApplicationFlag = False Then
            e.Cancel = True
            Me.Hide()
        Else
            AudioLibrary.EndScanThread = True
            If wThread IsNot Nothing Then
                wThread.Join(2000)
                If wThread.IsAlive Then wThread.Abort()
            End If

        End If
    End Sub

    Public Sub frmAudioLibrary_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Stacks the controls from the bottom up. For a client height of 400 and a Label2 height
        ' of 13, Label2.Top is 384, ProgressBar1.Top is 382, and the list fills down to 3 pixels
        ' above the label.
        ListView1.Width = Me.ClientSize.Width - 2
        TextBox1.Width = Me.ClientSize.Width - TextBox1.Left
        Label2.Top = Me.ClientSize.Height - (Label2.Height + 3)
        ProgressBar1.Top = Me.ClientSize.Height - (Label2.Height + 5)
        ProgressBar1.Width = Me.ClientSize.Width - ProgressBar1.Left
        ListView1.Height = Label2.Top - (ListView1.Top + 3)

            If Me.WindowState <> FormWindowState.Minimized Then
                curWidth = Me.Width
                curHeight = Me.Height
                curTop = Me.Top
                curLeft = Me.Left
            End If
    End Sub

    ''' <summary>
    ''' Rebuilds the list from wList, or from the whole library when no list is passed. The rows are
    ''' built into an array and added in one AddRange call; an empty list gives a zero-length array.
    ''' </summary>
    Public Sub UpdateFileListView(Optional wList As Collection = Nothing)
        Dim tmpListItems() As ListViewItem
        Dim i As Integer

        i = 0
        ListView1.Items.Clear()

        If wList Is Nothing Then
            wList = AudioLibrary.AudioFilesList
        End If

        ReDim tmpListItems(wList.Count - 1)
        i = 0
        For Each tmpAudioFile As AudioLibraryFileHolder In wList
            tmpListItems(i) = New ListViewItem(tmpAudioFile.Artist)
            tmpListItems(i).SubItems.Add(tmpAudioFile.Title)
            tmpListItems(i).SubItems.Add(tmpAudioFile.TrackNumber)
            tmpListItems(i).SubItems.Add(tmpAudioFile.Album)
            tmpListItems(i).SubItems.Add(tmpAudioFile.Year)
            tmpListItems(i).SubItems.Add(tmpAudioFile.FilePath)
            ' Rows keep their file holder in Tag, which the playlist, drag and open-folder code
            ' read back.
            tmpListItems(i).Tag = tmpAudioFile

            i = i + 1
        Next
        ListView1.Items.AddRange(tmpListItems)
    End Sub

    Private Sub pvAudioLibrary_EndFilesScan() Handles pvAudioLibrary.EndFilesScan
        ' These handlers run on the thread that raises the event, so they touch no controls. The
        ' count after ';' is split off again in ScanFilesTimer_Tick.
        ThreadMSG.SetMessage("EndScan", Util_ThreadMessage.MessageTypeEnum.MustRead)
    End Sub

    Private Sub pvAudioLibrary_StartNewFilesScan(FilesCount As Integer) Handles pvAudioLibrary.StartNewFilesScan
        ThreadMSG.SetMessage("StartScan;" & FilesCount, Util_ThreadMessage.MessageTypeEnum.MustRead)
    End Sub

    Private Sub pvAudioLibrary_UpdateFilesScan(CurFileCount As Integer) Handles pvAudioLibrary.UpdateFilesScan
        ThreadMSG.SetMessage("UpdateScan;" & CurFileCount, Util_ThreadMessage.MessageTypeEnum.Normal)
    End Sub


    Sub ScanNewFiles()
        If ThreadEnded AndAlso wThread Is Nothing Then
            ' A fresh message holder is made before the timer starts, so the timer never reads a
            ' message left over from an earlier scan.
            ThreadMSG = New Util_ThreadMessage
            ScanFilesTimer.Enabled = True

            wThread = New Thread(AddressOf ScanFilesThread)
            wThread.Start()
        End If
    End Sub

    ''' <summary>
    ''' On normal completion it clears ThreadEnded's busy state and wThread so a later scan can
    ''' start. On abort only ThreadEnded is reset.
    ''' </summary>
    Sub ScanFilesThread()

        Try
            ThreadEnded = False
            If ScanExtraFiles.Count > 0 Then
                ' The list is cleared afterwards, so the next scan with no drop is a full scan.
                AudioLibrary.AddFilesToLibrary(ScanExtraFiles)
                ScanExtraFiles.Clear()
            Else
                AudioLibrary.ScanNewFiles(Nothing)
            End If
            ThreadEnded = True
            wThread = Nothing

        Catch ex As ThreadAbortException
            ThreadEnded = True

        End Try
    End Sub

    Private Sub ScanFilesTimer_Tick(sender As Object, e As EventArgs) Handles ScanFilesTimer.Tick
        Dim strMsg As String
        Dim msgarr() As String
        ' Messages take the form "Name;Value". For example, "UpdateScan;42" splits into
        ' {"UpdateScan","42"} and sets the bar to 42. Text matching none of the cases leaves the
        ' form unchanged.
        msgarr = Split(ThreadMSG.GetMessage(), ";")


        strMsg = msgarr(0)
        Select Case strMsg
            Case "StartScan"
                Me.Text = "Library [Loading files...]"
                ListView1.Enabled = False
                TextBox1.Enabled = False
                ProgressBar1.Value = 0
                ProgressBar1.Maximum = CInt(msgarr(1))
                ProgressBar1.Visible = True
            Case "EndScan"
                ProgressBar1.Visible = False
                Me.Text = "Library"
                UpdateFileListView()
                ' The timer stops only on EndScan, after the list has been reloaded and the
                ' controls enabled again.
                ScanFilesTimer.Enabled = False
                ListView1.Enabled = True
                TextBox1.Enabled = True

            Case "UpdateScan"
                ProgressBar1.Value = CInt(msgarr(1))

        End Select

    End Sub

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        ListView1.ListViewItemSorter = lvwColumnSorter


    End Sub

    Private Sub ListView1_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles ListView1.ColumnClick
        ' Clicking the current sort column flips its direction, while a new column always starts
        ' ascending.
        If e.Column = lvwColumnSorter.SortColumn Then
            ' Reverse the current sort direction for this column.
            If (lvwColumnSorter.Order = SortOrder.Ascending) Then
                lvwColumnSorter.Order = SortOrder.Descending
            Else
                lvwColumnSorter.Order = SortOrder.Ascending
            End If
        Else
            ' Set the column number that is to be sorted; default to ascending.
            lvwColumnSorter.SortColumn = e.Column
            lvwColumnSorter.Order = SortOrder.Ascending
        End If

        ' Perform the sort with these new sort options.
        Me.ListView1.Sort()
    End Sub

    ''' <summary>
    ''' A file matches only if every space-separated word of the trimmed filter appears,
    ''' case-insensitively, somewhere in its joined fields. For example, "beatles 1965" keeps a file
    ''' whose artist contains "Beatles" and whose year is 1965. Doubled spaces give empty words, and
    ''' these exclude nothing because InStr returns the start position for an empty search string.
    ''' </summary>
    Sub FilterListThread()
RestartFilter:
        filterRestart = False
        Try
            ' What an abandoned pass added to the new search's collection is dropped.
            filterResultsCOL.Clear()
            'On every file
            FilterString = Trim(FilterString)

            Dim wArr() As String = Split(FilterString, " ")

            For Each tmpAudioFile As AudioLibraryFileHolder In AudioLibrary.AudioFilesList
                Dim match As Boolean = True
                Dim tmpstr As String = tmpAudioFile.Album & " " & tmpAudioFile.Artist & " " & tmpAudioFile.Title & " " & tmpAudioFile.Year & " " & tmpAudioFile.TrackNumber & " " & tmpAudioFile.Genre & " " & tmpAudioFile.FilePath

                    ' The restart flag is read under the same lock the UI thread uses to set it. A
                    ' jump back restarts the scan over the whole library with the current
                    ' FilterString and collection.
                    SyncLock filterlock
                        For i = 0 To wArr.Length - 1
                            If InStr(tmpstr, wArr(i), CompareMethod.Text) = 0 Then
                                match = False
                                Exit For
                            End If
                            If filterRestart Then GoTo RestartFilter
                        Next
                    End SyncLock
                    If match Then filterResultsCOL.Add(tmpAudioFile)

            Next
            ' Checked again after the loop, because a restart requested after the last word test
            ' would otherwise be missed.
            If filterRestart Then GoTo RestartFilter
            filterMSG.SetMessage("Finished", Util_ThreadMessage.MessageTypeEnum.MustRead)

        Catch ex As ThreadAbortException

        End Try
    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged

        ' Each edit swaps in a new result collection and message holder before it signals, so the
        ' timer waits for the new pass's "Finished". A live thread is told to restart instead of
        ' being joined by a second thread.
        FilterString = TextBox1.Text
        filterResultsCOL = New Collection
        filterMSG = New Util_ThreadMessage
        FilterFilesTimer.Enabled = True

        If filterThread IsNot Nothing AndAlso filterThread.IsAlive Then
            SyncLock filterlock
                filterRestart = True
            End SyncLock
        Else
            filterThread = New Thread(AddressOf FilterListThread)
            filterThread.Start()
        End If
    End Sub

    Private Sub FilterFilesTimer_Tick(sender As Object, e As EventArgs) Handles FilterFilesTimer.Tick
        ' Polls until the filter thread reports "Finished", then shows filterResultsCOL in place
        ' of the full library.
        If filterMSG.GetMessage = "Finished" Then
            FilterFilesTimer.Enabled = False
            UpdateFileListView(filterResultsCOL)
        End If
    End Sub

    Sub Debug_SelectDefaultItem()

    End Sub


    Private Sub ListView1_ItemActivate(sender As Object, e As EventArgs) Handles ListView1.ItemActivate
        ' Activating rows queues the selection, plays the first file and brings the player
        ' forward.
        AddItemsToPlaylist(True)
        frmPlayerOBJ.Focus()
    End Sub

    ''' <summary>
    ''' Selected rows with an empty FilePath are skipped, and the player is not called when nothing
    ''' remains.
    ''' </summary>
    Private Sub AddItemsToPlaylist(PlayFirst As Boolean)
        Dim wList As New List(Of AudioLibraryFileHolder)
        For Each tmpItem As ListViewItem In ListView1.SelectedItems
            Dim tmpFile As AudioLibraryFileHolder = tmpItem.Tag
            If tmpFile.FilePath <> "" Then wList.Add(tmpFile)
        Next

        If wList.Count > 0 Then My.Forms.frmPlayer.AddToList(wList, PlayFirst)


    End Sub
    Private Sub frmAudioLibrary_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub frmAudioLibrary_LocationChanged(sender As Object, e As EventArgs) Handles Me.LocationChanged
        If Me.WindowState <> FormWindowState.Minimized Then
            curTop = Me.Top
            curLeft = Me.Left
        End If
    End Sub

    Private Sub ListView1_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles ListView1.ItemDrag
        ' Puts the selected paths on a file-drop list so they can be dropped onto other targets as
        ' a copy.
        Dim tmpDataObject As New DataObject

        Dim tmpStringCol As New System.Collections.Specialized.StringCollection

        For Each tmpItem As ListViewItem In ListView1.SelectedItems

            Dim tmpFile As AudioLibraryFileHolder = tmpItem.Tag
            If tmpFile.FilePath <> "" Then tmpStringCol.Add(tmpFile.FilePath)

        Next

        tmpDataObject.SetFileDropList(tmpStringCol)
        ListView1.DoDragDrop(tmpDataObject, DragDropEffects.Copy)
    End Sub

    Private Sub ListView1_MouseClick(sender As Object, e As MouseEventArgs) Handles ListView1.MouseClick
        If e.Button = MouseButtons.Right Then
            ' The context menu opens at the click point, given in ListView1's own coordinates.
            ContextMenuStrip1.Show(ListView1, New Point(e.X, e.Y))
        End If
    End Sub

    Private Sub mnuPlayFiles_Click(sender As Object, e As EventArgs) Handles mnuPlayFiles.Click
        ' Play replaces the current playlist, while Enqueue appends to it without starting
        ' playback.
        frmPlayerOBJ.ClearPlaylist()
        AddItemsToPlaylist(True)

    End Sub

    Private Sub mnuEnqueueFiles_Click(sender As Object, e As EventArgs) Handles mnuEnqueueFiles.Click
        AddItemsToPlaylist(False)

    End Sub

    Private Sub ListView1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView1.SelectedIndexChanged

    End Sub

    Private Sub mnuOpenFolder_Click(sender As Object, e As EventArgs) Handles mnuOpenFolder.Click
        For Each tmpItem As ListViewItem In ListView1.SelectedItems

            Dim tmpFile As AudioLibraryFileHolder = tmpItem.Tag

            If tmpFile.FilePath <> "" Then
                ' Opens the containing folder once for each selected file, so several files from
                ' one folder open that folder several times.
                Process.Start(IO.Path.GetDirectoryName(tmpFile.FilePath))

            End If
        Next


    End Sub
End Class
