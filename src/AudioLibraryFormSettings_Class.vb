''' <summary>
''' Holds a window's left, top, width, height and visibility, with Integer.MinValue meaning a value
''' not yet set.
''' </summary>
Public Class AudioLibraryFormSettings_Class
    Public Left As Integer = Integer.MinValue
    Public Top As Integer = Integer.MinValue
    Public Width As Integer = Integer.MinValue
    Public Height As Integer = Integer.MinValue
    Public Visible As Boolean = True
End Class
