' Paints a container panel with a vertical gradient, a one-pixel border outline and optional
' caption text in the top-left corner. Paint creates the gradient brush when none is cached; the
' color setters and Resize dispose and clear it, so it is rebuilt for the current size and colors.
' The Designer attribute applies the framework's ParentControlDesigner, which lets child controls
' be dropped into the frame at design time.
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
<Designer("System.Windows.Forms.Design.ParentControlDesigner,System.Design", GetType(System.ComponentModel.Design.IDesigner))> _
Public Class ctrlGradientFrame

    Private pvBackColor1 As Color = Color.White
    Private pvBackColor2 As Color = Color.DodgerBlue
    Private pvBorderColor As Color = Color.DarkBlue
    Private pvText As String

    Private pvShowText As Boolean

    Private UpdateRegion As Boolean = True
    ''' <summary>
    ''' Caption font used by Paint; TextFont replaces it.
    ''' </summary>
    Private wFont As Font = New System.Drawing.Font("Times new roman", 12, FontStyle.Regular)
    Private wBrush As LinearGradientBrush

    'this boolean will be used to track the instance of resizing
    Private _resizing As Boolean = False


    ''' <summary>
    ''' While this is True, Paint still fills the gradient and draws the text but skips the border
    ''' outline.
    ''' </summary>
    Public Property Resizing() As Boolean
        Get
            Return _resizing
        End Get
        Set(ByVal value As Boolean)
            _resizing = value
        End Set
    End Property


    Public Property ShowText() As Boolean
        Get
            Return pvShowText
        End Get
        Set(ByVal value As Boolean)
            pvShowText = value
            UpdateRegion = True
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Text is kept in pvText instead of the base control; the attributes show it in the Properties
    ''' window and write it into designer-generated code.
    ''' </summary>
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Overrides Property Text() As String
        Get
            Return pvText
        End Get
        Set(ByVal value As String)
            pvText = value
            UpdateRegion = True
            Me.Invalidate()
        End Set
    End Property


    Public Property TextFont() As Font
        Get
            Return wFont
        End Get
        Set(ByVal value As Font)
            wFont = value
            Me.Invalidate()
        End Set
    End Property
    Public Property BackColor1() As Color
        Get
            Return pvBackColor1
        End Get
        Set(ByVal value As Color)
            pvBackColor1 = value
            ' Disposing and clearing the cached brush makes Paint rebuild it with the new colors.
            If wBrush IsNot Nothing Then wBrush.Dispose()
            wBrush = Nothing
            Me.Invalidate()
        End Set
    End Property
    Public Property BackColor2() As Color
        Get
            Return pvBackColor2
        End Get
        Set(ByVal value As Color)
            pvBackColor2 = value
            If wBrush IsNot Nothing Then wBrush.Dispose()
            wBrush = Nothing
            Me.Invalidate()
        End Set
    End Property
    Public Property BorderColor() As Color
        Get
            Return pvBorderColor
        End Get
        Set(ByVal value As Color)
            pvBorderColor = value
            Me.Invalidate()
        End Set
    End Property

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.


    End Sub

    Private Sub ctrlGradientFrame_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim HeaderSize As Integer
        Dim wRect As New Rectangle(0, 0, ClientRectangle.Width, ClientRectangle.Height - HeaderSize)
        If wBrush Is Nothing Then
            ' A vertical gradient from BackColor1 at the top to BackColor2 at the bottom. It is
            ' cached until a color setter or a resize clears it.
            wBrush = New LinearGradientBrush(New Point(0, HeaderSize), New Point(0, ClientRectangle.Height), pvBackColor1, pvBackColor2)
        End If
        e.Graphics.FillRectangle(wBrush, wRect)

        If (_resizing = False) Then

            Using BorderPen As New Pen(pvBorderColor)
                ' The -1 on width and height keeps the right and bottom lines of the one-pixel
                ' outline inside the client area; a 100x50 frame is outlined from (0,0) to
                ' (99,49).
                e.Graphics.DrawRectangle(BorderPen, 0, HeaderSize, ClientRectangle.Width - 1, ClientRectangle.Height - (HeaderSize + 1))
            End Using

        End If
        If ShowText Then
            Using TextBrush As New SolidBrush(ForeColor)
                ' The caption is drawn in ForeColor at (2,2), after the gradient and the border,
                ' so it sits on top of both.
                e.Graphics.DrawString(pvText, wFont, TextBrush, 2, 2)
            End Using
        End If
    End Sub

    Private Sub ctrlGradientFrame_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' The gradient spans the client height, so it is rebuilt and the whole frame repainted.
        If wBrush IsNot Nothing Then wBrush.Dispose()
        wBrush = Nothing
        Invalidate()
    End Sub

    Private Sub ctrlGradientFrame_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
