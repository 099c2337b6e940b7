' Declares part of a player window form: the controls it handles events for, including menu items,
' a top-most button, a timer and a stem tab with four track bars, labels and checkboxes. It also
' holds per-form state fields and a Win32 SetWindowPos import with the flag and z-order constants
' it takes. WithEvents lets Handles clauses bind to each control's events.
Imports vb = Microsoft.VisualBasic
Imports System.ComponentModel
Imports SHDocVw
Imports AIStreamEngine
Imports System.Runtime.InteropServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmPlayer
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents mnuKeyb1 As ToolStripMenuItem
    Friend WithEvents mnuVideo1 As ToolStripMenuItem
    Friend WithEvents mnuVideo2 As ToolStripMenuItem
    Friend WithEvents btnTopMost As Button
    Friend WithEvents tmrMoveForm As Timer
    Friend WithEvents tabStem As TabPage
    Friend WithEvents lblStem1 As Label
    Friend WithEvents Label36 As Label
    Friend WithEvents trkInstOther As TrackBar
    Friend WithEvents lblStem4 As Label
    Friend WithEvents trkInstBass As TrackBar
    Friend WithEvents lblStem3 As Label
    Friend WithEvents trkInstDrums As TrackBar
    Friend WithEvents lblStem2 As Label
    Friend WithEvents trkInstVoice As TrackBar
    Friend WithEvents chkEnableStemSeparation As CheckBox
    Friend WithEvents lblmlError As Label
    Friend WithEvents chkStemOtherR As CheckBox
    Friend WithEvents chkStemOtherL As CheckBox

#Region "Form Variables"

    Public AppTitle As String
    ''' <summary>
    ''' Declared WithEvents so the form can handle events raised by this ProjectClass instance
    ''' through Handles clauses.
    ''' </summary>
    Friend WithEvents ProjectEvents As ProjectClass
    Private SaveFileDialog1_OkPressed As Boolean
    Private OpenFileDialog1_OkPressed As Boolean
    Private HScrollBar1_LockCounter As Integer
    Private frmConfigOBJ As frmConfig
    Private LockSoloCheckbox As Boolean
    Private RepeatSong As Boolean
    Private ExportDialogShown As Boolean
    Private prevTabPage As TabPage
    Private LockMicStatusChange As Boolean
    Private ScrollBars_LoadMode As Boolean
    Private PrevFormRect As Rectangle
    Private _mlModel As ML.OpenVINOModelWrapper

    ''' <summary>
    ''' SetLastError:=True keeps the Win32 error code of a failed call, where the function returns
    ''' False, so Marshal.GetLastWin32Error can read it.
    ''' </summary>
    <Runtime.InteropServices.DllImport("user32.dll", SetLastError:=True)>
    Private Shared Function SetWindowPos(ByVal hWnd As IntPtr,
                                    ByVal hWndInsertAfter As IntPtr,
                                    ByVal X As Integer,
                                    ByVal Y As Integer,
                                    ByVal cx As Integer,
                                    ByVal cy As Integer,
                                    ByVal uFlags As Integer) As Boolean
        'The SetWindowPos function changes the size, position, 
        'and Z order of a child, pop-up, or top-level window.
    End Function

    ''' <summary>
    ''' SWP_NOSIZE makes SetWindowPos ignore cx and cy, and SWP_NOMOVE makes it ignore X and Y.
    ''' Or-ed together (&amp;H3), the call changes only the z-order.
    ''' </summary>
    Const SWP_NOSIZE As Integer = &H1
    Const SWP_NOMOVE As Integer = &H2

    Private topleftRect_Path As Drawing2D.GraphicsPath
    Private topleftBrush As Drawing2D.LinearGradientBrush

    ''' <summary>
    ''' Win32 z-order values for SetWindowPos's hWndInsertAfter.
    ''' </summary>
    Private Shared ReadOnly HWND_TOPMOST As New IntPtr(-1)
    ''' <summary>
    ''' -1 keeps the window above all non-topmost windows. -2 puts it behind every topmost window
    ''' and clears its topmost state.
    ''' </summary>
    Private Shared ReadOnly HWND_NOTOPMOST As New IntPtr(-2)

#End Region

End Class
