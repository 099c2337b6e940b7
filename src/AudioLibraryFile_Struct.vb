''' <summary>
''' One library entry as AudioLibraryClass.SaveToFile writes it with FilePut and LoadFromFile
''' reads it back with FileGet.
''' </summary>
Public Structure AudioLibraryFile_Struct
    Public FilePath As String
    Public Title As String
    Public Artist As String
    Public Album As String
    Public Year As String
    Public Comment As String
    Public Composer As String
    Public Copyright As String
    Public DefaultProjectName As String
    Public Length As Double
End Structure
