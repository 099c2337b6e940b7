''' <summary>
''' Holds a single flag, IsDefaultProject, which starts as False.
''' </summary>
Public Class Project_AudioLibrarySettingsClass
    Public IsDefaultProject As Boolean = False

End Class
