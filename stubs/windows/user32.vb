' Stand-in for user32.dll's GetAsyncKeyState, which ctrlPlaylist calls for the Ctrl and Shift
' keys. It answers from Windows Forms' own modifier key state: the high bit (&H8000) is set while
' the key is down.
Friend Module user32
    Public Function GetAsyncKeyState(ByVal vKey As Integer) As UShort
        Dim Modifier As Keys
        Select Case vKey
            Case Keys.ShiftKey : Modifier = Keys.Shift
            Case Keys.ControlKey : Modifier = Keys.Control
            Case Keys.Menu : Modifier = Keys.Alt
            Case Else : Return 0
        End Select
        If (Control.ModifierKeys And Modifier) <> 0 Then Return &H8000US
        Return 0
    End Function
End Module
