' Draws an audio snapshot as a waveform across the control and overlays a playback cursor, a loop
' area and numbered marks that the user can drag. Marks are kept in seconds and turned into pixels
' through PixelsPerSec, which maps the snapshot's whole length onto the control width. Paint
' records each mark's circle in MarkRectangle, and the mouse handlers hit-test those rectangles.
' MouseDown starts a drag, MouseMove sets a preview column that Paint draws, and MouseUp commits
' the move, toggles the loop mark, or raises Clicked for a plain click. Without a snapshot, only
' the background is painted.
Imports System.Drawing.Drawing2D

Public Class waveformViewer
    ''' <summary>
    ''' Height in pixels of the top strip that holds the mark circles; the waveform band starts
    ''' below it.
    ''' </summary>
    Private Const SnapshotStartY As Integer = 16
    Public wSnapshot As WaveSnapshot

    Private gradientColor1 As Color = Color.DarkBlue
    Private gradientColor2 As Color = Color.RoyalBlue
    Private gradient1 As LinearGradientBrush
    Private gradient2 As LinearGradientBrush
    Private MarkRectangle(9) As Rectangle

    ''' <summary>
    ''' Both mark arrays have ten slots, 0 to 9. The loops run from 0 to wTotalMarks, so one more
    ''' mark is drawn than this value.
    ''' </summary>
    Private wTotalMarks As Integer = 9
    Private wMarks(9) As Double

    Private MarkPen As New Pen(Color.FromArgb(200, Color.White), 1)
    Private MarkPenShadow As New Pen(Color.FromArgb(180, Color.White), 1)
    Private BackPen As New Pen(Color.LightSteelBlue, 1)
    Private PlaybackCursorPen As New Pen(Color.FromArgb(180, Color.Red), 2)
    Private LoopAreaBrush As New SolidBrush(Color.FromArgb(128, 255, 255, 255))
    Private wMarkFont As New Font("Arial", 12, FontStyle.Regular, GraphicsUnit.Pixel)

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Event MarkMoved(ByVal Index As Integer)
    Public Event Clicked(ByVal X As Integer, ByVal Sec As Double)

    Private wLoopMarkN As Integer

    ''' <summary>
    ''' -1 means no loop. Any other value is the mark where the highlighted loop area starts; the
    ''' area runs to the next mark or to the right edge.
    ''' </summary>
    Public Property LoopMark() As Integer
        Get
            Return wLoopMarkN
        End Get
        Set(ByVal Value As Integer)
            wLoopMarkN = UTIL_FixBound(Value, -1, wTotalMarks)
            Me.Invalidate()
        End Set
    End Property

    Private wPlaybackCursorSEC As Double
    Private wPlaybackCursorX As Integer
    ''' <summary>
    ''' Converts seconds to a pixel column and repaints only when that column changes, so repeated
    ''' updates at the same pixel cost nothing. Without a snapshot the value is stored, but the
    ''' drawn column stays where it was.
    ''' </summary>
    Public Property PlaybackCursorSEC() As Double
        Get
            Return wPlaybackCursorSEC
        End Get
        Set(ByVal Value As Double)
            wPlaybackCursorSEC = Value
            If wSnapshot IsNot Nothing Then
                Dim newx As Integer
                newx = wPlaybackCursorSEC * PixelsPerSec
                If newx <> wPlaybackCursorX Then
                    wPlaybackCursorX = newx
                    Me.Invalidate()
                End If
            End If
        End Set
    End Property

    Public Property MarkFont() As Font
        Get
            Return wMarkFont
        End Get
        Set(ByVal Value As Font)
            wMarkFont = Value
        End Set
    End Property
    Public Property TotalMarks() As Integer
        Get
            Return wTotalMarks
        End Get
        Set(ByVal Value As Integer)
            If Value > 9 Then Value = 9
            If Value < 1 Then Value = 1
            wTotalMarks = Value
        End Set
    End Property

    ''' <summary>
    ''' Default property, so Me(i) reads or sets mark i in seconds, and setting it repaints.
    ''' </summary>
    Default Public Property Marks(ByVal Index As Integer) As Double
        Get
            Return wMarks(Index)
        End Get
        Set(ByVal Value As Double)
            wMarks(Index) = Value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Drag state: MouseDown sets it, MouseMove and Paint read it, and MouseUp clears it.
    ''' </summary>
    Private MoveMarkMode As Boolean
    Private MoveMarkIndex As Integer
    Private MoveMarkPrevX As Integer
    Private MoveMarkStartX As Integer
    Private MoveMarkStartY As Integer

    ''' <summary>
    ''' Pixel limits taken from the neighbouring marks when a drag starts. MoveMarkCurX is the
    ''' preview column that Paint uses while the pointer stays inside the control.
    ''' </summary>
    Private MoveMinX As Integer
    Private MoveMaxX As Integer
    Private MoveMarkOutsideBounds As Boolean
    Private MoveMarkCurX As Integer

    Private Sub waveformViewer_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        If wSnapshot Is Nothing Then Exit Sub
        ' A drag that is still open is dropped by calling MouseUp with no event data, which
        ' repaints without committing the mark.
        If MoveMarkMode Then waveformViewer_MouseUp(Nothing, Nothing)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim i As Integer
            ' Hit-tests the circles that Paint stored, and the first match wins. Setting
            ' MoveMarkPrevX to -10 makes the first MouseMove count as a change.
            For i = 0 To wTotalMarks
                If MarkRectangle(i).IsEmpty = False AndAlso MarkRectangle(i).Contains(e.X, e.Y) Then
                    MoveMarkMode = True
                    MoveMarkIndex = i
                    MoveMarkStartX = e.X
                    MoveMarkStartY = e.Y
                    MoveMarkPrevX = -10
                    MoveMarkOutsideBounds = False

                    util_AddMarkMinMaxX(i)
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Limits the drag to the span between the previous and next marks, or to the edges for the
    ''' first and last mark. Example: at 50 pixels per second with neighbours at 2 s and 4 s,
    ''' MoveMinX is 100 and MoveMaxX is 200, so the handlers pass 100 and 192 as limits.
    ''' </summary>
    Private Sub util_AddMarkMinMaxX(ByVal MarkIndex As Integer)

        'Add snap for min/max
        Dim PixelsPerSecD As Double = PixelsPerSec
        If MarkIndex - 1 < 0 Then
            MoveMinX = 0
        Else
            MoveMinX = wMarks(MarkIndex - 1) * PixelsPerSecD
        End If
        If MarkIndex + 1 > TotalMarks Then
            MoveMaxX = Me.ClientRectangle.Width - 2
        Else
            MoveMaxX = wMarks(MarkIndex + 1) * PixelsPerSecD
        End If
    End Sub

    Private Sub waveformViewer_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        If wSnapshot Is Nothing Then Exit Sub
        If MoveMarkMode Then
            If Me.ClientRectangle.Contains(e.X, e.Y) Then
                If e.X <> MoveMarkPrevX Then
                    Dim CurX As Integer
                    ' Offsets the mark's stored column by the total pointer travel since
                    ' MouseDown, not since the last move, so no error builds up across events.
                    CurX = MarkX(MoveMarkIndex) + (e.X - MoveMarkStartX)
                    CurX = UTIL_FixBound(CurX, MoveMinX, MoveMaxX - 8)
                    MoveMarkCurX = CurX

                    Me.Invalidate()
                    MoveMarkPrevX = e.X
                    MoveMarkOutsideBounds = False
                End If
            Else
                ' Leaving the control marks the drag as outside, and Paint draws the mark at its
                ' stored place until the pointer returns. Only the first exit repaints.
                If MoveMarkOutsideBounds = False Then
                    MoveMarkOutsideBounds = True
                    Me.Invalidate()
                End If
            End If
        End If
    End Sub

    Private Sub waveformViewer_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        If wSnapshot Is Nothing Then Exit Sub
        If MoveMarkMode Then
            MoveMarkMode = False
            ' A release outside the control, or a cancel with no event data, drops the drag and
            ' repaints the mark at its old place.
            If e IsNot Nothing AndAlso Me.ClientRectangle.Contains(e.X, e.Y) Then
                Dim Diff As Integer
                Diff = e.X - MoveMarkStartX

                Dim CurX As Integer
                ' Writing through MarkX turns the pixel column back into seconds and repaints
                ' through the Marks setter.
                CurX = MarkX(MoveMarkIndex) + Diff

                CurX = UTIL_FixBound(CurX, MoveMinX, MoveMaxX - 8)
                MarkX(MoveMarkIndex) = CurX

                ' A press and release on the same column counts as a click on the mark, which
                ' toggles that mark as the loop start instead of moving it.
                If Diff <> 0 Then
                    RaiseEvent MarkMoved(MoveMarkIndex)
                Else
                    If LoopMark = MoveMarkIndex Then
                        LoopMark = -1
                    Else
                        LoopMark = MoveMarkIndex
                    End If
                End If
            Else
                Me.Invalidate()
            End If
        Else
            If e.Button = Windows.Forms.MouseButtons.Left Then
                RaiseEvent Clicked(e.X, e.X / PixelsPerSec)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Empty rectangles fail the MouseDown hit test, so clicks on marks that are no longer drawn
    ''' are ignored.
    ''' </summary>
    Private Sub utilClearMarkRectangles()
        Dim i As Integer
        For i = 0 To wTotalMarks
            MarkRectangle(i) = Nothing
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds both brushes so the band fades from dark at the top strip to light at the middle
    ''' and back to dark at the bottom. The old brushes are disposed first, and DrawWaveForm skips
    ''' the fill until the first Resize has created them.
    ''' </summary>
    Private Sub waveformViewer_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Dim Middle As Integer = Me.ClientRectangle.Height - SnapshotStartY
        Middle = Middle / 2 + SnapshotStartY
        If gradient1 IsNot Nothing Then gradient1.Dispose() : gradient2.Dispose()
        gradient1 = New LinearGradientBrush(New Point(0, SnapshotStartY), New Point(0, Middle), gradientColor1, gradientColor2)
        gradient2 = New LinearGradientBrush(New Point(0, Middle), New Point(0, Me.ClientRectangle.Height), gradientColor2, gradientColor1)
    End Sub

    Public Property Snapshot() As WaveSnapshot
        Get
            Return wSnapshot
        End Get
        Set(ByVal Value As WaveSnapshot)
            wSnapshot = Value
            Me.Invalidate()
        End Set
    End Property

    Private Sub waveformViewer_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        If wSnapshot Is Nothing Then
            utilClearMarkRectangles()

            With Me.ClientRectangle 'Outer border
                Using BackBrush As New SolidBrush(BackPen.Color)
                    e.Graphics.FillRectangle(BackBrush, 0, 0, .Width - 1, .Height - 1)
                End Using
            End With

            If Me.DesignMode Then 'Design border
                With Me.ClientRectangle
                    e.Graphics.DrawRectangle(Pens.Black, 0, 0, .Width - 1, .Height - 1)
                End With
                e.Graphics.DrawString(Me.Name, Me.Font, Brushes.Black, 4, 4)
            End If
        Else
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias 'Prepare for lines
            DrawWaveForm(e)  'Draw waveform

            'Cursor
            e.Graphics.DrawLine(PlaybackCursorPen, wPlaybackCursorX, 0, wPlaybackCursorX, Me.ClientRectangle.Height)

            'Loop
            Dim PixelsPerSecD As Double = PixelsPerSec
            ' The loop area runs from the loop mark to the next mark, or to the right edge when
            ' the loop mark is the last one.
            If wLoopMarkN <> -1 Then
                Dim loopX1 As Integer
                Dim loopX2 As Integer
                loopX1 = Me(wLoopMarkN) * PixelsPerSecD
                If wLoopMarkN + 1 > wTotalMarks Then
                    loopX2 = Me.ClientRectangle.Right - 1
                Else
                    loopX2 = Me(wLoopMarkN + 1) * PixelsPerSecD
                End If
                e.Graphics.FillRectangle(LoopAreaBrush, loopX1, 0, loopX2 - loopX1, Me.ClientRectangle.Height)
            End If

            Dim i As Integer
            e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

            ' Each mark gets a line and a one-pixel shadow from y 8 to the bottom, then its
            ' circle. The circle's rectangle is kept for hit testing, and the mark being dragged
            ' uses the preview column.
            For i = 0 To wTotalMarks
                Dim wRect As Rectangle

                wRect = Nothing
                wRect.Y = 0
                wRect.X = Me(i) * PixelsPerSecD

                If MoveMarkMode And MoveMarkOutsideBounds = False And MoveMarkIndex = i Then  'Moving
                    wRect.X = MoveMarkCurX
                End If

                wRect.Height = 16
                wRect.Width = 16

                e.Graphics.DrawLine(MarkPen, wRect.X, 8, wRect.X, Me.ClientRectangle.Height)
                e.Graphics.DrawLine(MarkPenShadow, wRect.X + 1, 8, wRect.X + 1, Me.ClientRectangle.Height)

                DrawMark(wRect, i, e.Graphics)
                MarkRectangle(i) = wRect
            Next
        End If
    End Sub

    ''' <summary>
    ''' Total seconds are the per-channel entry count, rounded, times RatioMS / 1000. Example: 2000
    ''' entries, 2 channels and RatioMS 10 give 10 s, so a 500-pixel-wide control gets 50 pixels per
    ''' second.
    ''' </summary>
    Private ReadOnly Property PixelsPerSec() As Double
        Get
            Dim wTotalSeconds As Double
            wTotalSeconds = CInt(wSnapshot.TotalSamples / wSnapshot.Channels) * (wSnapshot.RatioMS / 1000)
            Return Me.ClientRectangle.Width / wTotalSeconds
        End Get
    End Property

    ''' <summary>
    ''' Pixel-column view of mark Index: reads are rounded to whole pixels, and writes are divided
    ''' back into seconds.
    ''' </summary>
    Private Property MarkX(ByVal Index As Integer) As Integer
        Get
            Return Me(Index) * PixelsPerSec
        End Get
        Set(ByVal Value As Integer)
            Me(Index) = Value / PixelsPerSec
        End Set
    End Property

    ''' <summary>
    ''' Fills the band with the gradients, then for each pixel column paints the background colour
    ''' above and below a centred bar. The bar's height follows the snapshot value, so the gradient
    ''' that stays visible forms the waveform.
    ''' </summary>
    Private Sub DrawWaveForm(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim bandHeight As Integer = Me.ClientRectangle.Height - SnapshotStartY '117 - 16 = 101
        If gradient1 IsNot Nothing AndAlso gradient2 IsNot Nothing Then
            With e.Graphics
                .FillRectangle(gradient1, 0, SnapshotStartY, Me.ClientRectangle.Width, CInt(bandHeight / 2))
                .FillRectangle(gradient2, 0, CInt(SnapshotStartY + bandHeight / 2), Me.ClientRectangle.Width, CInt(bandHeight / 2))
            End With
        End If

        ' The snapshot index moves TotalSamples / (width - 1) per column, so the last column
        ' reaches the end of the data.
        Dim ratio As Double = wSnapshot.TotalSamples / (Me.ClientRectangle.Width - 1)
        Dim maxWidth As Integer = Me.ClientRectangle.Width - 1
        Dim snapshotHeight As Integer = Me.ClientRectangle.Height

        Dim RawY As Double = 0
        For x As Integer = 0 To maxWidth     'For every pixel across the control
            Dim realY As Integer = wSnapshot.SafeMonoData(RawY)

            Dim Y As Integer  'Scaled Y up/down from center to snapshot height, always > 0
            ' The value is scaled against 65535 to the band height, with a minimum of 1 pixel.
            ' Example: band 101 and realY 32767 give Y 50, so YTop is 16 + 25.5, rounded to 42.
            Y = bandHeight * (realY / 65535)
            If Y < 1 Then Y = 1

            Dim YTop As Integer
            YTop = SnapshotStartY + (bandHeight - Y) / 2
            Dim YBottom As Integer
            YBottom = (bandHeight - Y) / 2

            e.Graphics.DrawLine(BackPen, x, 0, x, YTop)
            ' The bottom margin is measured up from the control's bottom, so it matches the top
            ' margin below the strip.
            e.Graphics.DrawLine(BackPen, x, snapshotHeight, x, snapshotHeight - YBottom)

            RawY += ratio
        Next
    End Sub

    ''' <summary>
    ''' Centres the mark number in its 16-pixel circle using the measured text size.
    ''' </summary>
    Private Sub DrawMark(ByVal wRect As Rectangle, ByVal MarkN As Integer, ByVal Graphics As Graphics)
        Dim strSize As SizeF
        strSize = Graphics.MeasureString(MarkN, wMarkFont)

        Dim x As Integer
        x = wRect.Left + wRect.Width / 2 - strSize.Width / 2

        Dim y As Integer
        y = wRect.Top + wRect.Height / 2 - strSize.Height / 2

        Graphics.FillEllipse(Brushes.OldLace, wRect)
        Graphics.DrawEllipse(Pens.RoyalBlue, wRect)
        Graphics.DrawString(MarkN, wMarkFont, Brushes.DarkBlue, x, y)

    End Sub

    Private Sub ClearLoopAreaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClearLoop.Click
        LoopMark = -1            'Clear previous loop (if any)
    End Sub

    Private Sub mnuResetMarks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuResetMarks.Click
        If wSnapshot Is Nothing Then Exit Sub
        Dim MarkStep As Double
        Dim wMark As Double
        Dim i As Integer
        ' The marks are spread one step apart from the start over the snapshot's length, as the
        ' project spreads them for a new song; MarkMoved lets the owner take each one.
        MarkStep = CInt(wSnapshot.TotalSamples / wSnapshot.Channels) * (wSnapshot.RatioMS / 1000) / (wTotalMarks + 1)
        ' Example: 10 s of audio with wTotalMarks 9 gives a step of 1 s and marks at 0 through 9
        ' s.
        wMark = 0
        For i = 0 To wTotalMarks
            Me(i) = wMark
            RaiseEvent MarkMoved(i)
            wMark += MarkStep
        Next
    End Sub
End Class
