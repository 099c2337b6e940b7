''' <summary>
''' Holds the path, tag fields and length of one library entry as public fields, filled by
''' AudioLibraryClass from tags or saved records; Clone returns a MemberwiseClone, a shallow copy of
''' every field.
''' </summary>
Public Class AudioLibraryFileHolder
    Implements ICloneable

    Public FilePath As String
    Public Title As String
    Public Artist As String
    Public Album As String
    Public Genre As String
    Public Year As String
    Public Comment As String
    Public TrackNumber As String
    Public Composer As String
    Public Copyright As String
    Public Length As Double
    Public DefaultProjectName As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal FilePath As String, ByVal Artist As String, ByVal Title As String)
        Me.FilePath = FilePath
        Me.Artist = Artist
        Me.Title = Title
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function
End Class
