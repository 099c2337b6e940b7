' Keeps a list of timed voice recordings, measures each audio file with BASS, and renders the list
' into one PCM push stream. VoiceFilesListClass owns the VoiceFileClass entries in a Collection
' keyed by the trimmed ID text. It hands out IDs and default priorities from two counters, and
' reads and writes the entries as XML. VoiceFileClass opens a file once on construction to get its
' length in seconds and to decide whether only one channel carries sound. VoiceFilePUSHPlayer
' copies the list in Init and opens a decode stream per file; Push then fills the output buffer by
' buffer, taking at each position the highest-priority file that covers it and writing silence
' into gaps.
Imports System
Imports System.Runtime.InteropServices

''' <summary>
''' One entry on the stack used by VoiceFilesPlayerClass: the file, its open stream handle and a
''' priority that the player sets to the file's sorted index times 100.
''' </summary>
Public Class VFStackClass
    Public StreamHandle As Integer
    Public Priority As Integer
    Public VoiceFileOBJ As VoiceFileClass
End Class

Public Class VoiceFilesListClass
    ''' <summary>
    ''' Next default priority handed out by AddRecording; LoadFromXML sets it one above the highest
    ''' loaded priority, so later recordings rank above loaded ones.
    ''' </summary>
    Protected PriorityCounter As Integer = 0
    ''' <summary>
    ''' Next ID; the count only grows here, so removed IDs are not reused until LoadFromXML restarts
    ''' the count at 0.
    ''' </summary>
    Protected VoiceFileIDCounter As Integer = 0
    ''' <summary>
    ''' Holds VoiceFileClass objects keyed by Trim(Str(ID)); Str puts a leading space before
    ''' positive numbers, so every lookup must trim the same way.
    ''' </summary>
    Protected VoiceFileCollection As New Collection


    Public Sub New()

    End Sub

    ''' <summary>
    ''' A Priority of -1 asks for the next automatic one, e.g. three calls without a priority get 0,
    ''' 1 and 2. Constructing the VoiceFileClass opens the file to measure it, so a file that cannot
    ''' be opened is still added, with length 0.
    ''' </summary>
    Public Sub AddRecording(ByVal FileName As String, ByVal StartTime As Double, Optional ByVal Priority As Integer = -1)
        Dim newVoiceFileOBJ As VoiceFileClass

        If Priority = -1 Then
            Priority = PriorityCounter
            PriorityCounter += 1
        End If

        newVoiceFileOBJ = New VoiceFileClass(FileName, StartTime, Priority, VoiceFileIDCounter)
        VoiceFileCollection.Add(newVoiceFileOBJ, Trim(Str(VoiceFileIDCounter)))
        VoiceFileIDCounter += 1
    End Sub

    ''' <summary>
    ''' The copy gets its own Collection but holds the same VoiceFileClass objects, whose fields are
    ''' read-only; the counters are copied so new IDs and priorities in the copy continue from the
    ''' same numbers.
    ''' </summary>
    Public Function GetCloneObj() As VoiceFilesListClass
        GetCloneObj = New VoiceFilesListClass
        GetCloneObj.PriorityCounter = PriorityCounter
        GetCloneObj.VoiceFileIDCounter = VoiceFileIDCounter
        GetCloneObj.VoiceFileCollection = Me.GetFileCollection
    End Function

    ''' <summary>
    ''' Builds a new Collection with the same keys, so callers can add or remove entries without
    ''' changing this list.
    ''' </summary>
    Public Function GetFileCollection() As Collection
        Dim VFOBJ As VoiceFileClass
        Dim newcol As New Collection

        For Each VFOBJ In VoiceFileCollection
            newcol.Add(VFOBJ, Trim(Str(VFOBJ.ID)))
        Next

        GetFileCollection = newcol
    End Function

    ''' <summary>
    ''' On Error Resume Next makes removal of an unknown ID do nothing instead of raising.
    ''' </summary>
    Public Sub RemoveFile(ByVal ID As Long)

        On Error Resume Next
        VoiceFileCollection.Remove(Trim(Str(ID)))

    End Sub

    ''' <summary>
    ''' Returns the latest end time in seconds over all files, e.g. a file starting at 2.0 with
    ''' length 3.5 gives 5.5; an empty list gives 0.
    ''' </summary>
    Public Function GetLength() As Double
        Dim VFOBJ As VoiceFileClass
        Dim wMaxLen As Double = 0

        For Each VFOBJ In VoiceFileCollection
            If VFOBJ.Length + VFOBJ.StartTime > wMaxLen Then
                wMaxLen = VFOBJ.Length + VFOBJ.StartTime
            End If
        Next

        GetLength = wMaxLen


    End Function

    ''' <summary>
    ''' Moves every entry into the folder newPath, keeping only the file name, start time, priority
    ''' and ID; each VoiceFileClass is rebuilt, so length and mono detection are measured again from
    ''' the file at its new place.
    ''' </summary>
    Public Sub UpdateFilesPath(ByVal newPath As String)
        Dim newcol As New Collection
        Dim newVFOBJ As VoiceFileClass
        Dim newfilename As String
        Dim VFOBJ As VoiceFileClass

        For Each VFOBJ In VoiceFileCollection
            newfilename = newPath & "\" & System.IO.Path.GetFileName(VFOBJ.Filename)
            newVFOBJ = New VoiceFileClass(newfilename, VFOBJ.StartTime, VFOBJ.Priority, VFOBJ.ID)
            newcol.Add(newVFOBJ, Trim(Str(VFOBJ.ID)))
        Next

        VoiceFileCollection = newcol
    End Sub

    ''' <summary>
    ''' Replaces the whole list with the VoiceFile elements read up to the end tag named
    ''' EndElementString, compared without case. IDs are renumbered from 0 in reading order; any ID
    ''' stored in the XML is not read back.
    ''' </summary>
    Public Sub LoadFromXML(ByVal xmlObj As Xml.XmlTextReader, ByVal EndElementString As String)
        Dim wNewOBJ As VoiceFileClass
        Dim wMaxPriority As Integer = 0

        VoiceFileIDCounter = 0
        VoiceFileCollection.Clear()
        PriorityCounter = 0

        ' An empty element has no end tag, so reading on would consume the content that follows
        ' it; the list is left empty.
        If xmlObj.IsEmptyElement Then Exit Sub

        Do While xmlObj.Read()
            Select Case xmlObj.NodeType
                Case Xml.XmlNodeType.Element
                    Select Case LCase(xmlObj.Name)
                        Case LCase("VoiceFile")
                            ' The constructor reads the child elements up to the matching
                            ' VoiceFile end tag, leaving the reader there for the next loop step.
                            wNewOBJ = New VoiceFileClass(xmlObj, VoiceFileIDCounter, "VoiceFile")

                            ' Entries without a file name are dropped and do not use up an ID.
                            If wNewOBJ.Filename <> "" Then
                                If wNewOBJ.Priority > wMaxPriority Then
                                    wMaxPriority = wNewOBJ.Priority
                                End If

                                VoiceFileCollection.Add(wNewOBJ, Trim(Str(VoiceFileIDCounter)))
                                VoiceFileIDCounter += 1
                            End If
                    End Select

                Case Xml.XmlNodeType.EndElement
                    If LCase(xmlObj.Name) = LCase(EndElementString) Then Exit Do
            End Select
        Loop

        ' Places the next automatic priority above every loaded one, e.g. loaded priorities 0, 4
        ' and 2 give 5; with no entries it becomes 1.
        PriorityCounter = wMaxPriority + 1

    End Sub

    ''' <summary>
    ''' Writes one VoiceFile element per entry in collection order; the Item attribute is a running
    ''' index from 0 that LoadFromXML does not read.
    ''' </summary>
    Public Sub SaveToXML(ByVal xmlObj As Xml.XmlTextWriter)
        Dim i As Integer
        Dim VFOBJ As VoiceFileClass

        i = 0
        For Each VFOBJ In VoiceFileCollection
            xmlObj.WriteStartElement("VoiceFile")
            xmlObj.WriteAttributeString("Item", i)
            VFOBJ.SaveToXML(xmlObj)
            xmlObj.WriteEndElement()
            i += 1
        Next

    End Sub

End Class

Public Class VoiceFileClass
    ''' <summary>
    ''' Minimum gap between the two channel levels computed in IsStreamMono above which a file is
    ''' treated as mono.
    ''' </summary>
    Private Const dB_Difference_For_Mono As Integer = 10

    Public ReadOnly StartTime As Double
    Public ReadOnly Filename As String
    Public ReadOnly Priority As Integer
    Public ReadOnly ID As Integer
    ''' <summary>
    ''' Stays 0 when the file cannot be opened or its length cannot be read.
    ''' </summary>
    Public ReadOnly Length As Double = 0.0#
    Public ReadOnly TreatAsMono As Boolean = False
    ''' <summary>
    ''' Index of the channel carrying the sound when TreatAsMono is set: 0 for left, 1 for right.
    ''' </summary>
    Public ReadOnly MonoChannel As Integer = 0


    ''' <summary>
    ''' Opens the file as a decoding stream only to measure it, then frees it; if the stream cannot
    ''' be created the constructor returns early, leaving Length 0 and TreatAsMono False.
    ''' </summary>
    Public Sub New(ByVal wFilename As String, ByVal wStartTime As Double, ByVal wPriority As Integer, ByVal wId As Integer)
        StartTime = wStartTime
        Filename = wFilename
        Priority = wPriority
        ID = wId

        Dim tmpHandle As Integer
        Dim wstreamlength As Integer
        tmpHandle = BASSMain.BASS_StreamCreateFileEX(0, wFilename, 0, 0L, BASSMain.BASS_STREAM_DECODE Or &H20000)
        If tmpHandle = 0 Then Exit Sub

        wstreamlength = BASSMain.BASS_ChannelGetLength(tmpHandle, BASSMain.BASS_POS_BYTE)
        ' A length of -1 marks a failed query, in which case Length keeps its default.
        If wstreamlength <> -1 Then
            Length = BASSMain.BASS_ChannelBytes2Seconds(tmpHandle, wstreamlength)
        End If

        ' Must run before BASS_StreamFree, as IsStreamMono reads and seeks the same stream.
        TreatAsMono = IsStreamMono(tmpHandle, MonoChannel)
        BASSMain.BASS_StreamFree(tmpHandle)
    End Sub

    ''' <summary>
    ''' Reads 20000-byte blocks of interleaved 16-bit stereo samples, takes the peak absolute sample
    ''' of each channel per block, and compares the root mean square of those peaks. After each
    ''' block the read position moves by twice the block size, so every other block is sampled. A
    ''' stream of 20000 bytes or less yields no blocks and returns False.
    ''' </summary>
    Private Function IsStreamMono(ByVal wStream As Integer, ByRef ChannelWithData As Integer) As Boolean
        Dim Buffersize As Integer = 20000
        Dim UnSignSample As Integer = 0
        Dim maxValleft As Integer = 0
        Dim maxValRight As Integer = 0
        Dim StreamLength As Integer
        Dim frameCounter As Integer = 0
        Dim SumL As Double = 0.0#
        Dim SumR As Double = 0.0#
        Dim pos As Integer = 0
        Dim dataBlock As IntPtr = Marshal.AllocHGlobal(Buffersize + 10)
        Dim NumberOfShorts As Integer = Buffersize / 2
        ' The array has NumberOfShorts + 1 slots, of which the first 10000 are filled per block.
        Dim targetArrayInt16 As Int16() = New Int16(NumberOfShorts) {}
        Dim available As Integer

        StreamLength = BASSMain.BASS_ChannelGetLength(wStream, BASSMain.BASS_POS_BYTE)
        available = StreamLength - pos
        Do While available > Buffersize

            BASSMain.BASS_ChannelGetData(wStream, dataBlock, Buffersize)

            Marshal.Copy(dataBlock, targetArrayInt16, 0, NumberOfShorts)


            maxValleft = 0
            maxValRight = 0

            ' Even indexes are left samples and odd ones right, so each pass reads one stereo
            ' frame.
            For i = 0 To NumberOfShorts - 1 Step 2

                ' Widening to Integer before Abs lets the sample -32768 become 32768 instead of
                ' overflowing Int16.
                UnSignSample = Math.Abs(CInt(targetArrayInt16(i)))
                If UnSignSample > maxValleft Then maxValleft = UnSignSample
                UnSignSample = Math.Abs(CInt(targetArrayInt16(i + 1)))
                If UnSignSample > maxValRight Then maxValRight = UnSignSample

            Next


            frameCounter += 1
            SumL += maxValleft * maxValleft
            SumR += maxValRight * maxValRight

            ' Example: after the first block pos becomes 40000, so bytes 20000 to 39999 are
            ' skipped.
            pos += Buffersize * 2

            BASSMain.BASS_ChannelSetPosition(wStream, pos, BASSMain.BASS_POS_BYTE)

            available = StreamLength - pos
        Loop
        Marshal.FreeHGlobal(dataBlock)


        If frameCounter > 0 Then

            ' Root mean square of the per-block peaks, e.g. peaks of 3000 and 4000 give
            ' sqrt((9000000 + 16000000) / 2), about 3536.
            SumL = Math.Sqrt(SumL / frameCounter)
            SumR = Math.Sqrt(SumR / frameCounter)

            ' Both channels go through the same conversion, so the test below depends only on how
            ' far apart they end up.
            SumL = 96 - Math.Abs(Util.Get_dB_From_int16RMS(SumL, SumL))
            SumR = 96 - Math.Abs(Util.Get_dB_From_int16RMS(SumR, SumR))


            ' Example: left 80 and right 65 differ by 15, above 10, so the file counts as mono
            ' with its sound on channel 0; a difference of exactly 10 leaves it stereo.
            If SumL - SumR > dB_Difference_For_Mono Then
                ChannelWithData = 0
                IsStreamMono = True
            ElseIf SumR - SumL > dB_Difference_For_Mono Then
                ChannelWithData = 1
                IsStreamMono = True
            Else
                IsStreamMono = False
            End If
        Else
            IsStreamMono = False
        End If

    End Function

    ''' <summary>
    ''' Builds an entry from XML without opening the audio file, so Length, TreatAsMono and
    ''' MonoChannel are taken as stored. Reads child elements until the end tag named
    ''' EndElementString; the ID comes from the caller, and unlisted elements are skipped.
    ''' </summary>
    Public Sub New(ByVal xmlObj As Xml.XmlTextReader, ByVal wID As Integer, ByVal EndElementString As String)
        ID = wID

        Do While xmlObj.Read()
            Select Case xmlObj.NodeType
                Case Xml.XmlNodeType.Element
                    Select Case LCase(xmlObj.Name)
                        Case LCase("Filename")
                            Filename = xmlObj.ReadString()
                        Case LCase("StartTime")
                            StartTime = Util.ReadFloat(xmlObj)
                        Case LCase("Priority")
                            ' Read as a number and converted to Integer on assignment, as is
                            ' MonoChannel below.
                            Priority = Util.ReadFloat(xmlObj)
                        Case LCase("Length")
                            Length = Util.ReadFloat(xmlObj)
                        Case LCase("TreatAsMono")
                            TreatAsMono = Util.ReadBoolean(xmlObj)
                        Case LCase("MonoChannel")
                            MonoChannel = Util.ReadFloat(xmlObj)
                    End Select

                Case Xml.XmlNodeType.EndElement
                    If LCase(xmlObj.Name) = LCase(EndElementString) Then Exit Do
            End Select
        Loop


    End Sub

    ''' <summary>
    ''' Writes the element names the XML constructor reads, plus ID, which that constructor does not
    ''' read.
    ''' </summary>
    Public Sub SaveToXML(ByVal xmlObj As Xml.XmlTextWriter)
        xmlObj.WriteElementString("StartTime", StartTime)
        xmlObj.WriteElementString("Filename", Filename)
        xmlObj.WriteElementString("Priority", Priority)
        xmlObj.WriteElementString("ID", ID)
        xmlObj.WriteElementString("Length", Length)
        xmlObj.WriteElementString("TreatAsMono", TreatAsMono)
        xmlObj.WriteElementString("MonoChannel", MonoChannel)
    End Sub

End Class

''' <summary>
''' Output is stereo at 44100 Hz with 4 bytes per frame, so 176400 bytes are one second; each Push
''' call fills BufferSize bytes starting at CurBytePos.
''' </summary>
Public Class VoiceFilePUSHPlayer

    ''' <summary>
    ''' Pairs a file entry with the decode stream opened for it in Init; a handle of 0 means the
    ''' file could not be opened.
    ''' </summary>
    Private Class VoiceFileStream_Class
        Public vf As VoiceFileClass
        Public StreamHandle As Integer
    End Class

    ''' <summary>
    ''' Bytes Push writes per call; both unmanaged blocks are allocated 12 bytes larger than this.
    ''' </summary>
    Private BufferSize As Integer = 100000
    ''' <summary>
    ''' Zeroed memory, written to the output as silence for gaps between files.
    ''' </summary>
    Private EmptyDataBlock As IntPtr
    ''' <summary>
    ''' Scratch block that file data passes through on its way to the output stream.
    ''' </summary>
    Private BufferDataBlock As IntPtr
    ''' <summary>
    ''' VoiceFileStream_Class objects keyed by file ID, filled by Init and emptied by Stop.
    ''' </summary>
    Private FileList As New Collection
    Private outStreamHandle As Integer
    ''' <summary>
    ''' Output position in bytes for the next Push, set by Seek and advanced by Push.
    ''' </summary>
    Private CurBytePos As Integer
    ''' <summary>
    ''' Handles met during a GetUsedFilesList dry run, keyed by Str(handle) so each appears once.
    ''' </summary>
    Private UsedStreamList As New Collection

    Public ReadOnly Property OutStream() As Integer
        Get
            Return outStreamHandle
        End Get
    End Property

    ''' <summary>
    ''' Must be called before Push: it resizes the blocks, frees the streams of any earlier Init
    ''' through Stop, and opens one decode stream per file of a copy of the list.
    ''' </summary>
    Public Sub Init(ByVal VoiceFileListObj As VoiceFilesListClass, Optional ByVal wBufferSize As Integer = 100000)
        Dim VFColl As Collection
        Dim VFOBJ As VoiceFileClass
        Dim newstream As VoiceFileStream_Class

        BufferSize = wBufferSize
        ' The blocks from New hold the default size, so they are sized again for this buffer.
        EmptyDataBlock = Marshal.ReAllocHGlobal(EmptyDataBlock, New IntPtr(BufferSize + 12))
        BufferDataBlock = Marshal.ReAllocHGlobal(BufferDataBlock, New IntPtr(BufferSize + 12))
        ' A new Int32 array is all zeros, so this fills the first BufferSize bytes with silence.
        Marshal.Copy(New Int32(CInt(BufferSize / 4)) {}, 0, EmptyDataBlock, CInt(BufferSize / 4))

        VFColl = VoiceFileListObj.GetFileCollection
        [Stop]()

        For Each VFOBJ In VFColl
            newstream = New VoiceFileStream_Class
            newstream.vf = VFOBJ
            newstream.StreamHandle = BASSMain.BASS_StreamCreateFileEX(0, VFOBJ.Filename, 0, 0L, BASSMain.BASS_STREAM_DECODE Or &H20000)


            If VFOBJ.TreatAsMono Then
                ' The DSP from gfDLLHeader_managed receives the file's MonoChannel index as its
                ' user value.
                BASSMain.BASS_ChannelSetDSP(newstream.StreamHandle, gfDLLHeader_managed.MakeMonoDSP_memaddress, CType(VFOBJ.MonoChannel, IntPtr), 0)
            End If


            FileList.Add(newstream, VFOBJ.ID)
        Next

    End Sub

    ''' <summary>
    ''' Converts seconds to an output byte offset, e.g. 1.5 s gives 264600 bytes, rounded down to a
    ''' whole frame; it only sets where the next Push starts.
    ''' </summary>
    Public Sub Seek(ByVal TimePos As Double)
        CurBytePos = util_FixByteNumber(CInt(TimePos * 44100 * 4))
    End Sub

    ''' <summary>
    ''' Frees every open file stream and empties FileList; the output stream and memory blocks
    ''' remain for a later Init.
    ''' </summary>
    Public Sub [Stop]()
        Dim VFSStreamOBJ As VoiceFileStream_Class

        For Each VFSStreamOBJ In FileList
            If VFSStreamOBJ.StreamHandle <> 0 Then
                BASSMain.BASS_StreamFree(VFSStreamOBJ.StreamHandle)
            End If
        Next

        FileList.Clear()
    End Sub

    ''' <summary>
    ''' Handles output position CurBytePos with at most MaxBytes, returning the bytes used, or -1
    ''' when no file covers or follows that time. A silence write is 176 bytes at minimum, so
    ''' callers always move forward. With WriteBuffer False nothing is written and only the stream
    ''' handles used are recorded.
    ''' </summary>
    Private Function PushData(ByVal CurBytePos As Integer, ByVal MaxBytes As Integer, Optional ByVal WriteBuffer As Boolean = True) As Integer
        Dim wTime As Double
        Dim StreamBytePos As Integer
        Dim curStream As VoiceFileStream_Class
        Dim curStreamHandle As Integer
        Dim dataAvailable As Integer

        ' Byte position to seconds, e.g. 352800 bytes is 2.0 s.
        wTime = CurBytePos / 176400
        curStreamHandle = util_GetFileStreamAt(wTime, StreamBytePos)
        If curStreamHandle <> 0 Then
            'Es gibt ein Stream für diese Zeit
            'Zeitdifferenz adjustieren
            If Math.Abs(BASSMain.BASS_ChannelGetPosition(curStreamHandle, BASSMain.BASS_POS_BYTE) - StreamBytePos) > 10 Then
                BASSMain.BASS_ChannelSetPosition(curStreamHandle, StreamBytePos, BASSMain.BASS_POS_BYTE)
            End If
            ' The count starts as the bytes left in the stream from its current position and
            ' passes through Util.UTIL_FixValue with 0 and MaxBytes.
            dataAvailable = Util.UTIL_FixValue(util_DataAvailable(curStreamHandle), 0, MaxBytes)
            If dataAvailable <> 0 Then
                'Es sind Daten im Puffer vorhanden
                If WriteBuffer Then
                    BASSMain.BASS_ChannelGetData(curStreamHandle, BufferDataBlock, dataAvailable)
                    BASSMain.BASS_StreamPutData(outStreamHandle, BufferDataBlock, dataAvailable)
                End If
            Else
                'Es ist nichts mehr im Puffer, warten auf nächsten Push()-Call
                dataAvailable = util_FixByteNumber(176)
                If WriteBuffer Then
                    BASSMain.BASS_StreamPutData(outStreamHandle, EmptyDataBlock, dataAvailable)
                End If
            End If

            If WriteBuffer = False Then
                'Wenn nicht in Outputstream geschrieben wird, nur die verwendeten Streams auflisten
                Try
                    ' Adding an existing key raises ArgumentException, which is caught so each
                    ' handle is stored once.
                    UsedStreamList.Add(Str(curStreamHandle), Str(curStreamHandle))
                Catch ex As System.ArgumentException
                    'Key ausieser Liste bereitd vorhanden
                End Try

            End If

            PushData = dataAvailable

        Else
            'Es bestehen keine weiteren Streams zu dieser Zeit
            curStream = util_GetNextFileOBJ(wTime)
            If Not curStream Is Nothing Then
                'Es bestehen Streams nach gewünschter Zeit
                dataAvailable = CInt((curStream.vf.StartTime - wTime) * 44100 * 4)
                If dataAvailable > MaxBytes Then dataAvailable = MaxBytes
                dataAvailable = util_FixByteNumber(dataAvailable)
                ' A file starting exactly at this time but not picked above gives a gap of 0; the
                ' 176-byte fallback keeps Push and GetUsedFilesList from looping in place.
                If dataAvailable = 0 Then
                    dataAvailable = util_FixByteNumber(176)
                End If
                If WriteBuffer Then
                    BASSMain.BASS_StreamPutData(outStreamHandle, EmptyDataBlock, dataAvailable)
                End If

                PushData = dataAvailable

            Else
                'Es gibt keine Streams mehr
                PushData = -1
                Exit Function
            End If

        End If
    End Function

    ''' <summary>
    ''' Calls PushData until the remaining count reaches zero or below, advancing CurBytePos by each
    ''' piece. Returns False once no file lies at or after the current position; pieces written
    ''' earlier in the same call stay in the output stream.
    ''' </summary>
    Public Function Push() As Boolean
        Dim totalWrittenBytes As Integer = Me.BufferSize
        Dim curWrittenBytes As Integer

        Do While totalWrittenBytes > 0

            curWrittenBytes = PushData(CurBytePos, totalWrittenBytes)
            If curWrittenBytes < 0 Then
                Return False
            End If
            totalWrittenBytes -= curWrittenBytes
            CurBytePos += curWrittenBytes
        Loop
        Return True
    End Function

    ''' <summary>
    ''' Runs PushData from position 0 without writing, in steps of up to 1764000 bytes (10 s), and
    ''' returns the IDs of files whose streams were chosen at the visited positions. The dry run
    ''' moves file streams, which the next PushData corrects by its position check; CurBytePos is
    ''' untouched.
    ''' </summary>
    Public Function GetUsedFilesList() As Collection
        Dim curWrittenBytes As Integer
        Dim wBytePos As Integer = 0
        Dim usedStream As String
        Dim usedStreamInt As Integer
        Dim usedFilesTmpList As Collection 'Collection of Streamhandles which are used
        Dim retcollection As Collection
        Dim curStreamOBJ As VoiceFileStream_Class

        Me.UsedStreamList.Clear()

        Do
            curWrittenBytes = PushData(wBytePos, 1764000, WriteBuffer:=False)

            If curWrittenBytes = -1 Then
                Exit Do
            End If

            wBytePos += curWrittenBytes
        Loop

        usedFilesTmpList = Me.UsedStreamList

        retcollection = New Collection
        For Each usedStream In usedFilesTmpList
            ' The items were stored with Str, which adds a leading space; Val skips it.
            usedStreamInt = CInt(Val(usedStream))
            For Each curStreamOBJ In Me.FileList
                If curStreamOBJ.StreamHandle = usedStreamInt Then
                    ' Added without keys, so the result holds plain IDs in the order the streams
                    ' were first used.
                    retcollection.Add(curStreamOBJ.vf.ID)
                    Exit For
                End If
            Next
        Next

        GetUsedFilesList = retcollection
    End Function

    ''' <summary>
    ''' Allocates the blocks at the default size and creates the output as a 44100 Hz stereo
    ''' decoding stream; the -1 procedure argument makes it a push stream fed through
    ''' BASS_StreamPutData.
    ''' </summary>
    Public Sub New()
        EmptyDataBlock = Marshal.AllocHGlobal(BufferSize + 12)
        BufferDataBlock = Marshal.AllocHGlobal(BufferSize + 12)
        Marshal.Copy(New Int32(CInt(BufferSize / 4)) {}, 0, EmptyDataBlock, CInt(BufferSize / 4))

        outStreamHandle = BASSMain.BASS_StreamCreate(44100, 2, BASSMain.BASS_STREAM_DECODE, -1, 0)

    End Sub

    ''' <summary>
    ''' Picks the earliest start at or after curTime; equal starts go to the higher Priority, and
    ''' equal priorities to the one met first in FileList.
    ''' </summary>
    Private Function util_GetNextFileOBJ(ByVal curTime As Double) As VoiceFileStream_Class
        Dim retStreamOBJ As VoiceFileStream_Class = Nothing
        Dim curStreamOBJ As VoiceFileStream_Class

        For Each curStreamOBJ In FileList
            If curStreamOBJ.vf.StartTime >= curTime Then
                If retStreamOBJ Is Nothing Then
                    retStreamOBJ = curStreamOBJ
                ElseIf curStreamOBJ.vf.StartTime < retStreamOBJ.vf.StartTime Then
                    retStreamOBJ = curStreamOBJ
                ElseIf curStreamOBJ.vf.StartTime = retStreamOBJ.vf.StartTime AndAlso curStreamOBJ.vf.Priority > retStreamOBJ.vf.Priority Then
                    retStreamOBJ = curStreamOBJ
                End If
            End If
        Next

        util_GetNextFileOBJ = retStreamOBJ
    End Function

    ''' <summary>
    ''' Returns the handle of the highest-priority file whose span from StartTime to StartTime +
    ''' Length contains curTime and whose stream still has bytes past the matching offset, or 0 if
    ''' none; a file with Length 0 never matches.
    ''' </summary>
    Private Function util_GetFileStreamAt(ByVal curTime As Double, ByRef streamBytePos As Integer) As Integer
        Dim curStreamOBJ As VoiceFileStream_Class
        Dim retStreamOBJ As VoiceFileStream_Class = Nothing


        For Each curStreamOBJ In FileList
            If curTime >= curStreamOBJ.vf.StartTime And curTime < curStreamOBJ.vf.StartTime + curStreamOBJ.vf.Length Then
                'Zeit des CurTime-Parameters ist beim File und
                streamBytePos = CInt(BASSMain.BASS_ChannelSeconds2Bytes(curStreamOBJ.StreamHandle, curTime - curStreamOBJ.vf.StartTime))
                If BASSMain.BASS_ChannelGetLength(curStreamOBJ.StreamHandle, BASSMain.BASS_POS_BYTE) - streamBytePos > 0 Then
                    If retStreamOBJ Is Nothing Then
                        retStreamOBJ = curStreamOBJ
                    ElseIf curStreamOBJ.vf.Priority > retStreamOBJ.vf.Priority Then
                        retStreamOBJ = curStreamOBJ
                    End If
                End If
            End If
        Next

        If Not retStreamOBJ Is Nothing Then
            ' Recomputed for the winner, because the loop leaves streamBytePos from the last
            ' candidate it checked, which may not be the chosen one.
            streamBytePos = CInt(BASSMain.BASS_ChannelSeconds2Bytes(retStreamOBJ.StreamHandle, curTime - retStreamOBJ.vf.StartTime))
            util_GetFileStreamAt = retStreamOBJ.StreamHandle
        Else
            util_GetFileStreamAt = 0
        End If

    End Function

    ''' <summary>
    ''' Bytes from the stream's current position to its end.
    ''' </summary>
    Private Function util_DataAvailable(ByVal wStream As Integer) As Integer
        util_DataAvailable = CInt(BASSMain.BASS_ChannelGetLength(wStream, BASSMain.BASS_POS_BYTE) - BASSMain.BASS_ChannelGetPosition(wStream, BASSMain.BASS_POS_BYTE))
    End Function

    ''' <summary>
    ''' Example: 1766 becomes 1764 and 1764 stays; one frame is 4 bytes.
    ''' </summary>
    Private Function util_FixByteNumber(ByVal byteNumber As Integer) As Integer
        'Fixt die ByteZahl so, dass die Divison durch 4 aufgeht
        If byteNumber Mod 4 <> 0 Then
            util_FixByteNumber = CInt(Int(byteNumber / 4) * 4)
        Else
            util_FixByteNumber = byteNumber
        End If
    End Function

End Class
