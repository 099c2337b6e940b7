Imports System.Runtime.InteropServices
Imports AIStreamEngine

Public Class RecorderClassV2
    Public Filename As String
    Public Freq As Integer = 0
    Public Channels As Integer = 2
    Const BufferSize As Integer = 20000
    Const EncBufferSize As Integer = 1000000
    Public BitRate As Integer = 128000 'bitrate for encoding
    Public RecorderThreadCOUNTER As Integer
    Public RmsL As Integer
    Public RmsR As Integer


    Private DeviceN As Integer = -1
    Private isRecording As Boolean = False
    Private initialized As Boolean = False
    Private InitError As String

    Public Property GetInitError() As String
        Get
            GetInitError = InitError
        End Get
        Set(value As String)

        End Set
    End Property
    Private BytesToDiscard As Integer 'be aware this isnt fixed to the value you set
    Private recHandle As Integer 'recording handle
    Private encHandle As Integer 'encoding handle

    ''' <summary>
    ''' Each thread object is started in Start. A Thread can be started only once, so a second Start
    ''' on one instance throws.
    ''' </summary>
    Private wThread As New Threading.Thread(AddressOf RecorderThread)
    Private encThread As New Threading.Thread(AddressOf EncoderThreadPROC)
    Private threadLock As New Object
    Private EncBuffer As RecorderBuffer_Class
    Private EncBuffersCol As New Collection

    Private EncEndThread As Boolean 'if this bit is set we should finish the loop and quit

    Private EncThreadLock As New Object
    Public Property InputDeviceN() As Integer
        Get
            InputDeviceN = DeviceN
        End Get
        Set(value As Integer)
            ' Changes are ignored while recording, because the device in use was fixed in
            ' InitRecording.
            If isRecording Then
                Exit Property
            End If
            DeviceN = value
        End Set
    End Property
    Public Sub New()

    End Sub

    Public Sub New(wFilename As String, wFreq As Integer, wChannels As Integer, wDeviceN As Integer)
        Filename = wFilename
        Freq = wFreq
        Channels = wChannels
        DeviceN = wDeviceN
    End Sub

    Public Function InitRecording() As Boolean
        ' Returns False here without setting InitError.
        If isRecording Then
            'we are already recording
            Exit Function
        End If

        'clear the buffer
        EncBuffersCol.Clear()
        EncBuffer = New RecorderBuffer_Class(EncBufferSize)

        'set thread proprietes
        encThread.Priority = Threading.ThreadPriority.BelowNormal

        EncEndThread = False

        Dim recDevice As Integer 'record device handle

        InitRecording = False


        'NOW INIT EVERYTHING
        'init recording
        recDevice = BASSMain.BASS_RecordInit(DeviceN)
        If recDevice <> 0 Then
            'now we need to change the recording device!
            BASSMain.BASS_RecordSetDevice(DeviceN)

            'if we reach this point , we are ready to init the encoder
            encHandle = BASSWMA.BASS_WMA_EncodeOpenFile(Freq, Channels, 8192, BitRate, Filename)
            If encHandle <> 0 Then
                'now calculate how many bytes to discard
                Dim INF As BASSMain.BASS_INFO
                Dim playbackBufferLatency As Integer
                BASSMain.BASS_GetInfo(INF)
                playbackBufferLatency = BASSMain.BASS_GetConfig(BASSMain.BASS_CONFIG_BUFFER)
                BytesToDiscard = (INF.latency + playbackBufferLatency) * 44.1 * Channels * 2

                ' Only this assignment is kept, so latency counts once. Worked number: latency 20,
                ' Freq 44100, Channels 2 gives 20 * 44.1 * 2 * 2 = 3528 bytes.
                BytesToDiscard = INF.latency * Freq / 1000 * Channels * 2
                recHandle = BASSMain.BASS_RecordStart(Freq, Channels, 0, 0, 0)

                If recHandle <> 0 Then
                    'alright, recording initiated, so we wait till the first data is received 
                    'so we know has started and we can calculate accurately the latency
                    BASSMain.BASS_RecordSetDevice(DeviceN)

                    Dim BytesAvailable As Integer
                    Dim tiempo0 As Double, tiempoDif As Double


                    tiempo0 = DateAndTime.Timer
                    ' A length of 0 asks BASS how many bytes are waiting. There is no timeout, so
                    ' this returns only once the first data has arrived.
                    Do
                        BytesAvailable = BASSMain.BASS_ChannelGetData(recHandle, IntPtr.Zero, 0)

                    Loop Until BytesAvailable <> 0
                    tiempoDif = DateAndTime.Timer - tiempo0

                    tiempoDif = Util.UTIL_FixValue(tiempoDif, 0, 1000)
                    ' Timer is in seconds. Worked number: a 0.5 s wait at 44100 Hz in stereo gives
                    ' 0.5 * 44100 * 2 * 2 = 88200 bytes.
                    BytesToDiscard += util_FixByteNumber(tiempoDif * Freq * Channels * 2)
                    'finally, return should be all good, we didn't get in any trouble
                    initialized = True
                    InitRecording = True

                Else
                    Select Case BASSMain.BASS_ErrorGetCode
                        Case BASS_ERROR_INIT
                            InitError = "BASS_ERROR_INIT: BASS_RecordInit has not been successfully called."
                        Case BASS_ERROR_ALREADY
                            InitError = "BASS_ERROR_ALREADY: Recording is already in progress."
                        Case BASS_ERROR_MEM
                            InitError = " BASS_ERROR_MEM: There is insufficent memory."
                        Case BASS_ERROR_FORMAT
                            InitError = "BASS_ERROR_FORMAT: The specified format is not supported. " & vbCrLf & Freq & " Hz 16 bits"
                        Case BASS_ERROR_NOTAVAIL
                            InitError = "BASS_ERROR_NOTAVAIL: The recording device is not available. " & vbCrLf &
                        "Another application may already be recording with it, or it could be a half-duplex device and is currently being used for playback."
                        Case BASS_ERROR_UNKNOWN
                            InitError = "BASS_ERROR_UNKNOWN"
                    End Select
                    ' The record device is freed and the encoder closed on failure, so a later
                    ' InitRecording can call BASS_RecordInit again.
                    BASSMain.BASS_RecordFree()
                    BASSWMA.BASS_WMA_EncodeClose(encHandle)
                End If

            Else
                BASSMain.BASS_RecordFree()
                InitError = "Error initializing encoder"
            End If
        Else
            Select Case BASSMain.BASS_ErrorGetCode

                Case BASS_ERROR_DX
                    InitError = "A sufficient version of DirectX is not installed."
                Case BASS_ERROR_ALREADY
                    InitError = "The device has already been initialized. Call BASS_RecordFree first."
                Case BASS_ERROR_DEVICE
                    InitError = "The device number specified is invalid."
                Case BASS_ERROR_DRIVER
                    InitError = "There is no available device driver."
            End Select
        End If

    End Function


    Public Sub Start()

        If initialized = False Then
            'we are unable to start recording, as we didn't initialize
            Exit Sub
        End If
        'discard and start

        isRecording = True
        ' Bytes buffered between InitRecording and Start are added, so they are skipped along with
        ' the start-up latency.
        BytesToDiscard += BASSMain.BASS_ChannelGetData(recHandle, IntPtr.Zero, 0)


        wThread.Start()
        encThread.Start()


    End Sub
    Private Sub RecorderThread()
        Dim BytesAvailable As Integer
        Dim discard As Boolean = True
        RecorderThreadCOUNTER = 0
        ' A count under 12 skips the discard phase entirely.
        If BytesToDiscard < 12 Then
            discard = False
        End If

        Do
            Try



                BytesAvailable = BASSMain.BASS_ChannelGetData(recHandle, IntPtr.Zero, 0)
                If discard = True Then

                    ' The amount waiting must be strictly greater than BytesToDiscard. Only then
                    ' are exactly BytesToDiscard bytes taken, and the rest stays for the encoder.
                    If BytesAvailable > BytesToDiscard Then
                        'ok we've got all silence bytes
                        '->  Done with silence -so skip the silence bytes forever..
                        discard = False

                        BASSMain.BASS_ChannelGetData(recHandle, IntPtr.Zero, BytesToDiscard)


                    End If
                Else

                    ' Data is taken only in batches above BufferSize (20000 bytes). Smaller
                    ' amounts wait for a later pass of this loop, which has no sleep.
                    If BytesAvailable > BufferSize Then
                        Dim currentNewBufferSize As Integer
                        currentNewBufferSize = BytesAvailable

                        ' This needs strictly less than the free space. With 990,000 of 1,000,000
                        ' bytes used, a 25,000-byte batch goes to a new buffer.
                        If (currentNewBufferSize) < EncBuffer.FreeSpace Then

                            'OK THERES ENOUGH SPACE IN THE BUFFER
                            'get mic data
                            BASSMain.BASS_ChannelGetData(recHandle, EncBuffer.WriteAddress, currentNewBufferSize)

                            'get rms
                            gfDLLHeader_managed.GetLevelDSP(0, recHandle, EncBuffer.WriteAddress, currentNewBufferSize, 0)
                            EncBuffer.IncrementBytesWritten(currentNewBufferSize)
                        Else
                            'we dont have enough space so we send the full struct to the buffer and create a new one

                            'ADD THIS BUFFER TO THE COLECTION
                            SyncLock threadLock
                                ' The key is Str(ID), which has a leading space for non-negative
                                ' numbers. EncoderThreadPROC removes it by a key built the same way.
                                EncBuffersCol.Add(EncBuffer, Str(EncBuffer.ID))
                            End SyncLock
                            'CREATE A NEW ONE
                            Dim tempNewBufferSize As Integer
                            tempNewBufferSize = EncBufferSize
                            ' A single batch larger than EncBufferSize gets 10000 spare bytes. For
                            ' example, 1,200,000 gives a 1,210,000-byte buffer.
                            If currentNewBufferSize > tempNewBufferSize Then
                                tempNewBufferSize = currentNewBufferSize + 10000
                            End If
                            EncBuffer = New RecorderBuffer_Class(tempNewBufferSize)

                            'now get the remaining bytes
                            BASSMain.BASS_ChannelGetData(recHandle, EncBuffer.WriteAddress, currentNewBufferSize)
                            EncBuffer.IncrementBytesWritten(currentNewBufferSize)

                        End If
                    End If
                End If
            Catch ex As Threading.ThreadAbortException
                ' The abort is cancelled, else Mono raises it again at the end of the first
                ' SyncLock below and what's left is not all queued.
                Threading.Thread.ResetAbort()
                'encode whats left
                BytesAvailable = BASSMain.BASS_ChannelGetData(recHandle, IntPtr.Zero, 0)
                SyncLock threadLock
                    EncBuffersCol.Add(EncBuffer, Str(EncBuffer.ID))
                End SyncLock
                If BytesAvailable > 0 Then
                    EncBuffer = New RecorderBuffer_Class(BytesAvailable + 1000)
                    BASSMain.BASS_ChannelGetData(recHandle, EncBuffer.WriteAddress, BytesAvailable)
                    EncBuffer.IncrementBytesWritten(BytesAvailable)
                    SyncLock threadLock
                        EncBuffersCol.Add(EncBuffer, Str(EncBuffer.ID))
                    End SyncLock

                End If

                Exit Do

            End Try
        Loop

    End Sub

    Private Sub EncoderThreadPROC()
        Dim EndThread As Boolean = False

        ' There is no wait between passes; the loop polls continuously.
        Do While EndThread = False

            'get the next buffer
            Dim tempEncBuf As RecorderBuffer_Class
            SyncLock threadLock
                tempEncBuf = Nothing

                ' The lowest ID is picked so buffers are encoded in the order they were created,
                ' whatever order the collection holds them in.
                For Each wBuffer As RecorderBuffer_Class In EncBuffersCol
                    If tempEncBuf Is Nothing Then
                        tempEncBuf = wBuffer
                    Else
                        If tempEncBuf.ID > wBuffer.ID Then
                            tempEncBuf = wBuffer
                        End If
                    End If
                Next
                If tempEncBuf IsNot Nothing Then EncBuffersCol.Remove(Str(tempEncBuf.ID))
            End SyncLock

            'if we have a buffer we write it
            If tempEncBuf IsNot Nothing Then
                BASSWMA.BASS_WMA_EncodeWrite(encHandle, tempEncBuf.ReadAddress, tempEncBuf.BytesWritten)
                Marshal.FreeHGlobal(tempEncBuf.ReadAddress)
            End If

            'check for end thread bit set
            '(if this bit is set we should end the loop and quit)
            SyncLock EncThreadLock
                EndThread = EncEndThread
            End SyncLock

            'in case theres more stuff to encode we keep on looping
            SyncLock threadLock
                ' The end flag is overridden while buffers remain, so the thread exits only after
                ' the queue is empty once the flag is set.
                If EncBuffersCol.Count > 0 Then EndThread = False
            End SyncLock

        Loop

    End Sub


    Public Sub GetRMS(ByRef rmsL As Integer, ByRef rmsR As Integer)
        ' With no recording handle the arguments are left unchanged.
        If recHandle = 0 Then
            Exit Sub
        End If
        gfDLLHeader_managed.GetRMSLevel(recHandle, rmsL, rmsR)
    End Sub

    Public Sub [Stop]()

        If initialized = True Then
            'ok, stop recording the audio
            BASSMain.BASS_ChannelStop(recHandle)
        End If
        If isRecording = True Then
            'we should end the recording thread
            wThread.Abort()
            wThread.Join(1000)
            'now end the thread for encoding last buffer
            SyncLock EncThreadLock
                EncEndThread = True
            End SyncLock
            ' There is no timeout: Stop blocks until every queued buffer has been written.
            encThread.Join()


        End If
        If initialized = True Then
            ' Freed and closed only after both threads are joined, so the recorder thread drains
            ' the device and no write follows the close.
            BASSMain.BASS_RecordFree()
            BASSWMA.BASS_WMA_EncodeClose(encHandle)
            initialized = False
        End If

    End Sub
    ''' <summary>
    ''' Rounds to the nearest multiple of 4, not down, with halves going to the even quotient. 21
    ''' gives 20, 22 gives 24 and 26 gives 24.
    ''' </summary>
    Private Function util_FixByteNumber(byteNumber As Integer) As Integer
        'in WMA encoding it needs the byte number to be multiply of 4
        If byteNumber Mod 4 <> 0 Then
            Return CInt(byteNumber / 4) * 4
        End If
        Return byteNumber
    End Function

    Private Class RecorderBuffer_Class
        Private Shared IdCounter As Integer = 0
        Dim wID As Integer
        Dim buffer As IntPtr
        Dim wBytesWritten As Integer = 0
        Dim wbufferSize As Integer
        Public ReadOnly Property BytesWritten() As Integer
            Get
                BytesWritten = wBytesWritten
            End Get
        End Property
        Public ReadOnly Property ID() As Integer
            Get
                ID = wID
            End Get
        End Property

        Public ReadOnly Property FreeSpace() As Integer
            Get
                FreeSpace = wbufferSize - wBytesWritten

            End Get
        End Property

        Public ReadOnly Property WriteAddress() As IntPtr
            Get
                ' Base address plus bytes written, so each read appends after the previous one.
                WriteAddress = New IntPtr(buffer.ToInt64 + wBytesWritten)
            End Get
        End Property

        Public ReadOnly Property ReadAddress() As IntPtr
            Get
                ReadAddress = buffer
            End Get
        End Property
        Public Sub IncrementBytesWritten(BytesWritten As Integer)
            wBytesWritten += BytesWritten
        End Sub

        Public Sub New(BufferSize As Integer)
            buffer = Marshal.AllocHGlobal(BufferSize)
            wbufferSize = BufferSize
            ' IdCounter is shared by all buffers and never reset, so IDs stay unique and increase
            ' in creation order.
            wID = IdCounter
            IdCounter += 1
        End Sub
    End Class
End Class
