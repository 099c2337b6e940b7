' Plays the voice files through a BASS mixer, starting and stopping their streams on a background
' thread as a shared clock passes their start times. InitPlayback opens a stream per file, adds it
' to the mixer and sorts the entries by start time. Seek may then choose the next file and the
' files already running, and Play starts the thread. The thread keeps a stack of files whose time
' has come, lets one play at a time and prefers the higher file Priority. Stop frees all streams
' and waits for the thread, whose work runs under ThreadLock.
Imports System.Runtime.InteropServices

Public Class VoiceFilesPlayerClass
    ''' <summary>
    ''' Mixer that every file stream is added to; as a decoding stream its output has to be read by
    ''' the caller.
    ''' </summary>
    Public ReadOnly BassMixHandle As Integer
    Public VoiceFilesList As VoiceFilesListClass
    ''' <summary>
    ''' Clock whose GetTime, in seconds, decides when files start and end; it must be set before
    ''' Play.
    ''' </summary>
    Public wClock As PlayerClockClass
    Private ThreadLock As New Object
    Private PlayerThread As Threading.Thread
    ''' <summary>
    ''' Set by Play and cleared when the thread loop ends or Stop returns; InitPlayback and Seek do
    ''' nothing while it is True.
    ''' </summary>
    Private IsPlaying As Boolean = False
    ''' <summary>
    ''' VFStackClass entries whose start time has passed, keyed by Str(StreamHandle).
    ''' </summary>
    Private Stack As New Collection

    ''' <summary>
    ''' Mixer volume as a percentage, e.g. a volume of 0.75 reads as 75 and setting 50 stores 0.5.
    ''' </summary>
    Public Property Level As Integer
        Get
            Dim Result As Single
            BASS_ChannelGetAttribute(BassMixHandle, BASS_ATTRIB_VOL, Result)
            Return CInt(Result * 100)
        End Get
        Set(value As Integer)
            BASS_ChannelSetAttribute(BassMixHandle, BASS_ATTRIB_VOL, value / 100)
        End Set
    End Property

    ''' <summary>
    ''' Works after InitPlayback and before Play. The first loop finds the first file starting after
    ''' TimePos; the second, whose bound is fixed from i before it runs, stacks earlier files still
    ''' running. Example: starts 0 (length 5), 3 (length 1) and 10 with TimePos 4 give
    ''' NextVoiceFileI 2 and stack the first two. If no file starts later, all files are checked and
    ''' NextVoiceFileI stays -1.
    ''' </summary>
    Public Sub Seek(TimePos As Double)
        If Not IsPlaying Then
            NextVoiceFileI = -1
            Stack.Clear()
            If VoiceFilesCOUNT > 0 Then
                If TimePos <= 0 Then
                    NextVoiceFileI = 0
                Else
                    Dim i As Integer
                    For i = 0 To SortedVFList.Length - 1
                        If SortedVFList(i).VoiceFileOBJ.StartTime > TimePos Then
                            NextVoiceFileI = i
                            Exit For
                        End If
                    Next i
                    For i = 0 To i - 1
                        If (SortedVFList(i).VoiceFileOBJ.Length + SortedVFList(i).VoiceFileOBJ.StartTime >= TimePos) Then
                            Dim StackOBJ As New VFStackClass
                            With StackOBJ
                                .Priority = i * 100
                                .StreamHandle = SortedVFList(i).StreamHandle
                                .VoiceFileOBJ = SortedVFList(i).VoiceFileOBJ
                            End With
                            ' Nothing is played here; with TopOfStackOBJ left Nothing, the
                            ' thread's first pass starts the stacked file with the highest file
                            ' Priority at the clock's offset.
                            Stack.Add(StackOBJ, Str(StackOBJ.StreamHandle))
                        End If
                    Next i
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Emptying Stack with NextVoiceFileI at -1 meets the thread's loop exit condition.
    ''' </summary>
    Public Sub [Stop]()
        SyncLock ThreadLock
            NextVoiceFileI = -1
            For Each StackOBJ As VFStackClass In Stack
                BASS_StreamFree(StackOBJ.StreamHandle)
                Stack.Remove(Str(StackOBJ.StreamHandle))
            Next
            Stack.Clear()
            ' Files not yet started or passed over by Seek are not on the stack.
            If VoiceFilesCOUNT > 0 Then
                For Each Holder As VoiceFileHolderStruct In SortedVFList
                    BASS_StreamFree(Holder.StreamHandle)
                Next
            End If
        End SyncLock
        ' Join runs outside the lock, since the thread must take ThreadLock to reach its loop
        ' check and end.
        If PlayerThread IsNot Nothing AndAlso PlayerThread.IsAlive Then PlayerThread.Join()
        IsPlaying = False
    End Sub

    ''' <summary>
    ''' A started Thread cannot be started again, so this must run before every Play.
    ''' </summary>
    Public Sub InitPlayback()
        If Not IsPlaying Then
            PlayerThread = New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf Me.PlayThread))
            Dim n As Integer = 0
            Dim VoiceFilesCollection As Collection = VoiceFilesList.GetFileCollection
            Dim bufPtr As IntPtr = Marshal.AllocHGlobal(110000)

            VoiceFilesCOUNT = VoiceFilesCollection.Count
            TopOfStackOBJ = Nothing
            If VoiceFilesCollection.Count > 0 Then
                Dim tmp As VoiceFileHolderStruct

                ReDim SortedVFList(VoiceFilesCollection.Count - 1)
                For Each VoiceFileOBJ As VoiceFileClass In VoiceFilesCollection
                    SortedVFList(n).VoiceFileOBJ = VoiceFileOBJ
                    SortedVFList(n).StreamHandle = BASS_StreamCreateFileEX(0, VoiceFileOBJ.Filename, 0, 0, &H220000)
                    If VoiceFileOBJ.TreatAsMono Then
                        BASS_ChannelSetDSP(SortedVFList(n).StreamHandle, gfDLLHeader_managed.MakeMonoDSP_memaddress, CType(VoiceFileOBJ.MonoChannel, IntPtr), 0)
                    End If
                    BASS_Mixer_StreamAddChannel(BassMixHandle, SortedVFList(n).StreamHandle, 0)
                    BASS_ChannelPlay(SortedVFList(n).StreamHandle, False)
                    BASS_ChannelStop(SortedVFList(n).StreamHandle)
                    BASS_ChannelGetData(SortedVFList(n).StreamHandle, bufPtr, 100000)
                    n += 1
                Next
                ' Bubble sort by StartTime, repeated until a pass makes no swap; files with equal
                ' starts keep their order.
                Dim swapped As Integer
                Do
                    swapped = 0
                    For n = 0 To SortedVFList.Length - 2
                        If SortedVFList(n).VoiceFileOBJ.StartTime > SortedVFList(n + 1).VoiceFileOBJ.StartTime Then
                            tmp = SortedVFList(n)
                            SortedVFList(n) = SortedVFList(n + 1)
                            SortedVFList(n + 1) = tmp
                            swapped = 1
                        End If
                    Next
                Loop While swapped = 1
                NextVoiceFileI = 0
            Else
                NextVoiceFileI = -1
            End If
            Marshal.FreeHGlobal(bufPtr)
        End If
    End Sub

    Public Sub Play()
        If Not IsPlaying Then
            IsPlaying = True
            PlayerThread.Start()
        End If

    End Sub

    Public Structure VoiceFileHolderStruct
        Public StreamHandle As Integer
        Public VoiceFileOBJ As VoiceFileClass
    End Structure

    Private SortedVFList() As VoiceFileHolderStruct
    Private VoiceFilesCOUNT As Integer
    Private NextVoiceFileI As Integer = -1
    Private TopOfStackOBJ As VFStackClass

    Private Sub PlayThread()
        Dim StackOBJ As VFStackClass
        Do Until (Stack.Count = 0 And NextVoiceFileI = -1)
            SyncLock ThreadLock
                ' A file enters the stack once the clock reaches its start. It replaces the
                ' playing file only with a strictly higher file Priority; otherwise it waits on
                ' the stack until the playing file ends.
                If (NextVoiceFileI <> -1 _
                AndAlso (wClock.GetTime >= SortedVFList(NextVoiceFileI).VoiceFileOBJ.StartTime)) Then
                    ' add up next voicefile if it is the time of VoiceFile
                    StackOBJ = New VFStackClass
                    With StackOBJ
                        ' The entry's Priority is the sorted index times 100, e.g. 200 for the
                        ' third file; the choices here compare the file's own Priority instead.
                        .Priority = NextVoiceFileI * 100
                        .StreamHandle = SortedVFList(NextVoiceFileI).StreamHandle
                        .VoiceFileOBJ = SortedVFList(NextVoiceFileI).VoiceFileOBJ
                    End With
                    Stack.Add(StackOBJ, Str(StackOBJ.StreamHandle))
                    If (Not (TopOfStackOBJ Is Nothing)) Then
                        If StackOBJ.VoiceFileOBJ.Priority > TopOfStackOBJ.VoiceFileOBJ.Priority Then
                            BASS_ChannelStop(TopOfStackOBJ.StreamHandle)
                        Else
                            GoTo Endlbl
                        End If
                    End If
                    BASS_ChannelPlay(StackOBJ.StreamHandle, False)
                    ' Seeks to the clock's offset into the file, e.g. clock 12.0 with a start of
                    ' 10.0 plays from 2.0 s.
                    util_StreamSeek(StackOBJ.StreamHandle, wClock.GetTime - StackOBJ.VoiceFileOBJ.StartTime)
                    TopOfStackOBJ = StackOBJ
Endlbl:
                    NextVoiceFileI += 1
                    ' -1 marks that every sorted file has been queued.
                    If NextVoiceFileI > SortedVFList.Length - 1 Then NextVoiceFileI = -1
                End If
                If Not (TopOfStackOBJ Is Nothing) Then
                    ' The playing file is dropped once the clock passes its end.
                    If wClock.GetTime > (TopOfStackOBJ.VoiceFileOBJ.StartTime + TopOfStackOBJ.VoiceFileOBJ.Length) Then
                        BASS_StreamFree(TopOfStackOBJ.StreamHandle)
                        TopOfStackOBJ = Nothing
                    End If
                End If
                For Each StackOBJ In Stack
                    If wClock.GetTime > (StackOBJ.VoiceFileOBJ.StartTime + StackOBJ.VoiceFileOBJ.Length) Then
                        BASS_StreamFree(StackOBJ.StreamHandle)
                        Stack.Remove(Str(StackOBJ.StreamHandle))
                    End If
                Next

                ' With nothing playing, the stacked file with the highest file Priority resumes at
                ' the clock's current offset; ties go to the first found.
                If TopOfStackOBJ Is Nothing Then
                    For Each StackOBJ In Stack
                        If TopOfStackOBJ Is Nothing Then
                            TopOfStackOBJ = StackOBJ
                        Else
                            If StackOBJ.VoiceFileOBJ.Priority > TopOfStackOBJ.VoiceFileOBJ.Priority Then
                                TopOfStackOBJ = StackOBJ
                            End If
                        End If
                    Next
                    If Not TopOfStackOBJ Is Nothing Then
                        BASS_ChannelPlay(TopOfStackOBJ.StreamHandle, False)
                        util_StreamSeek(TopOfStackOBJ.StreamHandle, wClock.GetTime - TopOfStackOBJ.VoiceFileOBJ.StartTime)
                    End If
                End If
            End SyncLock

        Loop
        IsPlaying = False
    End Sub

    Private Sub util_StreamSeek(wStream As Integer, TimePos As Double)
        BASS_ChannelSetPosition(wStream, BASS_ChannelSeconds2Bytes(wStream, TimePos), BASS_POS_BYTE)

    End Sub

    Sub New(wVoiceFilesList As VoiceFilesListClass)
        ' Created at the device frequency from App.AudioSettings with two channels.
        BassMixHandle = BASS_Mixer_StreamCreate(App.AudioSettings.DeviceFreq, 2, BASS_STREAM_DECODE)
        VoiceFilesList = wVoiceFilesList
    End Sub
End Class
