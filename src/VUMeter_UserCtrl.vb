' Draws a horizontal meter as a row of evenly spaced vertical blocks, filling a share of them
' equal to Value/MaxValue, with each filled block's colour stepping linearly from Color1 toward
' Color2. Empty blocks and a border can also be drawn. Each property setter stores its field,
' raises its change event and calls UpdatevDC, which repaints; Paint hands its Graphics to ReDraw.
' The Resize handler computes the block count, the start colour and the per-block colour steps
' into fields that ReDraw reads. Until Resize has run, TotalBlocks stays -1 and ReDraw draws
' nothing.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class VUMeter_UserCtrl
    Inherits System.Windows.Forms.UserControl


    Const m_def_ShowEmptyBars As Boolean = False
    ''' <summary>
    ''' The colour defaults here are OLE colour integers, turned into Color values by
    ''' ColorTranslator.FromOle in InitProperties and ReadProperties.
    ''' </summary>
    Const m_def_EmptyBarColor As Integer = &H404040
    ''' <summary>
    ''' BarShapeWidth is the painted width of one block, and BarWidth is the horizontal pitch from
    ''' one block to the next, so the gap between blocks is BarWidth minus BarShapeWidth.
    ''' </summary>
    Const m_def_BarShapeWidth As Short = 2
    Const m_def_BarWidth As Short = 3
    Const m_def_MaxValue As Short = 100
    Const m_def_Value As Short = 0
    Const m_def_Color1 As Integer = &HC000
    Const m_def_Color2 As Integer = &H60FF
    Const m_def_BorderVisible As Boolean = True
    Const m_def_BorderColor As Short = 0
    'Property Variables:
    Dim m_ShowEmptyBars As Boolean
    Dim m_EmptyBarColor As System.Drawing.Color
    Dim m_BarShapeWidth As Integer
    Dim m_BarWidth As Integer
    Dim m_MaxValue As Integer
    Dim m_Value As Integer
    Dim m_Color1 As System.Drawing.Color
    Dim m_Color2 As System.Drawing.Color
    Dim m_BorderVisible As Boolean
    Dim m_BorderColor As System.Drawing.Color
    'Event Declarations:
    Event MaxValueChange()
    Event BorderVisibleChange()
    Event EmptyBarColorChange()
    Event ValueChange()
    Event Color2Change()
    Event BackColorChange()
    Event ShowEmptyBarsChange()
    Event BarShapeWidthChange()
    Event Color1Change()
    Event BorderColorChange()
    Event BarWidthChange()
    Event Click(ByVal Sender As Object, ByVal e As EventArgs)
    Event DblClick_renamed(ByVal Sender As Object, ByVal e As EventArgs)
    Event KeyDown(ByVal Sender As Object, ByVal e As KeyDownEventArgs)
    Event KeyPress(ByVal Sender As Object, ByVal e As KeyPressEventArgs)
    Event KeyUp(ByVal Sender As Object, ByVal e As KeyUpEventArgs)
    Event MouseDown(ByVal Sender As Object, ByVal e As MouseDownEventArgs)
    Event MouseMove(ByVal Sender As Object, ByVal e As MouseMoveEventArgs)
    Event MouseUp(ByVal Sender As Object, ByVal e As MouseUpEventArgs)

    ''' <summary>
    ''' A value of -1 means Resize has not run yet, and ReDraw returns at once while it holds.
    ''' </summary>
    Dim TotalBlocks As Integer = -1
    Dim bottomY As Integer
    ''' <summary>
    ''' The start colour components, taken from Color1, and the amount each component changes per
    ''' block, set by Resize and read by ReDraw.
    ''' </summary>
    Dim b1 As Integer
    Dim r1 As Integer
    Dim g1 As Integer
    Dim bFactor As Double
    Dim rFactor As Double
    Dim gFactor As Double

    ' properties
    Public Property ShowEmptyBars() As Boolean
        Get
            ShowEmptyBars = m_ShowEmptyBars
        End Get
        Set(ByVal Value As Boolean)

            m_ShowEmptyBars = Value
            RaiseEvent ShowEmptyBarsChange()
            UpdatevDC()
        End Set
    End Property

    Public Property EmptyBarColor() As System.Drawing.Color
        Get
            EmptyBarColor = m_EmptyBarColor
        End Get
        Set(ByVal Value As System.Drawing.Color)

            m_EmptyBarColor = Value
            RaiseEvent EmptyBarColorChange()
            UpdatevDC()
        End Set
    End Property

    Public Overrides Property BackColor() As System.Drawing.Color
        Get
            BackColor = MyBase.BackColor()
        End Get
        Set(ByVal Value As System.Drawing.Color)
            MyBase.BackColor() = Value
            RaiseEvent BackColorChange()
            UpdatevDC()
        End Set
    End Property

    Public Property BarShapeWidth() As Integer
        Get
            BarShapeWidth = m_BarShapeWidth
        End Get
        Set(ByVal Value As Integer)

            m_BarShapeWidth = Value
            RaiseEvent BarShapeWidthChange()
            UpdatevDC()
        End Set
    End Property

    Public Property BarWidth() As Integer
        Get
            BarWidth = m_BarWidth
        End Get
        Set(ByVal Value As Integer)

            ' A BarWidth of 0 is stored as given here, but Resize later replaces it with 4.
            m_BarWidth = Value
            RaiseEvent BarWidthChange()
            ' The block count and colour steps depend on the bar width, so they are recomputed.
            VUMeter_UserCtrl_Resize(Me, New EventArgs())
            UpdatevDC()

        End Set
    End Property

    Public Property MaxValue() As Integer
        Get
            MaxValue = m_MaxValue
        End Get
        Set(ByVal Value As Integer)

            m_MaxValue = Value
            RaiseEvent MaxValueChange()
            UpdatevDC()
        End Set
    End Property

    Public Property Value() As Integer
        Get
            Value = m_Value
        End Get
        Set(ByVal Value As Integer)

            m_Value = Value
            RaiseEvent ValueChange()
            UpdatevDC()
        End Set
    End Property

    Public Property Color1() As System.Drawing.Color
        Get
            Color1 = m_Color1
        End Get
        Set(ByVal Value As System.Drawing.Color)

            m_Color1 = Value
            RaiseEvent Color1Change()
            ' The start colour and the per-block steps are cached by Resize, so a new Color1 or
            ' Color2 must go through it before the repaint.
            VUMeter_UserCtrl_Resize(Me, New EventArgs())
            UpdatevDC()
        End Set
    End Property

    Public Property Color2() As System.Drawing.Color
        Get
            Color2 = m_Color2
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_Color2 = Value
            RaiseEvent Color2Change()
            VUMeter_UserCtrl_Resize(Me, New EventArgs())
            UpdatevDC()
        End Set
    End Property

    Public Property BorderVisible() As Boolean
        Get
            BorderVisible = m_BorderVisible
        End Get
        Set(ByVal Value As Boolean)

            m_BorderVisible = Value
            RaiseEvent BorderVisibleChange()
            UpdatevDC()
        End Set
    End Property

    Public Property BorderColor() As System.Drawing.Color
        Get
            BorderColor = m_BorderColor
        End Get
        Set(ByVal Value As System.Drawing.Color)

            m_BorderColor = Value
            RaiseEvent BorderColorChange()
            UpdatevDC()
        End Set
    End Property

    Private Sub VUMeter_UserCtrl_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Click
        ' Re-raises the base click as this control's own Click event, with Me as sender and
        ' Nothing as the arguments.
        RaiseEvent Click(Me, Nothing)
    End Sub

    Private Sub VUMeter_UserCtrl_DoubleClick(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.DoubleClick
        RaiseEvent DblClick_renamed(Me, Nothing)
    End Sub

    ' properties
    Private Sub UserControl_InitProperties()
        ' Sets every stored property to its default; BackColor is not touched here.
        m_BarShapeWidth = m_def_BarShapeWidth
        m_BarWidth = m_def_BarWidth
        m_MaxValue = m_def_MaxValue
        m_Value = m_def_Value
        m_Color1 = System.Drawing.ColorTranslator.FromOle(m_def_Color1)
        m_Color2 = System.Drawing.ColorTranslator.FromOle(m_def_Color2)
        m_BorderVisible = m_def_BorderVisible
        m_BorderColor = System.Drawing.ColorTranslator.FromOle(m_def_BorderColor)
        m_ShowEmptyBars = m_def_ShowEmptyBars
        m_EmptyBarColor = System.Drawing.ColorTranslator.FromOle(m_def_EmptyBarColor)
    End Sub

    Private Sub VUMeter_UserCtrl_Paint(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ReDraw(eventArgs.Graphics)
    End Sub

    Private Sub UserControl_ReadProperties(ByRef PropBag As Object)
        ' Each ReadProperty call returns the given default when the bag has no entry for the key,
        ' so missing entries fall back to the m_def_ values.
        MyBase.BackColor() = System.Drawing.ColorTranslator.FromOle(PropBag.ReadProperty("BackColor", &H8000000F))
        m_BarShapeWidth = PropBag.ReadProperty("BarShapeWidth", m_def_BarShapeWidth)
        m_BarWidth = PropBag.ReadProperty("BarWidth", m_def_BarWidth)
        m_MaxValue = PropBag.ReadProperty("MaxValue", m_def_MaxValue)
        m_Value = PropBag.ReadProperty("Value", m_def_Value)
        m_Color1 = System.Drawing.ColorTranslator.FromOle(PropBag.ReadProperty("Color1", m_def_Color1))
        m_Color2 = System.Drawing.ColorTranslator.FromOle(PropBag.ReadProperty("Color2", m_def_Color2))
        m_BorderVisible = PropBag.ReadProperty("BorderVisible", m_def_BorderVisible)
        m_BorderColor = System.Drawing.ColorTranslator.FromOle(PropBag.ReadProperty("BorderColor", m_def_BorderColor))
        m_ShowEmptyBars = PropBag.ReadProperty("ShowEmptyBars", m_def_ShowEmptyBars)
        m_EmptyBarColor = System.Drawing.ColorTranslator.FromOle(PropBag.ReadProperty("EmptyBarColor", m_def_EmptyBarColor))
    End Sub

    Private Sub UserControl_WriteProperties(ByRef PropBag As Object)
        PropBag.WriteProperty("BackColor", System.Drawing.ColorTranslator.ToOle(MyBase.BackColor()), &H8000000F)
        PropBag.WriteProperty("BarShapeWidth", m_BarShapeWidth, m_def_BarShapeWidth)
        PropBag.WriteProperty("BarWidth", m_BarWidth, m_def_BarWidth)
        PropBag.WriteProperty("MaxValue", m_MaxValue, m_def_MaxValue)
        PropBag.WriteProperty("Value", m_Value, m_def_Value)
        PropBag.WriteProperty("Color1", m_Color1, m_def_Color1)
        PropBag.WriteProperty("Color2", m_Color2, m_def_Color2)
        PropBag.WriteProperty("BorderVisible", m_BorderVisible, m_def_BorderVisible)
        PropBag.WriteProperty("BorderColor", m_BorderColor, m_def_BorderColor)
        PropBag.WriteProperty("ShowEmptyBars", m_ShowEmptyBars, m_def_ShowEmptyBars)
        PropBag.WriteProperty("EmptyBarColor", m_EmptyBarColor, m_def_EmptyBarColor)
    End Sub

    Private Sub VUMeter_UserCtrl_Resize(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        ' Stops the division below from dividing by zero, and leaves the stored bar width at 4.
        If (m_BarWidth = 0) Then
            m_BarWidth = 4
        End If
        ' Assigning to an Integer under Option Strict Off rounds the quotient. For example, a
        ' width of 100 with BarWidth 3 gives 33.33, which becomes 33 blocks.
        TotalBlocks = Me.Width / m_BarWidth
        GetRGB(System.Drawing.ColorTranslator.ToOle(m_Color1), r1, g1, b1)
        Dim r2 As Integer
        Dim g2 As Integer
        Dim b2 As Integer
        GetRGB(System.Drawing.ColorTranslator.ToOle(m_Color2), r2, g2, b2)
        ' Each step is the total change in a component spread over TotalBlocks. For example, red
        ' going from 0 to 255 over 33 blocks gives a step of about 7.73 per block.
        rFactor = (r2 - r1) / TotalBlocks
        gFactor = (g2 - g1) / TotalBlocks
        bFactor = (b2 - b1) / TotalBlocks
        ' Blocks are drawn from y = 2 down to this line, which leaves a 2-pixel margin at the top
        ' and bottom for the border.
        bottomY = Me.Height - 2

    End Sub

    ''' <summary>
    ''' Splits an OLE colour integer into its parts: red is the low byte, green is the next byte,
    ''' and blue is the third. For example, &amp;H123456 gives r = &amp;H56, g = &amp;H34 and b =
    ''' &amp;H12.
    ''' </summary>
    Private Sub GetRGB(ByVal wColor As Integer, ByRef r As Integer, ByRef g As Integer, ByRef b As Integer)
        r = wColor And 255
        g = (wColor \ 256) And 255
        b = (wColor \ 65536) And 255
    End Sub

    ' the actual "drawing"
    Private Sub ReDraw(ByVal e As Graphics)
        If (TotalBlocks = -1) Or (m_MaxValue = 0) Then Return
        ' Clamping writes back to m_Value, so the Value property afterwards returns the clamped
        ' figure.
        If m_Value < 0 Then m_Value = 0
        If m_Value > m_MaxValue Then m_Value = m_MaxValue
        Dim fNumOfBlocks As Single
        ' For example, 33 blocks with Value 50 and MaxValue 100 gives 16.5. The Integer loop
        ' counter rounds this limit to 16 (banker's rounding), so blocks 0 through 16 are filled.
        fNumOfBlocks = (TotalBlocks * (m_Value / m_MaxValue))
        ' Without this, a small fraction such as 0.3 would round to 0 and the loop would still
        ' draw block 0. With -1 the loop runs zero times.
        If fNumOfBlocks < 0.5 Then
            fNumOfBlocks = -1
        End If
        Dim i As Integer
        Dim x As Integer
        Dim x2 As Integer
        For i = 0 To fNumOfBlocks
            ' Block i gets the start colour plus i steps. The Double results are turned into
            ' Integers for FromArgb, and alpha is kept fully opaque.
            Dim colorNow As System.Drawing.Color = System.Drawing.Color.FromArgb(255, r1 + (i * rFactor), g1 + (i * gFactor), b1 + (i * bFactor))
            Dim myBrush As New System.Drawing.SolidBrush(colorNow)
            x = i * m_BarWidth
            x2 = x + m_BarShapeWidth
            ' The rectangle starts at x, the block's pitch position, and is BarShapeWidth wide and
            ' bottomY - 2 pixels tall.
            e.FillRectangle(myBrush, x, 2, x2 - x, bottomY - 2)
            ' A new brush is made for each block because each block has its own colour, and each
            ' one is disposed straight away.
            myBrush.Dispose()
        Next

        'to draw Empty Bars
        If m_ShowEmptyBars Then
            Dim emptyBrush As New System.Drawing.SolidBrush(m_EmptyBarColor)
            ' After the filled loop, i holds one past the last filled block (0 when nothing was
            ' filled), so the empty blocks carry on from there through TotalBlocks inclusive.
            For i = i To TotalBlocks
                x = i * m_BarWidth
                x2 = x + m_BarShapeWidth
                e.FillRectangle(emptyBrush, x, 2, x2 - x, bottomY - 2)
            Next
            emptyBrush.Dispose()
        End If

        ' The border is drawn last, so it lies over the outer edge of any block.
        If m_BorderVisible Then
            Using BorderPen As New System.Drawing.Pen(m_BorderColor)
                ' One is taken off the width and height because DrawRectangle covers one pixel
                ' more than the size it is given, which keeps the right and bottom edges inside
                ' the control.
                e.DrawRectangle(BorderPen, 0, 0, Me.Width - 1, Me.Height - 1)
            End Using

        End If
    End Sub

    Private Sub UpdatevDC()
        ' Refresh invalidates the control and repaints it at once, so every property set leads
        ' straight through Paint to ReDraw.
        Refresh()
    End Sub

    ''' <summary>
    ''' Holds a mouse button, shift state and position as public fields. The ByRef constructor
    ''' arguments are only read and copied into the fields.
    ''' </summary>
    <System.Runtime.InteropServices.ProgId("MouseUpEventArgs_NET.MouseUpEventArgs")> Public NotInheritable Class MouseUpEventArgs
        Inherits EventArgs
        Public Button As Short
        Public Shift As Short
        Public X As Single
        Public Y As Single
        Public Sub New(ByRef Button As Short, ByRef Shift As Short, ByRef X As Single, ByRef Y As Single)
            MyBase.New()
            Me.Button = Button
            Me.Shift = Shift
            Me.X = X
            Me.Y = Y
        End Sub
    End Class

    ''' <summary>
    ''' Has the same shape as MouseUpEventArgs: button, shift state and position copied from the
    ''' constructor arguments.
    ''' </summary>
    <System.Runtime.InteropServices.ProgId("MouseMoveEventArgs_NET.MouseMoveEventArgs")> Public NotInheritable Class MouseMoveEventArgs
        Inherits EventArgs
        Public Button As Short
        Public Shift As Short
        Public X As Single
        Public Y As Single
        Public Sub New(ByRef Button As Short, ByRef Shift As Short, ByRef X As Single, ByRef Y As Single)
            MyBase.New()
            Me.Button = Button
            Me.Shift = Shift
            Me.X = X
            Me.Y = Y
        End Sub
    End Class
    ''' <summary>
    ''' Has the same fields and constructor as the other mouse argument classes.
    ''' </summary>
    <System.Runtime.InteropServices.ProgId("MouseDownEventArgs_NET.MouseDownEventArgs")> Public NotInheritable Class MouseDownEventArgs
        Inherits EventArgs
        Public Button As Short
        Public Shift As Short
        Public X As Single
        Public Y As Single
        Public Sub New(ByRef Button As Short, ByRef Shift As Short, ByRef X As Single, ByRef Y As Single)
            MyBase.New()
            Me.Button = Button
            Me.Shift = Shift
            Me.X = X
            Me.Y = Y
        End Sub
    End Class

    ''' <summary>
    ''' Holds a key code and shift state, copied from the constructor arguments.
    ''' </summary>
    <System.Runtime.InteropServices.ProgId("KeyUpEventArgs_NET.KeyUpEventArgs")> Public NotInheritable Class KeyUpEventArgs
        Inherits EventArgs
        Public KeyCode As Short
        Public Shift As Short
        Public Sub New(ByRef KeyCode As Short, ByRef Shift As Short)
            MyBase.New()
            Me.KeyCode = KeyCode
            Me.Shift = Shift
        End Sub
    End Class

    ''' <summary>
    ''' Holds a single character code, copied from the constructor argument.
    ''' </summary>
    <System.Runtime.InteropServices.ProgId("KeyPressEventArgs_NET.KeyPressEventArgs")> Public NotInheritable Class KeyPressEventArgs
        Inherits EventArgs
        Public KeyAscii As Short
        Public Sub New(ByRef KeyAscii As Short)
            MyBase.New()
            Me.KeyAscii = KeyAscii
        End Sub
    End Class
    ''' <summary>
    ''' Has the same fields and constructor as KeyUpEventArgs.
    ''' </summary>
    <System.Runtime.InteropServices.ProgId("KeyDownEventArgs_NET.KeyDownEventArgs")> Public NotInheritable Class KeyDownEventArgs
        Inherits EventArgs
        Public KeyCode As Short
        Public Shift As Short
        Public Sub New(ByRef KeyCode As Short, ByRef Shift As Short)
            MyBase.New()
            Me.KeyCode = KeyCode
            Me.Shift = Shift
        End Sub
    End Class
End Class
