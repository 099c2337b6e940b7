''' <summary>
''' Holds a window's left and top position, with Integer.MinValue meaning not yet set.
''' </summary>
Public Class PlayerFormSettings_Class
    Public Left As Integer = Integer.MinValue
    Public Top As Integer = Integer.MinValue
End Class
