Imports System.Runtime.InteropServices

''' <summary>
''' The envelope of a music file for waveformViewer: for every RatioMS milliseconds of audio, the
''' peak of each channel scaled to 0..255, stored frame by frame (left, right, left, …).
''' </summary>
Public Class WaveSnapshot
    Public FilePath As String
    Public FileSize As Long
    Public FileTicks As Long
    Public Channels As Integer = 2
    Public RatioMS As Integer = 50
    Public Data As Byte() = New Byte() {}

    Public ReadOnly Property TotalSamples As Integer
        Get
            Return Data.Length
        End Get
    End Property

    ''' <summary>
    ''' The height of the envelope, 0..65535, at a sample index over TotalSamples: the sum of the
    ''' channels' peaks of that frame. Indexes outside the data give the nearest frame, or 0 when
    ''' there is none.
    ''' </summary>
    Public Function SafeMonoData(ByVal Index As Double) As Integer
        Dim FrameCount As Integer = Data.Length \ Channels
        If FrameCount = 0 Then Return 0
        Dim Frame As Integer = UTIL_FixBound(Int(Index / Channels), 0, FrameCount - 1)
        Dim Sum As Integer = 0
        For c As Integer = 0 To Channels - 1
            Sum += Data(Frame * Channels + c)
        Next
        Return UTIL_FixBound(Sum * 257 * 2 / Channels, 0, 65535)
    End Function

    ''' <summary>
    ''' Decodes the file and measures its envelope. Returns Nothing when the file can't be decoded.
    ''' </summary>
    Public Shared Function FromFile(ByVal wFilePath As String) As WaveSnapshot
        Dim wHandle As Integer = BASSMain.BASS_StreamCreateFileEX(0, wFilePath, 0, 0, BASS_STREAM_DECODE)
        If wHandle = 0 Then Return Nothing
        Dim Snapshot As New WaveSnapshot With {.FilePath = wFilePath, .FileSize = FileLen(wFilePath), .FileTicks = FileDateTime(wFilePath).Ticks}
        ' 16-bit stereo at 44100 Hz: one envelope frame is RatioMS * 44.1 sample frames.
        Dim FramesPerPeak As Integer = Snapshot.RatioMS * 441 \ 10
        Const BufferBytes As Integer = 65536
        Dim Buffer As IntPtr = Marshal.AllocHGlobal(BufferBytes)
        Dim Samples(BufferBytes \ 2 - 1) As Short
        Dim Peaks As New List(Of Byte)
        Dim PeakL As Integer = 0, PeakR As Integer = 0, FrameCount As Integer = 0
        Do
            Dim BytesRead As Integer = BASSMain.BASS_ChannelGetData(wHandle, Buffer, BufferBytes)
            If BytesRead <= 0 Then Exit Do
            Marshal.Copy(Buffer, Samples, 0, BytesRead \ 2)
            For i As Integer = 0 To BytesRead \ 2 - 2 Step 2
                PeakL = Math.Max(PeakL, Math.Abs(CInt(Samples(i))))
                PeakR = Math.Max(PeakR, Math.Abs(CInt(Samples(i + 1))))
                FrameCount += 1
                If FrameCount = FramesPerPeak Then
                    Peaks.Add(CByte(Math.Min(PeakL \ 128, 255)))
                    Peaks.Add(CByte(Math.Min(PeakR \ 128, 255)))
                    PeakL = 0 : PeakR = 0 : FrameCount = 0
                End If
            Next
        Loop
        Marshal.FreeHGlobal(Buffer)
        BASSMain.BASS_StreamFree(wHandle)
        Snapshot.Data = Peaks.ToArray
        Return Snapshot
    End Function
End Class

''' <summary>
''' Hands out the snapshot of a music file, from its cache when the file is unchanged since it was
''' measured, and keeps that cache in a file between runs.
''' </summary>
Public Class SnapshotManager
    Private Cache As New List(Of WaveSnapshot)
    Private CacheLock As New Object

    Public Function LoadSnapshot(ByVal FilePath As String) As WaveSnapshot
        If Not IO.File.Exists(FilePath) Then Return Nothing
        SyncLock CacheLock
            For Each Snapshot As WaveSnapshot In Cache
                If StrComp(Snapshot.FilePath, FilePath, CompareMethod.Text) = 0 Then
                    If Snapshot.FileSize = FileLen(FilePath) AndAlso Snapshot.FileTicks = FileDateTime(FilePath).Ticks Then Return Snapshot
                    Cache.Remove(Snapshot)
                    Exit For
                End If
            Next
        End SyncLock
        Dim NewSnapshot As WaveSnapshot = WaveSnapshot.FromFile(FilePath)
        If NewSnapshot IsNot Nothing Then
            SyncLock CacheLock
                Cache.Add(NewSnapshot)
            End SyncLock
        End If
        Return NewSnapshot
    End Function

    Public Function LoadCache(ByVal FilePath As String) As Boolean
        If Not IO.File.Exists(FilePath) Then Return False
        Dim Loaded As Object = New List(Of WaveSnapshot)
        If DeSerializeOBJ_FromFile(FilePath, Loaded) = False Then Return False
        SyncLock CacheLock
            Cache = Loaded
        End SyncLock
        Return True
    End Function

    Public Function SaveCache(ByVal FilePath As String) As Boolean
        SyncLock CacheLock
            Return SerializeOBJ_ToFile(FilePath, Cache)
        End SyncLock
    End Function
End Class
