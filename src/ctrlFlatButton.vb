' Draws a round, owner-painted button: an elliptical gradient fill, a shadow ring offset by one
' pixel, an optional centered image and a border ring, and raises Clicked on a left release inside
' the control. Paint builds the brushes and paths the first time it needs them and then reuses
' them. Resize and the color setters dispose and clear them, so the next Paint rebuilds them at
' the current size and colors. The mouse handlers only set the hover and press flags and
' invalidate. While the pointer hovers, the animation timer keeps repainting, and each Paint moves
' the highlight alpha by 2 between MinAlpha and MaxAlpha.
Imports System.Drawing.Drawing2D

Public Class ctrlFlatButton



    Private BorderPen As New Pen(Color.DarkGray, 2)
    Private BorderPenShadow As New Pen(Color.Black, 2)
    Private HLBorderPen As New Pen(Color.SkyBlue, 2)
    ''' <summary>
    ''' Translucent overlay drawn over HighlightRect while hovered; its alpha is the animated value,
    ''' reset on enter and stepped by Paint.
    ''' </summary>
    Private HighlightFXBrush As New SolidBrush(Color.FromArgb(50, Color.SkyBlue))
    Private HighlightRect As New Rectangle

    ''' <summary>
    ''' Paint reverses the pulse only after the alpha crosses these bounds, so it actually runs from
    ''' 18 up to 102 and back.
    ''' </summary>
    Private Const MinAlpha As Integer = 20
    Private Const MaxAlpha As Integer = 100

    Private pvBackColor1 As Color = Color.White
    Private pvBackColor2 As Color = Color.WhiteSmoke

    Private backBrush As LinearGradientBrush

    Private borderPath As GraphicsPath
    Private borderShadowPath As GraphicsPath

    Private imageAddX As Integer
    Private imageAddY As Integer

    Private MouseDownActive As Boolean
    Private MouseOver As Boolean
    ''' <summary>
    ''' Keeps its value between hovers; Paint changes it only when the alpha crosses a bound.
    ''' </summary>
    Private AnimateDirection As AnimateDirection_ENUM

    Private wImage As Bitmap

    Public Enum AnimateDirection_ENUM
        Up
        Down
    End Enum

    Public Event Clicked(ByVal Sender As Object)

    Public Property ImageX() As Integer
        Get
            Return imageAddX
        End Get
        Set(ByVal value As Integer)
            imageAddX = value
            Invalidate()
        End Set
    End Property
    Public Property ImageY() As Integer
        Get
            Return imageAddY
        End Get
        Set(ByVal value As Integer)
            imageAddY = value
            Invalidate()
        End Set
    End Property
    Public Property Image() As Bitmap
        Get
            Return wImage
        End Get
        Set(ByVal value As Bitmap)
            wImage = value
            Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Pen widths are Single, so the getter converts to Integer; the setter keeps all three pens
    ''' the same width.
    ''' </summary>
    Public Property BorderWidth() As Integer
        Get
            Return BorderPen.Width
        End Get
        Set(ByVal value As Integer)
            HLBorderPen.Width = value
            BorderPen.Width = value
            BorderPenShadow.Width = value
            Invalidate()
        End Set
    End Property
    Public Property HighlightBorderColor() As Color
        Get
            Return HLBorderPen.Color
        End Get
        Set(ByVal value As Color)
            HLBorderPen.Color = value
        End Set
    End Property
    Public Property BorderColor() As Color
        Get
            Return BorderPen.Color
        End Get
        Set(ByVal value As Color)
            BorderPen.Color = value
            ' The shadow pen gets alpha 230 and each channel lowered by 40, passed through
            ' Util.UTIL_FixBound with limits 0 and 255; for DarkGray each channel is 169 - 40 =
            ' 129 before that call.
            BorderPenShadow.Color = Color.FromArgb(230, Util.UTIL_FixBound(value.R - 40, 0, 255), Util.UTIL_FixBound(value.G - 40, 0, 255), Util.UTIL_FixBound(value.B - 40, 0, 255))
            Invalidate()
        End Set
    End Property
    Public Property BackColor1() As Color
        Get
            Return pvBackColor1
        End Get
        Set(ByVal value As Color)
            pvBackColor1 = value
            ' Only the cached brush is cleared; Paint recreates it from both colors on its next
            ' pass.
            If backBrush IsNot Nothing Then backBrush.Dispose()
            backBrush = Nothing
            Invalidate()
        End Set
    End Property
    Public Property BackColor2() As Color
        Get
            Return pvBackColor2
        End Get
        Set(ByVal value As Color)
            pvBackColor2 = value
            If backBrush IsNot Nothing Then backBrush.Dispose()
            backBrush = Nothing
            Invalidate()
        End Set
    End Property


    Private Sub ctrlFlatButton_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
        With HighlightFXBrush
            ' Each hover starts the pulse at the faint end; the first repaint comes from the
            ' animation timer or another invalidation.
            .Color = Color.FromArgb(MinAlpha, .Color)
        End With
        MouseOver = True
    End Sub

    Private Sub ctrlFlatButton_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseLeave
        MouseOver = False
        ' The repaint drops the overlay and restores the normal border, and the timer stops
        ' invalidating once MouseOver is False.
        Invalidate()
    End Sub

    Private Sub ctrlFlatButton_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        ' Cleared first, so a press with any other button removes an earlier pressed look.
        MouseDownActive = False
        If (e.Button = Windows.Forms.MouseButtons.Left) Then
            MouseDownActive = True
            Invalidate()
        End If
    End Sub

    Private Sub ctrlFlatButton_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        MouseDownActive = False
        Invalidate()
        ' Only a left release inside the control clicks, so dragging off the button or another
        ' mouse button does not raise Clicked.
        If (e.Button = Windows.Forms.MouseButtons.Left) AndAlso (ClientRectangle.Contains(e.X, e.Y)) Then
            RaiseEvent Clicked(Me)
        End If
    End Sub

    Private Sub ctrlFlatButton_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint

        ' Antialiasing smooths the edges of the elliptical fill, the overlay and both rings.
        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias

        If (backBrush Is Nothing) Then
            'Background brush color
            backBrush = New LinearGradientBrush(ClientRectangle, pvBackColor1, pvBackColor2, LinearGradientMode.ForwardDiagonal)
        End If


        If (borderPath Is Nothing) Then
            'Border path for the control
            borderPath = New GraphicsPath()
            ' The inset of 2 and the shrink of 5 leave room for a 2-pixel pen plus the 1-pixel
            ' shadow shift; a 40x30 control gets an ellipse at (2,2) sized 35x25.
            borderPath.AddEllipse(2, 2, ClientRectangle.Width - 5, ClientRectangle.Height - 5)
            Dim shadowTransform As New Matrix(1, 0, 0, 1, 1, 1)

            'Border shadow path for the control (same as the border path but move down and right 1 pixel)
            borderShadowPath = borderPath.Clone()
            borderShadowPath.Transform(shadowTransform)
            shadowTransform.Dispose()
        End If

        With e.Graphics

            If MouseDownActive Then

                ' The press offset moves the fill, overlay and image together; it is undone before
                ' the shadow is drawn, so the shadow stays in place.
                .TranslateTransform(1, 1)
                'Draw Background
                .FillPath(Brushes.LightCyan, borderPath)
            Else
                'Draw Background
                .FillPath(backBrush, borderPath)

            End If

            If MouseOver Then

                ' The direction flips only after the alpha has passed a bound, so the value swings
                ' between 18 and 102 and stays a valid alpha for FromArgb.
                If HighlightFXBrush.Color.A > MaxAlpha Then
                    AnimateDirection = AnimateDirection_ENUM.Down
                ElseIf HighlightFXBrush.Color.A < MinAlpha Then
                    AnimateDirection = AnimateDirection_ENUM.Up
                End If

                With HighlightFXBrush
                    Select Case AnimateDirection
                        Case AnimateDirection_ENUM.Up
                            .Color = Color.FromArgb(.Color.A + 2, .Color)
                        Case AnimateDirection_ENUM.Down
                            .Color = Color.FromArgb(.Color.A - 2, .Color)

                    End Select
                End With

                .FillEllipse(HighlightFXBrush, HighlightRect)

            End If

            If Not wImage Is Nothing Then
                Dim wX, wY As Integer
                With ClientRectangle
                    ' The / operator divides as Double, and the assignment to Integer rounds half
                    ' to even: a 50-pixel-wide control and a 15-pixel image give 25 - 7.5 = 17.5,
                    ' stored as 18.
                    wX = (.Width / 2) - (wImage.Width / 2)
                    wY = (.Height / 2) - (wImage.Height / 2)
                End With
                ' ImageX and ImageY shift the image away from the centered position.
                .DrawImage(wImage, wX + imageAddX, wY + imageAddY, wImage.Width, wImage.Height)
            End If

            If MouseDownActive Then
                .ResetTransform()
            End If

            ' The shadow ring is drawn unshifted; when pressed, the border is then moved one pixel
            ' down-right onto it, covering it so the button looks sunk.
            .DrawPath(BorderPenShadow, borderShadowPath)
            If MouseDownActive Then
                .TranslateTransform(1, 1)
            End If
            If MouseOver Then
                .DrawPath(HLBorderPen, borderPath)
            Else
                .DrawPath(BorderPen, borderPath)
            End If
            If MouseDownActive Then
                .ResetTransform()
            End If


        End With
    End Sub

    Private Sub ctrlFlatButton_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Both paths are disposed together because Paint checks only borderPath before rebuilding
        ' both.
        If borderPath IsNot Nothing Then borderPath.Dispose() : borderShadowPath.Dispose()
        If backBrush IsNot Nothing Then backBrush.Dispose()
        borderPath = Nothing
        backBrush = Nothing
        ' The overlay rectangle uses the same geometry as the borderPath ellipse (inset 2, shrunk
        ' by 5), so it fills the same face.
        HighlightRect = ClientRectangle
        HighlightRect.X = 2
        HighlightRect.Y = 2
        HighlightRect.Width -= 5
        HighlightRect.Height -= 5
    End Sub

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        BorderColor = BorderColor

    End Sub

    Private Sub tmrAnimation_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrAnimation.Tick

        ' The timer drives the animation: each tick while hovered causes one Paint, and each Paint
        ' moves the alpha by 2.
        If MouseOver Then
            Invalidate()
        End If

    End Sub
End Class
