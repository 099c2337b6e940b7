''' <summary>
''' Reads an audio file's tags and length with TagLib. A file whose tags TagLib can't read is still
''' taken, with empty tags, when the audio library can decode it; otherwise New throws.
''' </summary>
Public Class TagReaderClass
    Public ReadOnly FilePath As String
    Public ReadOnly Artist As String = ""
    Public ReadOnly Title As String = ""
    Public ReadOnly Album As String = ""
    Public ReadOnly Comment As String = ""
    Public ReadOnly Composer As String = ""
    Public ReadOnly Copyright As String = ""
    Public ReadOnly TrackNumber As String = ""
    Public ReadOnly Year As String = ""
    Public ReadOnly Length As Double

    Public Sub New(ByVal wFilePath As String)
        FilePath = wFilePath
        Try
            Using wFile As TagLib.File = TagLib.File.Create(wFilePath)
                With wFile.Tag
                    ' Tag text fields can be Nothing when a frame is absent, so each falls back to
                    ' an empty string.
                    Artist = If(.JoinedPerformers, "")
                    Title = If(.Title, "")
                    Album = If(.Album, "")
                    Comment = If(.Comment, "")
                    Composer = If(.JoinedComposers, "")
                    Copyright = If(.Copyright, "")
                    ' A track or year of 0 means unset, so TrackNumber and Year keep their empty
                    ' default.
                    If .Track > 0 Then TrackNumber = CStr(.Track)
                    If .Year > 0 Then Year = CStr(.Year)
                End With
                Length = wFile.Properties.Duration.TotalSeconds
            End Using
        Catch ex As Exception
            ' Any TagLib failure lands here, and fields assigned before the throw keep their
            ' values. UTIL_GetAudioFileLength returns 0 when the library cannot open the file.
            Length = UTIL_GetAudioFileLength(wFilePath)
            ' A zero length rethrows the original TagLib exception, so the caller sees why the
            ' file was rejected.
            If Length <= 0 Then Throw
        End Try
    End Sub

    Public Function GetAudioLibraryItem() As AudioLibraryFileHolder
        Dim wItem As New AudioLibraryFileHolder(FilePath, Artist, Title)
        wItem.Album = Album
        wItem.Comment = Comment
        wItem.Composer = Composer
        wItem.Copyright = Copyright
        wItem.TrackNumber = TrackNumber
        wItem.Year = Year
        wItem.Length = Length
        ' A freshly read file has no default project name.
        wItem.DefaultProjectName = ""
        Return wItem
    End Function
End Class
