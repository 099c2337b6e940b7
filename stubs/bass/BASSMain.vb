' Stand-in for bass.dll's Visual Basic declarations (module BASSMain): the members the program
' calls, done by the engine in Engine.vb. Handles are Integer; functions that BASS gives as BOOL
' return 1 or 0, and the reason of a failure is read with BASS_ErrorGetCode.
Public Module BASSMain
    Public Const BASSVERSION As Integer = &H204
    Public Const BASS_ERROR_MEM = 1, BASS_ERROR_DRIVER = 3, BASS_ERROR_FORMAT = 6, BASS_ERROR_INIT = 8,
        BASS_ERROR_ALREADY = 14, BASS_ERROR_DEVICE = 23, BASS_ERROR_NOTAVAIL = 37, BASS_ERROR_DX = 39, BASS_ERROR_UNKNOWN = -1
    Public Const BASS_STREAM_DECODE = &H200000, BASS_POS_BYTE = 0, BASS_DEVICE_LATENCY = &H100, BASS_DEVICE_INIT = 4,
        BASS_CONFIG_BUFFER = 0, BASS_ATTRIB_VOL = 2

    Public Structure BASS_DEVICEINFO
        Public name As IntPtr       ' an ANSI string
        Public flags As Integer
    End Structure

    Public Structure BASS_INFO
        Public latency As Integer   ' ms
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Public Structure BASS_DX8_ECHO
        Public fWetDryMix, fFeedback, fLeftDelay, fRightDelay As Single
        Public lPanDelay As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Public Structure BASS_DX8_PARAMEQ
        Public fCenter, fBandwidth, fGain As Single
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Public Structure BASS_DX8_REVERB
        Public fInGain, fReverbMix, fReverbTime, fHighFreqRTRatio As Single
    End Structure

    Public Enum BASS_DX8_EFFECT
        BASS_FX_DX8_ECHO = 3
        BASS_FX_DX8_PARAMEQ = 7
        BASS_FX_DX8_REVERB = 8
    End Enum

    Public Function HiWord(value As Integer) As Integer
        Return (value >> 16) And &HFFFF
    End Function

    Public Function BASS_GetVersion() As Integer
        Return &H2040F00
    End Function

    Public Function BASS_ErrorGetCode() As Integer
        Return LastError
    End Function

    ' ---- Output device (device -1 is the default, 1) ----
    Public Function BASS_Init(device As Integer, freq As Integer, flags As Integer, win As IntPtr, clsid As IntPtr) As Integer
        If device = -1 Then device = 1
        If device < 0 OrElse device > 1 Then Return Fail(BASS_ERROR_DEVICE)
        If Inited(device) Then Return Fail(BASS_ERROR_ALREADY)
        SyncLock Lk
            Inited(device) = True : Current = device : EnsureThread() : Return Ok()
        End SyncLock
    End Function

    ' Frees the current device: channels playing on it stop.
    Public Function BASS_Free() As Integer
        If Current < 0 Then Return Fail(BASS_ERROR_INIT)
        SyncLock Lk
            For Each c In Chans.Values.Where(Function(x) x.Device = Current) : c.Playing = False : Next
            Inited(Current) = False : Current = Array.IndexOf(Inited, True) : Return Ok()
        End SyncLock
    End Function

    Public Function BASS_Start() As Integer
        If Current < 0 Then Return Fail(BASS_ERROR_INIT)
        Started = True : Return Ok()
    End Function

    Public Function BASS_Stop() As Integer
        If Current < 0 Then Return Fail(BASS_ERROR_INIT)
        Started = False : Return Ok()
    End Function

    Public Function BASS_SetDevice(device As Integer) As Integer
        If device < 0 OrElse device > 1 Then Return Fail(BASS_ERROR_DEVICE)
        If Not Inited(device) Then Return Fail(BASS_ERROR_INIT)
        Current = device : Return Ok()
    End Function

    Public Function BASS_GetDevice() As Integer
        Return If(Current < 0, Fail(BASS_ERROR_INIT, -1), Ok(Current))
    End Function

    Public Function BASS_GetDeviceInfo(device As Integer, ByRef info As BASS_DEVICEINFO) As Integer
        Return Dev.Info(False, device, info)
    End Function

    Public Function BASS_GetInfo(ByRef info As BASS_INFO) As Integer
        If Current < 0 Then Return Fail(BASS_ERROR_INIT)
        info.latency = Dev.Block * 1000 \ Hz : Return Ok()
    End Function

    ' Only BASS_CONFIG_BUFFER (ms): how far BASS_ChannelUpdate renders ahead by default.
    Public Function BASS_GetConfig(opt As Integer) As Integer
        Return If(opt = BASS_CONFIG_BUFFER, Ok(BufferMs), Fail(ERR_ILLTYPE, -1))
    End Function

    Public Function BASS_SetConfig(opt As Integer, value As Integer) As Integer
        If opt <> BASS_CONFIG_BUFFER Then Return Fail(ERR_ILLTYPE)
        BufferMs = value : Return Ok()
    End Function

    ' ---- Recording device (device -1 is the default, 0) ----
    Public Function BASS_RecordInit(device As Integer) As Integer
        If device <> -1 AndAlso device <> 0 Then Return Fail(BASS_ERROR_DEVICE)
        If RecInited Then Return Fail(BASS_ERROR_ALREADY)
        RecInited = True : Return Ok()
    End Function

    ' Frees the recording device and its record channels.
    Public Function BASS_RecordFree() As Integer
        If Not RecInited Then Return Fail(BASS_ERROR_INIT)
        SyncLock Lk
            For Each h In Chans.Keys.Where(Function(k) TypeOf Chans(k) Is RecChan).ToArray() : Chans.Remove(h) : Next
            RecInited = False : Return Ok()
        End SyncLock
    End Function

    Public Function BASS_RecordSetDevice(device As Integer) As Integer
        If device <> 0 Then Return Fail(BASS_ERROR_DEVICE)
        Return If(RecInited, Ok(), Fail(BASS_ERROR_INIT))
    End Function

    Public Function BASS_RecordGetDeviceInfo(device As Integer, ByRef info As BASS_DEVICEINFO) As Integer
        Return Dev.Info(True, device, info)
    End Function

    ' A record channel of 16-bit samples at freq with chans channels; proc and user are not used.
    Public Function BASS_RecordStart(freq As Integer, chans As Integer, flags As Integer, proc As IntPtr, user As IntPtr) As Integer
        If Not RecInited Then Return Fail(BASS_ERROR_INIT)
        If freq <= 0 OrElse chans < 1 OrElse chans > 2 Then Return Fail(BASS_ERROR_FORMAT)
        Dim input = Environment.GetEnvironmentVariable("BASS_STUB_INPUT_WAV"), data As Short() = Nothing, r, n As Integer
        Dim raw = If(String.IsNullOrEmpty(input), Nothing, Decoder.LoadRaw(input, r, n))
        If raw IsNot Nothing Then data = Decoder.Convert(raw, r, n, freq, chans)
        SyncLock Lk
            Return Register(New RecChan With {.Data = data, .Freq = freq, .Bpf = chans * 2}, flags)
        End SyncLock
    End Function

    ' ---- Streams ----
    ' Decodes a WAV or MP3 file; offset and length are not used (the callers pass 0).
    Public Function BASS_StreamCreateFileEX(mem As Integer, file As String, offset As Long, length As Long, flags As Integer) As Integer
        Dim data = Decoder.Load(file)
        If data Is Nothing Then Return 0
        SyncLock Lk
            Return Register(New FileChan With {.Data = data}, flags)
        End SyncLock
    End Function

    ' proc -1 (STREAMPROC_PUSH) makes a push stream; otherwise proc is a STREAMPROC
    ' (handle, buffer, length, user) As Integer. The streams are 16-bit stereo at 44100 Hz.
    Public Function BASS_StreamCreate(freq As Integer, chans As Integer, flags As Integer, proc As IntPtr, user As IntPtr) As Integer
        If proc = IntPtr.Zero Then Return Fail(ERR_ILLPARAM)
        SyncLock Lk
            If proc = New IntPtr(-1) Then Return Register(New PushChan, flags)
            Return Register(New UserChan With {.Proc = FromPtr(proc, GetType(STREAMPROC)), .User = user}, flags)
        End SyncLock
    End Function

    ' Queues length bytes (none for 0) and returns the bytes queued.
    Public Function BASS_StreamPutData(handle As Integer, buffer As IntPtr, length As Integer) As Integer
        SyncLock Lk
            Dim c = TryCast(Find(handle), PushChan), n = ((length And &H7FFFFFFF) \ 4) * 2
            If c Is Nothing Then Return Fail(ERR_HANDLE, -1)
            c.EndMark = c.EndMark Or (length And &H80000000) <> 0
            Dim s(n - 1) As Short
            If buffer <> IntPtr.Zero Then Marshal.Copy(buffer, s, 0, n)
            c.Q.Add(s, n) : Return Ok(c.Q.Count * 2)
        End SyncLock
    End Function

    ' Runs f on the channel of handle under the lock; an unknown handle gives bad (BASS_ERROR_HANDLE).
    Private Function OnChan(Of T)(handle As Integer, bad As T, f As Func(Of Chan, T)) As T
        SyncLock Lk
            Dim c = Find(handle)
            Return If(c Is Nothing, bad, f(c))
        End SyncLock
    End Function

    Public Function BASS_StreamFree(handle As Integer) As Integer
        Return OnChan(handle, 0, Function(c)
            c.Mixer?.Sources.Remove(c)
            For Each s In If(TryCast(c, MixerChan)?.Sources, New List(Of Chan)) : s.Mixer = Nothing : Next
            For Each p In c.Procs : Fxs.Remove(p.Handle) : Next
            c.Playing = False : Chans.Remove(handle) : Return Ok()
        End Function)
    End Function

    ' ---- Channels ----
    ' Plays a channel on the device; on a decoding channel it undoes a stop. With restart
    ' the data rendered ahead is dropped, and a file stream starts again from its beginning.
    Public Function BASS_ChannelPlay(handle As Integer, restart As Integer) As Integer
        Return OnChan(handle, 0, Function(c)
            c.Stopped = False
            If c.Decode OrElse TypeOf c Is RecChan Then Return Ok()
            If restart <> 0 Then c.Queue.Clear() : If TypeOf c Is FileChan Then c.Seek(0)
            c.Playing = True : EnsureThread() : Return Ok()
        End Function)
    End Function

    ' Stops playing (dropping what was rendered ahead); a stopped decoding channel gives
    ' no data until played again; a record channel stops growing.
    Public Function BASS_ChannelStop(handle As Integer) As Integer
        Return OnChan(handle, 0, Function(c)
            Dim r = TryCast(c, RecChan)
            If r IsNot Nothing AndAlso r.StopAt < 0 Then r.StopAt = r.Made()
            c.Playing = False : c.Queue.Clear() : c.Stopped = c.Decode : Return Ok()
        End Function)
    End Function

    Public Function BASS_ChannelPause(handle As Integer) As Integer
        Return OnChan(handle, 0, Function(c)
            c.Playing = False : c.Stopped = c.Decode : Return Ok()
        End Function)
    End Function

    ' Renders length ms (0: the configured buffer) of a played channel ahead.
    Public Function BASS_ChannelUpdate(handle As Integer, length As Integer) As Integer
        Return OnChan(handle, 0, Function(c)
            If c.Decode Then Return Fail(ERR_DECODE)
            RenderAhead(c, CInt(CLng(If(length > 0, length, BufferMs)) * Hz \ 1000)) : Return Ok()
        End Function)
    End Function

    Public Function BASS_ChannelSetDevice(handle As Integer, device As Integer) As Integer
        Return OnChan(handle, 0, Function(c)
            If device < 0 OrElse device > 1 Then Return Fail(BASS_ERROR_DEVICE)
            If Not Inited(device) Then Return Fail(BASS_ERROR_INIT)
            c.Device = device : Return Ok()
        End Function)
    End Function

    ' Length 0 gives the bytes waiting; IntPtr.Zero with a length takes and discards them.
    Public Function BASS_ChannelGetData(handle As Integer, buffer As IntPtr, length As Integer) As Integer
        Return OnChan(handle, -1, Function(c) c.GetData(buffer, length And &HFFFFFFF))
    End Function

    Public Function BASS_ChannelGetLength(handle As Integer, mode As Integer) As Long
        Return OnChan(handle, -1L, Function(c) If(c.Length() < 0 OrElse mode <> 0, Fail(BASS_ERROR_NOTAVAIL, -1), Ok(c.Length() * c.Bpf)))
    End Function

    ' In bytes: the decode position; for a tempo stream its source's position.
    Public Function BASS_ChannelGetPosition(handle As Integer, mode As Integer) As Long
        Return OnChan(handle, -1L, Function(c) If(mode <> 0, Fail(BASS_ERROR_NOTAVAIL, -1), Ok(c.Position() * c.Bpf)))
    End Function

    Public Function BASS_ChannelSetPosition(handle As Integer, pos As Long, mode As Integer) As Integer
        Return OnChan(handle, 0, Function(c)
            If mode <> 0 OrElse pos < 0 Then Return Fail(BASS_ERROR_NOTAVAIL)
            If Not c.Seek(pos \ c.Bpf) Then Return Fail(ERR_POSITION)
            c.Queue.Clear() : Return Ok()
        End Function)
    End Function

    Public Function BASS_ChannelSeconds2Bytes(handle As Integer, pos As Double) As Long
        Return OnChan(handle, -1L, Function(c) Ok(CLng(Math.Floor(pos * c.Freq)) * c.Bpf))
    End Function

    Public Function BASS_ChannelBytes2Seconds(handle As Integer, pos As Long) As Double
        Return OnChan(handle, -1.0, Function(c) Ok(pos / c.Bpf / c.Freq))
    End Function

    ' Volume (2) on any channel; tempo (&H10000, % change) and pitch (&H10001,
    ' semitones) on a tempo stream.
    Public Function BASS_ChannelSetAttribute(handle As Integer, attrib As Integer, value As Single) As Integer
        Return OnChan(handle, 0, Function(c)
            Dim t = TryCast(c, TempoChan)
            If attrib = BASS_ATTRIB_VOL Then
                c.Volume = Math.Max(0, value)
            ElseIf t IsNot Nothing AndAlso attrib = &H10000 Then
                t.Tempo = Math.Min(Math.Max(value, -95), 5000)
            ElseIf t IsNot Nothing AndAlso attrib = &H10001 Then
                t.Pitch = Math.Min(Math.Max(value, -60), 60)
            Else
                Return Fail(ERR_ILLTYPE)
            End If
            Return Ok()
        End Function)
    End Function

    Public Function BASS_ChannelGetAttribute(handle As Integer, attrib As Integer, ByRef value As Single) As Integer
        Dim v = OnChan(handle, Single.NaN, Function(c)
            Dim t = TryCast(c, TempoChan)
            If attrib = BASS_ATTRIB_VOL Then Return Ok(c.Volume)
            If t IsNot Nothing AndAlso (attrib = &H10000 OrElse attrib = &H10001) Then Return Ok(If(attrib = &H10000, t.Tempo, t.Pitch))
            Fail(ERR_ILLTYPE) : Return Single.NaN
        End Function)
        If Single.IsNaN(v) Then Return 0
        value = v : Return 1
    End Function

    ' ---- DSP and effects: one priority order, higher first ----
    Private Function AddProc(handle As Integer, p As Proc, priority As Integer) As Integer
        Return OnChan(handle, 0, Function(c)
            p.Handle = NewHandle() : p.Priority = priority : p.Owner = c
            Dim i = c.Procs.FindIndex(Function(x) x.Priority < priority)
            c.Procs.Insert(If(i < 0, c.Procs.Count, i), p) : Fxs(p.Handle) = p : Return Ok(p.Handle)
        End Function)
    End Function

    Private Function RemoveProc(handle As Integer, fx As Integer) As Integer
        SyncLock Lk
            Dim p As Proc = Nothing
            If Not Fxs.TryGetValue(fx, p) OrElse p.Owner.Handle <> handle Then Return Fail(ERR_HANDLE)
            p.Owner.Procs.Remove(p) : Fxs.Remove(fx) : Return Ok()
        End SyncLock
    End Function

    ' proc points to a DSP function (handle, channel, buffer, length, user As Integer),
    ' called on every block of 16-bit stereo data.
    Public Function BASS_ChannelSetDSP(handle As Integer, proc As IntPtr, user As IntPtr, priority As Integer) As Integer
        If proc = IntPtr.Zero Then Return Fail(ERR_ILLPARAM)
        Return AddProc(handle, New DspEntry With {.Fn = FromPtr(proc, GetType(DSPPROC)), .User = CInt(user.ToInt64())}, priority)
    End Function

    Public Function BASS_ChannelRemoveDSP(handle As Integer, dsp As Integer) As Integer
        Return RemoveProc(handle, dsp)
    End Function

    Public Function BASS_ChannelSetFX(handle As Integer, type As Integer, priority As Integer) As Integer
        Select Case type
            Case BASS_DX8_EFFECT.BASS_FX_DX8_PARAMEQ : Return AddProc(handle, New EqFx, priority)
            Case BASS_DX8_EFFECT.BASS_FX_DX8_ECHO : Return AddProc(handle, New EchoFx, priority)
            Case BASS_DX8_EFFECT.BASS_FX_DX8_REVERB : Return AddProc(handle, New ReverbFx, priority)
        End Select
        Return Fail(ERR_ILLTYPE)
    End Function

    Public Function BASS_ChannelRemoveFX(handle As Integer, fx As Integer) As Integer
        Return RemoveProc(handle, fx)
    End Function

    ' Reads the effect's parameter structure (BASS_DX8_PARAMEQ, _ECHO or _REVERB) from params.
    Public Function BASS_FXSetParameters(handle As Integer, params As IntPtr) As Integer
        SyncLock Lk
            Dim p As Proc = Nothing
            If Not Fxs.TryGetValue(handle, p) OrElse TypeOf p Is DspEntry Then Return Fail(ERR_HANDLE)
            If params = IntPtr.Zero Then Return Fail(ERR_ILLPARAM)
            p.SetParams(params) : Return Ok()
        End SyncLock
    End Function
End Module
