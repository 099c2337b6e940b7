''' <summary>
''' Records from a BASS input device into a WMA file, using a background thread to move data from
''' device to encoder. InitRecording opens the device and encoder, starts capture and spins until
''' data arrives. Start launches the thread, which first drops a latency-sized block, then encodes
''' every chunk larger than BufferSize and passes it through the level routine. Stop aborts the
''' thread, whose abort handler encodes what is still queued, then frees the device and closes the
''' encoder. The calls must come in the order InitRecording, Start, Stop.
''' </summary>
Public Class RecorderClass
    Public Filename As String
    Public Freq As Integer = 0 '44100
    Public Channels As Integer = 2
    ''' <summary>
    ''' This is the write threshold in bytes: the thread encodes only once more than this is queued.
    ''' That is about 0.11 s of 16-bit stereo at 44100 Hz (20000 / 176400).
    ''' </summary>
    Private Const BufferSize = 20000
    Public BitRate As Integer = 128000
    Public RecorderThreadCOUNTER As Integer
    Public RmsL As Integer
    Public RmsR As Integer

    ''' <summary>
    ''' A value of -1 asks BASS_RecordInit for the default device.
    ''' </summary>
    Private DeviceN As Integer = -1
    Private isRecording As Boolean = False
    Private initialized As Boolean = False
    Private InitError As String
    Private BytesToDiscard As Integer

    Public Property GetInitError As String
        Get
            Return InitError
        End Get
        Set(value As String)

        End Set
    End Property

    ''' <summary>
    ''' Changes are ignored while a recording is in progress.
    ''' </summary>
    Public Property InputDeviceN As Integer
        Get
            Return DeviceN
        End Get
        Set(value As Integer)
            If (isRecording = False) Then
                DeviceN = value
            End If
        End Set
    End Property

    Private recHandle, encHandle As Integer
    ''' <summary>
    ''' Created once with the instance; since a .NET thread can be started only once, each
    ''' RecorderClass records at most once.
    ''' </summary>
    Private wThread As New System.Threading.Thread(AddressOf RecorderThread)

    Public Sub New()
        'Just keep the default values
    End Sub
    Public Sub New(wFilename As String, wFreq As Integer, wChannels As Integer, wDeviceN As Integer)
        Filename = wFilename
        Freq = wFreq ' * 1000
        Channels = wChannels
        DeviceN = wDeviceN
    End Sub

    ''' <summary>
    ''' On failure, InitError receives a message for the listed error codes and stays unchanged for
    ''' others. Whatever was opened so far is released before False is returned.
    ''' </summary>
    Public Function InitRecording() As Boolean
        If (isRecording = True) Then
            Return False
        End If

        If (BASSMain.BASS_RecordInit(DeviceN) = 0) Then
            Select Case BASSMain.BASS_ErrorGetCode
                Case BASS_ERROR_DRIVER
                    InitError = "There is no available device driver."
                Case BASS_ERROR_ALREADY
                    InitError = "The device has already been initialized. Call BASS_RecordFree first."
                Case BASS_ERROR_DEVICE
                    InitError = "The device number specified is invalid."
                Case BASS_ERROR_DX
                    InitError = "A sufficient version of DirectX is not installed."
            End Select
            Return False
        End If
        BASSMain.BASS_RecordSetDevice(DeviceN)

        'Standard WMA encoding
        encHandle = BASSWMA.BASS_WMA_EncodeOpenFile(Freq, Channels, &H2000, BitRate, Filename)
        If (encHandle = 0) Then
            BASSMain.BASS_RecordFree()
            InitError = "Error initializing encoder"
            Return False
        End If
        Dim wInfo As New BASS_INFO
        BASSMain.BASS_GetInfo(wInfo)

        'Get the current BASS mixer buffer size
        Dim BASSMixerBuffersize = BASSMain.BASS_GetConfig(BASSMain.BASS_CONFIG_BUFFER)
        BytesToDiscard = (wInfo.latency + BASSMixerBuffersize) * 44.1 * Channels * 2
        ' This converts latency in milliseconds to bytes at Freq / 1000 samples per ms and 2 bytes
        ' per sample. For example, 20 ms at 44100 Hz in stereo gives 20 × 44.1 × 2 × 2 = 3528 bytes.
        BytesToDiscard = (wInfo.latency) * Freq / 1000 * Channels * 2


        'Start recording
        recHandle = BASSMain.BASS_RecordStart(Freq, Channels, 0, Nothing, Nothing)
        If (recHandle = 0) Then
            Select Case (BASSMain.BASS_ErrorGetCode)
                Case BASS_ERROR_ALREADY
                    InitError = "BASS_ERROR_ALREADY: Recording is already in progress."
                Case BASS_ERROR_FORMAT
                    InitError = "BASS_ERROR_FORMAT: The specified format is not supported. " + Chr(13) + Chr(10) + CStr(Freq) + " Hz 16 bits"
                Case BASS_ERROR_MEM
                    InitError = " BASS_ERROR_MEM: There is insufficent memory."
                Case BASS_ERROR_INIT
                    InitError = "BASS_ERROR_INIT: BASS_RecordInit has not been successfully called."
                Case BASS_ERROR_NOTAVAIL
                    InitError = "BASS_ERROR_NOTAVAIL: The recording device is not available. " + Chr(13) + Chr(10) + "Another application may already be recording with it, or it could be a half-duplex device and is currently being used for playback."
                Case BASS_ERROR_UNKNOWN
                    InitError = "BASS_ERROR_UNKNOWN"
            End Select
            BASSMain.BASS_RecordFree()
            BASSWMA.BASS_WMA_EncodeClose(encHandle)
            Return False
        End If

        BASSMain.BASS_RecordSetDevice(DeviceN)


        'Wait until BASS is live
        Dim BytesAvailable As Integer = 0
        ' Polls without sleeping until the device reports buffered data, and does not return if
        ' none ever arrives.
        While (BytesAvailable = 0)
            BytesAvailable = BASSMain.BASS_ChannelGetData(recHandle, Nothing, 0)
        End While

        initialized = True

        Return True

    End Function

    Public Sub Start()
        If (initialized = True) Then
            isRecording = True

            'Discard initial data: maybe XP doesn't wait for the recorder startup
            BytesToDiscard = BASSMain.BASS_ChannelGetData(recHandle, Nothing, 0) + (BytesToDiscard)
            wThread.Start()
        End If
    End Sub

    ''' <summary>
    ''' Loops by GoTo without sleeping, polling the queued amount, and leaves only through the
    ''' ThreadAbortException raised by Stop.
    ''' </summary>
    Private Sub RecorderThread()

        Dim DiscardInitData As Boolean = True
        RecorderThreadCOUNTER = 0
REC:
        Try
            Dim amountAvailable As Integer
            amountAvailable = BASSMain.BASS_ChannelGetData(recHandle, Nothing, 0)

            If (DiscardInitData = True) Then
                ' The discard waits until more than the full amount is available, so it is done in
                ' one read into a scratch buffer.
                If (amountAvailable > BytesToDiscard) Then
                    DiscardInitData = False
                    Dim ptr_bufferDiscarded As IntPtr

                    ptr_bufferDiscarded = System.Runtime.InteropServices.Marshal.AllocHGlobal(BytesToDiscard + 10)
                    BASSMain.BASS_ChannelGetData(recHandle, ptr_bufferDiscarded, BytesToDiscard)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr_bufferDiscarded)
                End If
            Else
                If (amountAvailable > BufferSize) Then
                    Dim currDataSizeInBytes As Integer
                    Dim ptr_currDataChunk As IntPtr
                    ' The size is read again so the chunk takes everything queued, not just the
                    ' amount seen by the test above.
                    currDataSizeInBytes = BASSMain.BASS_ChannelGetData(recHandle, Nothing, 0)

                    ptr_currDataChunk = System.Runtime.InteropServices.Marshal.AllocHGlobal(currDataSizeInBytes + 10)
                    BASSMain.BASS_ChannelGetData(recHandle, ptr_currDataChunk, currDataSizeInBytes)

                    'Calc peak
                    gfDLLHeader_managed.GetLevelDSP(0, recHandle, ptr_currDataChunk, currDataSizeInBytes, 0)

                    'Write to stream
                    BASSWMA.BASS_WMA_EncodeWrite(encHandle, ptr_currDataChunk, currDataSizeInBytes)

                    'Free resources
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr_currDataChunk)

                End If
            End If

        Catch ex As System.Threading.ThreadAbortException

            'Write the remaining data
            Dim amountAvailable As Integer
            amountAvailable = BASSMain.BASS_ChannelGetData(recHandle, Nothing, 0)
            If (amountAvailable > 0) Then
                Dim ptr_currDataChunk As IntPtr

                ptr_currDataChunk = System.Runtime.InteropServices.Marshal.AllocHGlobal(amountAvailable + 10)
                BASSMain.BASS_ChannelGetData(recHandle, ptr_currDataChunk, amountAvailable)
                BASSWMA.BASS_WMA_EncodeWrite(encHandle, ptr_currDataChunk, amountAvailable)

                'Free resources
                System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr_currDataChunk)
            End If

            Exit Sub
        End Try
        GoTo REC


    End Sub

    ''' <summary>
    ''' Leaves the arguments unchanged when recording has never started.
    ''' </summary>
    Public Sub GetRMS(ByRef rmsL As Integer, ByRef rmsR As Integer)
        If (recHandle <> 0) Then
            gfDLLHeader_managed.GetRMSLevel(recHandle, rmsL, rmsR)
        End If
    End Sub

    ''' <summary>
    ''' The device is stopped first, then the writer thread is aborted and given up to 1 s to
    ''' write what the device still holds. The device is freed and the encoder closed last, so
    ''' the file is finalised after the final write.
    ''' </summary>
    Public Sub [Stop]()
        If (initialized = True) Then
            BASSMain.BASS_ChannelStop(recHandle)
        End If
        If (isRecording = True) Then

            wThread.Abort()

            wThread.Join(1000)

        End If
        'Close the file
        If (initialized = True) Then
            BASSMain.BASS_RecordFree()
            BASSWMA.BASS_WMA_EncodeClose(encHandle)

            initialized = False
        End If

    End Sub
End Class
