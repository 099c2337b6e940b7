Imports System.Text

Public Class ctrlPlaylist
    Const VK_LBUTTON As Integer = &H1
    Const VK_SHIFT As Integer = &H10
    Const VK_CONTROL As Integer = &H11


    ''' <summary>
    ''' Used for measuring string size
    ''' </summary>
    ''' <remarks></remarks>
    Dim mSize As SizeF

    Dim files As New List(Of MusicFileItem)
    Public wActiveFile As MusicFileItem
    Dim ItemVerticalBorder As Integer = 2
    Dim ItemHorizontalBorder As Integer = 2

    Dim SelectedBrush As New Drawing.SolidBrush(Color.RoyalBlue)
    Dim SelectedBorderPen As New Drawing.Pen(Color.RoyalBlue)
    Dim ActiveTextBrush As New Drawing.SolidBrush(Color.DarkGreen)
    Dim BackBrush As New Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(100, 100), Color.White, Color.WhiteSmoke)
    Dim TextBrush As New SolidBrush(Color.Black)

    ''' <summary>
    ''' This array has a cache of last operation visible item rectangle positions
    ''' to facilitate item clicked detection
    ''' </summary>
    ''' <remarks></remarks>
    Dim ItemRectangle() As Rectangle
    ''' <summary>
    ''' Parallel to ItemRectangle: slot k holds the list index of the k-th row drawn by the last
    ''' Paint.
    ''' </summary>
    Dim ItemRectangleIndex() As Integer

    ''' <summary>
    ''' Mouse down Y position record to detect start drag action
    ''' </summary>
    ''' <remarks></remarks>
    Dim MouseDownY As Integer

    ''' <summary>
    ''' If it is watching for start dragging
    ''' </summary>
    ''' <remarks></remarks>
    Dim MouseDownStartMove As Boolean

    ''' <summary>
    ''' If the user is currently moving items (after starting move)
    ''' </summary>
    ''' <remarks></remarks>
    Dim MouseMovingItems As Boolean

    ''' <summary>
    ''' If when removing the selected file it should try to clear the selection to avoid conflict with Ctrl mouse click
    ''' </summary>
    ''' <remarks></remarks>
    Dim MouseDownClearSelection As Boolean
    ''' <summary>
    ''' When MouseDownClearSelection is enabled, this records the item to keep selected.
    ''' </summary>
    ''' <remarks></remarks>
    Dim MouseDownClearSelectionSelectedI As Integer

    ''' <summary>
    ''' This value records which item was clicked for edit. this is only useful for MouseDoubleClick event detection
    ''' as that calls only MouseClick, then MouseDoubleClick
    ''' any double click is considered the result of the double click event
    ''' if we double click, but the single clicks are not on the same item, then it is regarded as two different single clicks, not the result of a double click event
    ''' </summary>
    ''' <remarks></remarks>
    Dim MouseDownClickedItemI As Integer

    ''' <summary>
    ''' This list will be holding the state of the playlist just before a move operation.
    ''' This mitigates the "drift" that rounding to full items creates
    ''' </summary>
    ''' <remarks></remarks>
    Dim MouseMoveItems_FilesCopy As List(Of MusicFileItem)

    ''' <summary>
    ''' Keep track of how many items have been moved to avoid move action every pixel of movement
    ''' </summary>
    ''' <remarks></remarks>
    Dim MouseDownPrevDif As Integer

    ''' <summary>
    ''' How many pixels of Y axis mouse movement before start dragging selected items
    ''' </summary>
    Const MoveItemsStartTolerance As Integer = 8

    ''' <summary>
    ''' Used to skip painting procedure during window resize. Avoid flickering causing stupid users to become manic.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Resizing As Boolean = False

    ''' <summary>
    ''' Fired when the user double clicks an item. PerformItemDoubleClick is called to raise this event.
    ''' </summary>
    ''' <remarks></remarks>
    Public Event ItemDoubleClicked(ByVal Item As ctrlPlaylist.MusicFileItem)

    ''' <summary>
    ''' Fired when user right clicks and selects Add Files menuitem, request file add
    ''' </summary>
    ''' <remarks></remarks>
    Public Event AddFilesClicked()
    Public Event AddPlaylistClicked()

    ''' <summary>
    ''' Return total number of files in playlist
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property TotalItems As Integer
        Get
            Return files.Count
        End Get
    End Property

    ''' <summary>
    ''' Select and Play an item by index
    ''' </summary>
    ''' <param name="Index">Zero-based index in playlist of file</param>
    ''' <remarks></remarks>
    Public Sub SelectAndPlayItem(ByVal Index As Integer)
        If Index >= files.Count Then Return

        ' Clears every other selection, then raises the same event as a double-click.
        ClearSelection()
        files(Index).Selected = True
        Invalidate()        'force refresh of status

        RaiseEvent ItemDoubleClicked(files(Index))
    End Sub

    ''' <summary>
    ''' Select, change to and play next file in list.
    ''' </summary>
    ''' <returns>Return True if next item is present and advance performed.</returns>
    ''' <remarks></remarks>
    Public Function JumpToNextItem() As Boolean
        ' Wraps from the last item to the first. With no active file, or one no longer in the
        ' list, the first item is played. The item is only passed through ItemDoubleClicked;
        ' ActiveFile is not changed here.
        If ActiveFile IsNot Nothing Then
            Dim ActiveFileI As Integer = files.IndexOf(ActiveFile)
            If ActiveFileI <> -1 Then
                'Change to next file
                ActiveFileI += 1
                If ActiveFileI >= files.Count Then ActiveFileI = 0
                If files.Count > 0 Then
                    RaiseEvent ItemDoubleClicked(files(ActiveFileI))
                    Invalidate()
                    Return True
                End If
            End If
        End If
        'pick first item
        If files.Count > 0 Then
            RaiseEvent ItemDoubleClicked(files(0))
            Invalidate()
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Select, change to and play previous file in list.
    ''' </summary>
    ''' <returns>Return True if next item is present and advance performed.</returns>
    ''' <remarks></remarks>
    Public Function JumpToPreviousItem() As Boolean
        ' Wraps from the first item to the last. Unlike JumpToNextItem, this returns False when
        ' there is no active file or it is no longer in the list.
        If ActiveFile IsNot Nothing Then
            Dim ActiveFileI As Integer = files.IndexOf(ActiveFile)
            If ActiveFileI <> -1 Then
                'Change to previous file
                ActiveFileI -= 1
                If ActiveFileI < 0 Then ActiveFileI = files.Count - 1
                If files.Count > 0 Then
                    RaiseEvent ItemDoubleClicked(files(ActiveFileI))
                    Invalidate()
                    Return True
                End If
            End If
        End If
        Return False
    End Function

    Public Overrides Property ForeColor As Color
        Get
            Return MyBase.ForeColor
        End Get
        Set(value As Color)
            MyBase.ForeColor = value
            ' Keeps the item text brush in step with ForeColor.
            TextBrush.Color = value
        End Set
    End Property

    Public Property BackColor1 As Color
        Get
            Return BackBrush.LinearColors(0)
        End Get
        Set(value As Color)
            ' Rebuilt over the current brush rectangle. Paint rebuilds it again when the size
            ' changes, keeping both colors.
            Dim OldBrush As Drawing2D.LinearGradientBrush = BackBrush
            BackBrush = New Drawing2D.LinearGradientBrush(BackBrush.Rectangle, value, BackBrush.LinearColors(1), Drawing2D.LinearGradientMode.ForwardDiagonal)
            OldBrush.Dispose()
            Invalidate()
        End Set
    End Property

    Public Property BackColor2 As Color
        Get
            Return BackBrush.LinearColors(1)
        End Get
        Set(value As Color)
            Dim OldBrush As Drawing2D.LinearGradientBrush = BackBrush
            BackBrush = New Drawing2D.LinearGradientBrush(BackBrush.Rectangle, BackBrush.LinearColors(0), value, Drawing2D.LinearGradientMode.ForwardDiagonal)
            OldBrush.Dispose()
            Invalidate()
        End Set
    End Property

    Public Property ActiveTextColor As Color
        Get
            Return ActiveTextBrush.Color
        End Get
        Set(value As Color)
            ActiveTextBrush.Color = value
        End Set
    End Property

    Public Property SelectedBackground As Color
        Get
            Return SelectedBrush.Color
        End Get
        Set(value As Color)
            ' The fill is drawn at alpha 200 of 255 so it is slightly translucent, while the
            ' border uses the opaque color. The getter returns the translucent fill color.
            SelectedBrush.Color = Color.FromArgb(200, value)
            SelectedBorderPen.Color = value
        End Set
    End Property

    ''' <summary>
    ''' Defines or returns the file item that is playing, highlighting it
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ActiveFile As MusicFileItem
        Get
            Return Me.wActiveFile
        End Get
        Set(value As MusicFileItem)
            Me.wActiveFile = value
        End Set
    End Property

    ''' <summary>
    ''' Sets all items to non-selected
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ClearSelection(Optional ByVal SelectedI As Integer = -1)
        For i As Integer = 0 To files.Count - 1
            If i <> SelectedI Then files.Item(i).Selected = False
        Next
    End Sub

    ''' <summary>
    ''' Reads the tags of each file and returns the playlist items
    ''' </summary>
    ''' <param name="fileList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ParseFileList(ByVal fileList As String()) As List(Of MusicFileItem)
        ' A path whose tags can't be read throws and is skipped, so the result can be shorter than
        ' fileList. Order is otherwise kept.
        Dim files As New List(Of MusicFileItem)
        For Each p As String In fileList
            Try
                Dim AudioFile As New TagReaderClass(p)
                files.Add(New MusicFileItem(AudioFile.GetAudioLibraryItem))
            Catch ex As Exception

            End Try
        Next
        Return files
    End Function

    Private Function Util_ScanForAudioFiles(ByVal Path As String) As List(Of String)
        Dim GetFilesClass As New Util_GetFilesClass
        ' Folder contents come back grouped by extension in this order, not in folder order.
        Dim FilterFileTypes() As String = {"*.wma", "*.mp3", "*.ogg", "*.wav", "*.flac", "*.m4a"}
        Dim files As New List(Of String)
        For i As Integer = 0 To FilterFileTypes.Length - 1
            GetFilesClass.GetFiles(Path, FilterFileTypes(i))
            For Each wf As String In GetFilesClass.FilesResult
                files.Add(wf)
            Next
        Next
        Return files
    End Function

    ''' <summary>
    ''' Adds audio files, folders and playlists (let the audio library module choose)
    ''' to the current playlist, at the end or at the given position
    ''' </summary>
    ''' <param name="fileList">Files to add</param>
    ''' <remarks></remarks>
    Public Sub AddFilesToEndOfList(ByVal fileList As String(), Optional ByVal InsertPos As Integer = -1)
        Dim InitialCount As Integer = files.Count
        Dim HeadFiles As List(Of MusicFileItem) = Nothing
        Dim TailFiles As List(Of MusicFileItem) = Nothing
        If InsertPos <> -1 Then
            ' Positions past the end are clamped to an append.
            If InsertPos > files.Count Then InsertPos = files.Count
            HeadFiles = New List(Of MusicFileItem)
            TailFiles = New List(Of MusicFileItem)
            If InsertPos >= 0 And InsertPos <= files.Count Then
                Dim StartCount As Integer = InsertPos
                ' Example with 5 items and InsertPos 2: the array starts with 6 slots, receives
                ' items 0-1, and is cut to 2 slots for HeadFiles. TailFiles gets items 2-4. files
                ' is then cleared so the new items land alone, and head and tail are put back
                ' around them at the end.
                Dim FileArray(files.Count) As MusicFileItem
                If InsertPos - 1 >= 0 Then
                    files.CopyTo(0, FileArray, 0, InsertPos)    'this preserves the position of FileArray data
                    ReDim Preserve FileArray(InsertPos - 1)
                    HeadFiles.AddRange(FileArray)
                End If
                StartCount = files.Count - InsertPos
                If StartCount > 0 Then
                    ReDim FileArray(StartCount - 1)
                    files.CopyTo(InsertPos, FileArray, 0, StartCount)
                    TailFiles.AddRange(FileArray)
                End If

                'remove existing list
                files.Clear()
            End If
        End If

        Dim holdoverlist As New List(Of String)
        For Each wf As String In fileList
            'dependant on if path or file
            If (IO.File.GetAttributes(wf) And IO.FileAttributes.Directory) = 0 Then

                'read for file name or playlist
                Dim FileExtension As String = IO.Path.GetExtension(wf)
                ' Loose files collected so far are parsed before the playlist is loaded.
                ' LoadM3UList and LoadPLSList append straight to files, so this keeps the added
                ' items in the order of fileList.
                If StrComp(FileExtension, ".m3u", CompareMethod.Text) = 0 Then 'playlist
                    'first import list, then playlist
                    files.AddRange(ParseFileList(holdoverlist.ToArray))
                    holdoverlist.Clear()

                    LoadM3UList(wf)

                ElseIf StrComp(FileExtension, ".pls", CompareMethod.Text) = 0 Then 'playlist
                    'first import list, then playlist
                    files.AddRange(ParseFileList(holdoverlist.ToArray))
                    holdoverlist.Clear()

                    LoadPLSList(wf)

                Else
                    'append to next list so that when a playlist is found or end of list, it can be added to the list
                    holdoverlist.Add(wf)

                End If
            Else
                holdoverlist.AddRange(Util_ScanForAudioFiles(wf))
            End If
        Next
        files.AddRange(ParseFileList(holdoverlist.ToArray))

        If InsertPos = -1 Then
            ' With no insert position the view scrolls to the first appended item.
            InsertPos = InitialCount
        Else
            If HeadFiles.Count > 0 Then
                files.InsertRange(0, HeadFiles)
            End If
            If TailFiles.Count > 0 Then
                files.AddRange(TailFiles)
            End If
        End If

        UpdateList()

        ' Scrolls only when that position is below Maximum.
        If VScrollBar1.Enabled AndAlso VScrollBar1.Maximum > InsertPos Then
            VScrollBar1.Value = InsertPos
        End If

        Invalidate()
    End Sub

    ''' <summary>
    ''' Adds audio library items to the end of the current playlist
    ''' </summary>
    ''' <param name="fileList">Files to add</param>
    ''' <remarks></remarks>
    Public Sub AddFilesToEndOfList(ByVal fileList As List(Of AudioLibraryFileHolder))
        Dim initcount As Integer = files.Count

        Dim templist As New List(Of MusicFileItem)
        For Each wf As AudioLibraryFileHolder In fileList
            templist.Add(New MusicFileItem(wf))
        Next
        files.AddRange(templist)

        UpdateList()

        If VScrollBar1.Enabled AndAlso VScrollBar1.Maximum > initcount Then
            VScrollBar1.Value = initcount
        End If

        Invalidate()
    End Sub

    Private Sub ctrlPlaylist_DragDrop(sender As Object, e As DragEventArgs) Handles Me.DragDrop

        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' This local array shadows the files field. Me.files below is the playlist.
            Dim files As String() = e.Data.GetData(DataFormats.FileDrop)


            'check if youre just dragging playlists
            For Each wf As String In files
                ' If any dropped path is a playlist, the whole drop is appended to the end and the
                ' drop position is ignored.
                If IsPlaylist(wf) Then
                    AddFilesToEndOfList(files)
                    Return
                End If
            Next


            'insert to end if directly on back area, insert to specific position if droppoing on item
            Dim mousepos As Point = PointToClient(New Point(e.X, e.Y))
            ' Dropping on the background appends. Dropping on a visible row inserts before that
            ' row.
            Dim InsertPos As Integer = Me.files.Count
            If ItemRectangle IsNot Nothing Then
                For i As Integer = 0 To ItemRectangle.GetUpperBound(0)
                    If ItemRectangle(i).IsEmpty = False AndAlso ItemRectangle(i).Contains(mousepos.X, mousepos.Y) Then
                        InsertPos = ItemRectangleIndex(i)
                        Exit For
                    End If
                Next
            End If
            AddFilesToEndOfList(files, InsertPos)
        End If
    End Sub

    Private Sub ctrlPlaylist_DragEnter(sender As Object, e As DragEventArgs) Handles Me.DragEnter

        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If

    End Sub

    Private Sub ctrlPlaylist_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.Delete Then
            ' Delete reuses the menu handler, which ignores its arguments.
            mnuRemoveItems_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub ctrlPlaylist_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Sample rows appear only in the designer.
        If DesignMode Then
            files.Add(New MusicFileItem(New AudioLibraryFileHolder("D:\Music\Ac Dc\AC DC - The Jack.mp3", "AC/DC", "The Jack")))
            files.Add(New MusicFileItem(New AudioLibraryFileHolder("D:\Music\Guns N' Roses\Lies\08 - One in a million.mp3", "Guns N' Roses", "One in a million")))
            files.Last.Selected = True
            ActiveFile = files.Last
            files.Add(New MusicFileItem(New AudioLibraryFileHolder("D:\Music\ZZ-Top - Afterburner [1985]\04 - Rough Boy.mp3", "ZZ Top", "Rough Boy")))
        End If
    End Sub

    Private Sub ctrlPlaylist_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles Me.MouseDoubleClick
        ' Fires only for the row recorded by the preceding MouseDown, so a double-click on the
        ' background raises nothing.
        If e.Button = Windows.Forms.MouseButtons.Left AndAlso MouseDownClickedItemI <> -1 AndAlso files.Count > MouseDownClickedItemI Then
            RaiseEvent ItemDoubleClicked(files(MouseDownClickedItemI))
        End If
    End Sub


    Private Sub ctrlPlaylist_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown

        MouseDownClickedItemI = -1
        MouseDownClearSelection = False
        MouseDownStartMove = False
        MouseDownClearSelectionSelectedI = -1

        ' The row rectangles are filled by Paint, so nothing is hit-tested before the first paint
        ' that drew items.
        If files.Count = 0 OrElse ItemRectangle Is Nothing Then Return

        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim EnableMovingItems As Boolean = True
            Dim refresh As Boolean = False

            'special shift selection
            For i As Integer = 0 To ItemRectangle.GetUpperBound(0)
                If ItemRectangle(i).IsEmpty = False AndAlso ItemRectangle(i).Contains(e.X, e.Y) Then
                    Dim FoundItemI As Integer = ItemRectangleIndex(i)
                    ' List index of the pressed row, kept for MouseDoubleClick. It stays -1 when
                    ' the press misses every row.
                    MouseDownClickedItemI = FoundItemI
                    ' Modifier state is read by GetAsyncKeyState when this handler runs. A
                    ' Ctrl-click that deselects an item turns off dragging for this press.
                    If IsCtrlKeyPressed() Then
                        files(FoundItemI).Selected = Not files(FoundItemI).Selected
                        EnableMovingItems = files(FoundItemI).Selected
                    ElseIf IsShiftKeyPressed() Then
                        ShiftSelection(FoundItemI)
                    ElseIf files(FoundItemI).Selected = False Then
                        files(FoundItemI).Selected = True
                        ClearSelection(FoundItemI)
                        refresh = True
                    Else
                        'will clear selection on mouse up to avoid clearing up in case the user wanted to move the items
                        MouseDownClearSelectionSelectedI = FoundItemI
                        ' Pressing an already selected item without Ctrl or Shift keeps the rest
                        ' of the selection until release, so a multi-selection can be dragged.
                        ' MouseUp then narrows the selection to this item unless a drag happened.
                        MouseDownClearSelection = True
                    End If
                    refresh = True
                End If
            Next

            If refresh Then Invalidate()

            If EnableMovingItems Then
                'follows moving operation
                MouseDownY = e.Y
                MouseDownStartMove = True
                MouseMovingItems = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' The anchor is the nearest selected item above NewItemI. With none above, a selected item
    ''' further down is used, and with no selection at all the range starts at item 0. The range is
    ''' added to the selection; nothing is cleared.
    ''' </summary>
    Private Sub ShiftSelection(NewItemI As Integer)
        Dim rStart As Integer = -1
        For i As Integer = 0 To files.Count - 1
            If i = NewItemI And rStart <> -1 Then Exit For
            If files(i).Selected Then
                'wanneer we select op een item voor, doe dan ook maar vanaf vorige selectie gaan en alles ook selecteren
                rStart = i
                If i > NewItemI Then
                    Exit For
                End If
            End If
        Next

        Dim iFrom As Integer 'direction when copying inside loops
        Dim iTo As Integer
        Dim iStep As Integer
        If rStart < NewItemI Then
            If rStart = -1 Then rStart = 0
            iFrom = rStart
            iTo = NewItemI
            iStep = 1
        Else
            iFrom = rStart
            iTo = NewItemI
            iStep = -1
        End If
        For i As Integer = iFrom To iTo Step iStep
            files(i).Selected = True
        Next
    End Sub

    Private Sub utilCopyList(ByRef SourceList As List(Of MusicFileItem), ByRef DestList As List(Of MusicFileItem))
        If DestList Is Nothing Then
            DestList = New List(Of MusicFileItem)
        Else
            DestList.Clear()
        End If
        DestList.AddRange(SourceList)
    End Sub

    Private Sub ctrlPlaylist_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove

        If e.Button = Windows.Forms.MouseButtons.Left Then
            If MouseMovingItems = False Then
                'decide if starting to move items, check pixel distance
                If MouseDownStartMove AndAlso Math.Abs(e.Y - MouseDownY) > MoveItemsStartTolerance Then
                    'start dragging items
                    utilCopyList(files, MouseMoveItems_FilesCopy)
                    MouseMovingItems = True
                    MouseDownPrevDif = 0
                End If
            Else
                'do check if number of rows dragged crossed and switch of items around if necessary
                Dim dif As Integer = (e.Y - MouseDownY) \ (mSize.Height + ItemVerticalBorder * 2)
                ' Row offset from the press point, in whole rows, truncated toward zero. With 17
                ' px rows (13 px text plus 2 px border above and below), a cursor 40 px below the
                ' press gives 2 and 40 px above gives -2. Each time it changes, the list is
                ' restored from the snapshot and the selection shifted by the full offset. The
                ' resulting order therefore depends only on the current offset, not on the path
                ' the cursor took.
                If MouseDownPrevDif <> dif Then
                    'reset all order
                    utilCopyList(MouseMoveItems_FilesCopy, files)

                    'move selected item: -! negative dif to lower, positive to advance
                    If dif <> 0 Then utilMoveSelectedItems(dif)

                    MouseDownPrevDif = dif

                    Invalidate()
                End If
            End If
        End If

    End Sub

    Private Sub ctrlPlaylist_MouseUp(sender As Object, e As MouseEventArgs) Handles Me.MouseUp

        ' The context menu opens before the empty-list check below, so Add and Open stay reachable
        ' on an empty list.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            mnuItemRClick.Show(Me, New Point(e.X, e.Y))
        End If

        If files.Count = 0 OrElse ItemRectangle Is Nothing Then Return

        ' The reordering was already applied to files during the drag. Only the snapshot is
        ' dropped, and the pending selection narrowing is skipped so the dragged items stay
        ' selected.
        If MouseMovingItems Then
            'NOTE: For now we let the lists be. Later make some sort of intelligent moving with a temporary extra 
            'list of moving items and create a structure that tells which items to place in what order and the operation
            MouseMoveItems_FilesCopy.Clear()
        ElseIf MouseDownClearSelection Then
            'clear selection
            ClearSelection(MouseDownClearSelectionSelectedI)
            MouseDownClearSelection = False
            Invalidate()
        End If
        MouseMovingItems = False

    End Sub

    Private Sub utilMoveSelectedItems(ByVal Dif As Integer)

        'moves as many times as difference in value and if any items reach top or bottom dont keep going
        Dim IncrementValue As Integer = Dif / Math.Abs(Dif)
        ' One row per pass. Moving up, the scan runs top-down and swaps each selected item with
        ' the one above it, so a block of adjacent selected items moves together and no item moves
        ' twice in one pass. Moving down scans bottom-up for the same reason.
        For i As Integer = 1 To Math.Abs(Dif)
            Dim FromVal As Integer = 1
            Dim ToVal As Integer = files.Count - 1
            Dim iStep As Integer = 1
            ' Once any selected item reaches the top (or the bottom), all remaining passes stop,
            ' so the selected items keep their spacing.
            If IncrementValue = -1 Then
                'start from top, not the bottom
                If files(0).Selected = True Then
                    'dont drop below zero
                    Return
                End If
            Else
                'from bottom
                If files(files.Count - 1).Selected = True Then Exit For
                'swap bottomupdirection and stepdirection
                FromVal = ToVal
                ToVal = 0
                iStep = -1
            End If
            For i2 As Integer = FromVal To ToVal Step iStep
                If files(i2).Selected = True Then
                    Dim SwapVar As MusicFileItem = files(i2 + IncrementValue)
                    files(i2 + IncrementValue) = files(i2)
                    files(i2) = SwapVar
                End If
            Next
        Next

    End Sub

    Private Sub ctrlPlaylist_MouseWheel(sender As Object, e As MouseEventArgs) Handles Me.MouseWheel
        If e.Delta Then
            If VScrollBar1.Enabled Then
                ' One standard wheel notch (Delta 120) moves the view by 2.4 rows before
                ' UTIL_FixBound clamps it.
                VScrollBar1.Value = UTIL_FixBound(VScrollBar1.Value - (e.Delta / 50), VScrollBar1.Minimum, VScrollBar1.Maximum - VScrollBar1.LargeChange)
            End If
        End If
    End Sub


    Private Sub ctrlPlaylist_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        ' Painting is skipped while the host sets Resizing.
        If Me.Resizing Then Return
        ' The gradient is rebuilt from its two current colors whenever the client size differs
        ' from the brush rectangle, so it spans the whole control.
        If BackBrush.Rectangle.Width <> Me.ClientRectangle.Width OrElse BackBrush.Rectangle.Height <> Me.ClientRectangle.Height Then
            Dim OldBrush As Drawing2D.LinearGradientBrush = BackBrush
            Me.BackBrush = New Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(Me.ClientRectangle.Width, Me.ClientRectangle.Bottom), BackBrush.LinearColors(0), BackBrush.LinearColors(1))
            OldBrush.Dispose()
        End If
        With e.Graphics
            .FillRectangle(BackBrush, Me.ClientRectangle)
            mSize = .MeasureString("M", Font)

            ' Rows that fit, rounded to nearest, plus one for a partly visible row. A 157 px tall
            ' control with 17 px rows gives 9.2, so 9, then 10.
            Dim VisibleItems As Integer = Me.ClientRectangle.Height / (mSize.Height + ItemVerticalBorder * 2)
            VisibleItems += 1

            ' Returning before the ReDim leaves the previous rectangles in place when the list has
            ' just been emptied. Mouse handlers check files.Count first, and AddFilesToEndOfList
            ' clamps a drop index past the end.
            If files.Count = 0 Then Return

            ' ReDim takes an upper bound, so each array gets VisibleItems + 1 slots. Slots past
            ' the last drawn row stay Rectangle.Empty, which is why hit tests skip empty
            ' rectangles.
            ReDim ItemRectangle(VisibleItems)
            ReDim ItemRectangleIndex(VisibleItems)

            Dim arridx As Integer = 0

            Dim YPos As Integer = 0

            Dim StartPos As Integer = VScrollBar1.Value
            If StartPos > files.Count Then StartPos = files.Count
            ' The time column starts 32 px left of the right-docked scrollbar. The title is
            ' clipped to end there so the two don't overlap.
            Dim TimeDisplayLeft As Integer = VScrollBar1.Left - 32
            For i As Integer = StartPos To files.Count - 1
                Dim recItem As New Rectangle(0, YPos, Me.ClientRectangle.Width, mSize.Height + ItemVerticalBorder * 2)
                ItemRectangle(arridx) = recItem
                ItemRectangleIndex(arridx) = i
                arridx += 1
                If files(i).Selected Then
                    .FillRectangle(SelectedBrush, recItem)
                    .DrawRectangle(SelectedBorderPen, recItem.Left, recItem.Top, recItem.Width - 1, recItem.Height - 1)
                Else
                    .FillRectangle(BackBrush, recItem)
                End If
                Dim ItemText As String = files(i).Title
                If Trim(ItemText) = "" Then
                    ItemText = IO.Path.GetFileNameWithoutExtension(files(i).FilePath)
                Else
                    ItemText = files(i).Artist & " - " & ItemText
                End If

                Dim TextBrushF As Brush
                ' Matched by reference, so only the exact ActiveFile instance is drawn in the
                ' active color.
                If files(i) Is ActiveFile Then
                    TextBrushF = ActiveTextBrush
                Else
                    TextBrushF = TextBrush
                End If


                'draw text
                recItem.Width = TimeDisplayLeft
                .SetClip(recItem)
                .DrawString(ItemText, Font, TextBrushF, ItemHorizontalBorder, YPos + ItemVerticalBorder)
                .ResetClip()
                'time display
                .DrawString(UTIL_GetTimeDisplay(files(i).Length), Font, TextBrushF, TimeDisplayLeft, YPos + ItemVerticalBorder)


                YPos += recItem.Height
                If YPos > Me.ClientRectangle.Height Then Exit For
            Next

        End With
    End Sub

    ''' <summary>
    ''' Enables or disables the scrollbar and sets it's maximum value, given number of items in the list
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub UpdateList()
        ' Call after any change to the item count so the scrollbar range follows.
        If files.Count = 0 Then
            VScrollBar1.Enabled = False
        End If

        ' Before the first paint mSize is unmeasured, so a 16 px text height is assumed.
        If mSize.Height = 0 Then mSize.Height = 16

        Dim VisibleItems As Integer = Me.ClientRectangle.Height / (Math.Round(mSize.Height) + ItemVerticalBorder * 2)
        VisibleItems += 1

        If files.Count > VisibleItems Then
            ' Example: 30 items, 10 visible rows and the default LargeChange of 10 give Maximum
            ' 31. Dragging the scrollbar reaches values up to Maximum - LargeChange + 1 = 22,
            ' while the wheel stops at Maximum - LargeChange = 21.
            VScrollBar1.Maximum = (files.Count - VisibleItems) + 1 + VScrollBar1.LargeChange
            VScrollBar1.Enabled = True
        Else
            VScrollBar1.Enabled = False
            VScrollBar1.Value = 0
        End If
    End Sub

    Private Sub VScrollBar1_ValueChanged(sender As Object, e As EventArgs) Handles VScrollBar1.ValueChanged
        Invalidate()
    End Sub

    Public Function IsCtrlKeyPressed() As Boolean
        ' The high bit is set while the key is down at the time of the call.
        Return (GetAsyncKeyState(VK_CONTROL) And &H8000) <> 0
    End Function

    Public Function IsShiftKeyPressed() As Boolean
        Return (GetAsyncKeyState(VK_SHIFT) And &H8000) <> 0
    End Function

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Function LoadPlaylist(ByVal FilePath As String) As Boolean
        Dim FileExtension As String = IO.Path.GetExtension(FilePath)
        If StrComp(FileExtension, ".m3u", CompareMethod.Text) = 0 Then
            Return LoadM3UList(FilePath)
        ElseIf StrComp(FileExtension, ".pls", CompareMethod.Text) = 0 Then
            Return LoadPLSList(FilePath)
        End If
        Return False
    End Function

    Public Function IsPlaylist(ByVal FilePath As String) As Boolean
        Dim FileExtension As String = IO.Path.GetExtension(FilePath)
        If StrComp(FileExtension, ".m3u", CompareMethod.Text) = 0 Then
            Return True
        ElseIf StrComp(FileExtension, ".pls", CompareMethod.Text) = 0 Then
            Return True
        End If
        Return False
    End Function


    Public Function SaveM3UList(ByVal FilePath As String) As Boolean
        Dim fileall As New List(Of String)
        fileall.Add("#EXTM3U")
        'gather artist and title information
        For Each ppi As MusicFileItem In files
            'when writing m3u it first includes the title (dont create seperate extinf for title, just create a line joining artist and title with a dash
            Dim DescriptorFileLine As String

            Dim ItemText As String = ppi.Title
            If Trim(ItemText) = "" Then
                ItemText = IO.Path.GetFileNameWithoutExtension(ppi.FilePath)
            Else
                ItemText = ppi.Artist & " - " & ItemText
            End If

            ' Each entry is "#EXTINF:<length>,<Artist - Title>" followed by the path. CInt rounds
            ' the length. LoadM3UList splits on the same dash to recover artist and title.
            DescriptorFileLine = "#EXTINF:" & CInt(ppi.Length) & "," & ItemText
            fileall.Add(DescriptorFileLine)
            fileall.Add(ppi.FilePath)
        Next
        Try
            ' Written as UTF-8, which LoadM3UList reads. Any write error returns False.
            IO.File.WriteAllLines(FilePath, fileall.ToArray, New UTF8Encoding(False))
        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function

    Private Function LoadM3UList(ByVal FilePath As String) As Boolean
        Dim filelist() As String
        Try
            filelist = IO.File.ReadAllLines(FilePath, Encoding.UTF8)
        Catch ex As Exception
            Return False
        End Try

        Dim IsM3UFile As Boolean = False
        Dim IsHeaderDone As Boolean = False
        Dim ReadItem As MusicFileItem 'if metadata has been read but not yet inserted, this item is active to receive file info

        For Each FileHeaderLine As String In filelist
            FileHeaderLine = Trim(FileHeaderLine)
            If FileHeaderLine = "" Then Continue For
            If IsHeaderDone = False Then
                ' Only the first non-blank line decides the format. "#EXTM3U" turns on extended
                ' parsing; anything else makes every line a bare path.
                If FileHeaderLine = "#EXTM3U" Then IsM3UFile = True
                IsHeaderDone = True
            End If
            'if first line is header then do header scanning
            If IsM3UFile Then
                'read files
                If Strings.Left(FileHeaderLine, 8) = "#EXTINF:" Then
                    'give items size and title
                    Dim WorkingString() As String = Split(FileHeaderLine, ",", 2)
                    ' The length ends at the first comma, so a title may contain commas. A line
                    ' without a comma is dropped, and its path line is skipped because ReadItem is
                    ' Nothing.
                    If WorkingString.Count = 2 Then
                        Dim TitleDash As String = WorkingString(1)
                        'check for - divider between artist and title
                        Dim ArtistV As String
                        Dim TitleV As String
                        Dim SizeV As Integer
                        Try
                            ' The artist ends at the first " - ", as SaveM3UList writes it: "A - B - C"
                            ' gives artist "A" and title "B - C".
                            If InStr(TitleDash, " - ") > 0 Then
                                Dim ss() As String = Split(TitleDash, " - ", 2)
                                ArtistV = Trim(ss(0))
                                TitleV = Trim(ss(1))
                            Else
                                TitleV = TitleDash
                                ArtistV = ""
                            End If
                            ' The text after "#EXTINF:" is the length, and -1 is stored as 0. A
                            ' failed conversion is swallowed, leaving whatever was parsed before
                            ' it.
                            SizeV = Strings.Right(WorkingString(0), Len(WorkingString(0)) - 8)
                            If SizeV = -1 Then
                                SizeV = 0
                            End If
                        Catch ex As Exception

                        End Try
                        ReadItem = New MusicFileItem
                        ReadItem.Length = SizeV
                        ReadItem.Artist = ArtistV
                        ReadItem.Title = TitleV
                        Continue For
                    Else
                        ReadItem = Nothing
                        Continue For
                    End If
                Else
                    If ReadItem IsNot Nothing Then
                        'ohterwise directly read path
                    Else
                        'do nothing till next VEXTINF found
                        Continue For
                    End If
                End If

            Else
                Dim filename As String = IO.Path.GetFileNameWithoutExtension(FileHeaderLine)
                Dim title As String
                Dim artist As String
                If InStr(filename, "-") > 0 Then
                    'get title and artist from file name
                    Dim ss() As String = Split(filename, "-")
                    artist = ss(0)
                    title = ss(1)
                Else
                    'get title from file name
                    title = filename
                End If
                ReadItem = New MusicFileItem
                ' -1 marks that the length must be read from the audio file further down.
                ReadItem.Length = -1
                ReadItem.Artist = artist
                ReadItem.Title = title
            End If
            Try
                ' Relative paths resolve against the playlist's own folder. Paths that don't exist
                ' are not added.
                If IO.Path.IsPathRooted(FileHeaderLine) = False Then 'convert to full path if not rooted yet
                    FileHeaderLine = IO.Path.GetFullPath(IO.Path.GetDirectoryName(FilePath) & "\" & FileHeaderLine)
                End If
                If IO.File.Exists(FileHeaderLine) Then
                    ReadItem.FilePath = FileHeaderLine
                    files.Add(ReadItem)
                End If
                If ReadItem.Length = -1 Then
                    'get song length
                    ReadItem.Length = Util.UTIL_GetAudioFileLength(ReadItem.FilePath)
                    If ReadItem.Length < 0 Then ReadItem.Length = 0
                End If
            Catch ex As Exception

            End Try
            ' Metadata from an #EXTINF line applies to the next path only.
            ReadItem = Nothing
        Next

        ' True once the file could be read, even if no entries were added.
        Return True
    End Function

    Private Function LoadPLSList(ByVal FilePath As String) As Boolean
        Dim filelist() As String
        Try
            filelist = IO.File.ReadAllLines(FilePath)
        Catch ex As Exception
            Return False
        End Try

        'read metadata later hold until file found then is added directly
        Dim IsPLSFile As Boolean = False
        Dim LastFileNumber As Integer = -1
        Dim ReadItem As New MusicFileItem 'if metadata has been read but not yet written, this item is saved however
        For Each FileHeaderLine As String In filelist
            FileHeaderLine = Trim(FileHeaderLine)
            If FileHeaderLine = "" Then Continue For
            If IsPLSFile = False Then
                ' Entries count only after a "[playlist]" line. Lines before it are ignored.
                If IsPLSFile = False AndAlso FileHeaderLine = "[playlist]" Then
                    IsPLSFile = True
                End If
            Else
                'return 2 part list of file info:action*number
                Dim filedata() As String = Split(FileHeaderLine, "=")
                ' A line whose value contains "=" splits into more than two parts and is ignored.
                If filedata.Count = 2 Then

                    'read file line info
                    Dim FileInfoNumber As String = ""
                    Dim FileInfoAction As String = ""
                    ' Digits form the entry number and other characters the key: "Title3" gives
                    ' key "Title" and number "3".
                    For i As Integer = 0 To filedata(0).Length - 1
                        If IsNumeric(filedata(0)(i)) Then
                            FileInfoNumber &= filedata(0)(i)
                        Else
                            FileInfoAction &= filedata(0)(i)
                        End If
                    Next
                    If FileInfoNumber <> "" Then
                        Dim fileNumberint As Integer = FileInfoNumber
                        ' A new item starts whenever the entry number changes, so the File, Title
                        ' and Length lines of one entry must be adjacent.
                        If CDbl(FileInfoNumber) <> LastFileNumber Then
                            ReadItem = New MusicFileItem
                            LastFileNumber = FileInfoNumber
                        End If
                    End If
                    If FileInfoAction = "File" Then
                        Dim path As String = filedata(1)
                        If Not IO.Path.IsPathRooted(path) Then
                            path = IO.Path.GetFullPath(IO.Path.GetDirectoryName(FilePath) & "\" & path)
                        End If
                        'check if file exists
                        If Not IO.File.Exists(path) Then Continue For
                        ReadItem.FilePath = path
                        ' The item is added at its File line. Title or Length lines after it still
                        ' update it, because the list holds the same object.
                        files.Add(ReadItem)
                    ElseIf FileInfoAction = "Title" Then
                        'get title and artist from file name
                        Dim FileName As String = filedata(1)
                        Dim title As String
                        Dim artist As String
                        Try
                            If InStr(FileName, " - ") > 0 Then
                                Dim ss() As String = Split(FileName, " - ", 2)
                                artist = Trim(ss(0))
                                title = Trim(ss(1))
                            Else
                                'get title from file name
                                'there should always be some underscore divident
                                'but in case for now output everything to the title
                                title = FileName
                                artist = ""
                            End If
                        Catch ex As Exception
                            'if some error occurred then dump everything into the trakc
                            title = FileName
                            artist = ""
                        End Try

                        ReadItem.Title = title
                        ReadItem.Artist = artist
                    ElseIf FileInfoAction = "Length" Then
                        ReadItem.Length = filedata(1)
                    End If
                End If
            End If
        Next

        If IsPLSFile = False Then
            Return False
        Else
            'finished loading, check that titles are assigned
            For Each pi As MusicFileItem In files
                If pi.Title = "" Then pi.Title = IO.Path.GetFileNameWithoutExtension(pi.FilePath)
            Next
            Return True
        End If
    End Function

    Private Sub mnuRemoveItems_Click(sender As Object, e As EventArgs) Handles mnuRemoveItems.Click
        Dim changed As Boolean
        ' RemoveAt shifts later indices, so the scan restarts after each removal until no selected
        ' item is left.
        Do
            changed = False
            For i As Integer = 0 To files.Count - 1
                If files(i).Selected Then
                    files.RemoveAt(i)
                    changed = True
                    Exit For
                End If
            Next
        Loop While changed
        UpdateList()
        Invalidate()
    End Sub

    Public Sub ClearPlaylist()
        mnuClearList_Click(Nothing, Nothing)
    End Sub

    Private Sub mnuClearList_Click(sender As Object, e As EventArgs) Handles mnuClearList.Click
        files.Clear()
        UpdateList()
        Invalidate()
    End Sub

    Private Sub mnuOpenPlaylist_Click(sender As Object, e As EventArgs) Handles mnuOpenPlaylist.Click
        RaiseEvent AddPlaylistClicked()
    End Sub

    Private Sub mnuAddFiles_Click(sender As Object, e As EventArgs) Handles mnuAddFiles.Click
        RaiseEvent AddFilesClicked()
    End Sub

    Private Sub mnuSortByName_Click(sender As Object, e As EventArgs) Handles mnuSortByName.Click
        ' CompareMode is Shared and applies to every MusicFileItem comparison, so it is set right
        ' before each sort. List.Sort is not stable, so items that compare equal may swap.
        MusicFileItem.CompareMode = ctrlPlaylist.MusicFileItem.CompareMode_ENUM.Title
        files.Sort()
        Invalidate()
    End Sub

    Private Sub mnuSortByPath_Click(sender As Object, e As EventArgs) Handles mnuSortByPath.Click
        MusicFileItem.CompareMode = ctrlPlaylist.MusicFileItem.CompareMode_ENUM.FilePath
        files.Sort()
        Invalidate()
    End Sub

    Private Sub mnuSavePlaylist_Click(sender As Object, e As EventArgs) Handles mnuSavePlaylist.Click
        If SaveFileDialog1.ShowDialog(Me.ParentForm) = Windows.Forms.DialogResult.OK Then
            If SaveM3UList(SaveFileDialog1.FileName) = False Then
                MsgBox("Error saving list", MsgBoxStyle.Critical, "Save playlist")
            End If
        End If
    End Sub

    Public Class MusicFileItem
        Inherits AudioLibraryFileHolder
        Implements IComparable(Of MusicFileItem)

        Public Enum CompareMode_ENUM
            FilePath
            Title
        End Enum

        Public Shared CompareMode As CompareMode_ENUM

        Public Selected As Boolean

        Public Sub New()

        End Sub

        Public Sub New(ByVal SourceObj As AudioLibraryFileHolder)
            Me.FilePath = SourceObj.FilePath
            Me.Title = SourceObj.Title
            Me.Artist = SourceObj.Artist
            Me.Album = SourceObj.Album
            Me.Genre = SourceObj.Genre
            Me.Year = SourceObj.Year
            Me.Comment = SourceObj.Comment
            Me.TrackNumber = SourceObj.TrackNumber
            Me.Composer = SourceObj.Composer
            Me.Copyright = SourceObj.Copyright
            Me.Length = SourceObj.Length
            Me.DefaultProjectName = SourceObj.DefaultProjectName
        End Sub

        Public Function CompareTo(other As MusicFileItem) As Integer Implements IComparable(Of MusicFileItem).CompareTo
            Dim result As Integer
            Select Case CompareMode
                Case ctrlPlaylist.MusicFileItem.CompareMode_ENUM.FilePath
                    ' String.Compare with no options uses the current culture.
                    result = String.Compare(Me.FilePath, other.FilePath)
                Case ctrlPlaylist.MusicFileItem.CompareMode_ENUM.Title
                    result = String.Compare(Me.Artist & " - " & Me.Title, other.Artist & " - " & other.Title)
            End Select
            Return result
        End Function
    End Class

End Class
