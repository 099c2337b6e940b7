' Stand-in for the BASS audio libraries (bass.dll, bassmix.dll, bass_fx.dll, basswma.dll), which
' can't be had here: the engine behind the modules BASSMain, BASSmix, BASS_FX and BASSWMA.
' All audio is 16-bit stereo at 44100 Hz (4 bytes a frame), whatever rate a stream or mixer asks
' for; only record channels take the rate and channel count asked for. One lock (Lk) guards all
' channels; the device thread takes it for each block it plays.
Namespace BassStandIn
    Friend Delegate Sub DSPPROC(handle As Integer, channel As Integer, buffer As IntPtr, length As Integer, user As Integer)
    Friend Delegate Function STREAMPROC(handle As Integer, buffer As IntPtr, length As Integer, user As IntPtr) As Integer

    Friend Module Eng
        Public Const Hz As Integer = 44100
        Public Const ERR_FILEOPEN = 2, ERR_HANDLE = 5, ERR_POSITION = 7, ERR_ILLTYPE = 19, ERR_ILLPARAM = 20,
            ERR_CREATE = 33, ERR_DECODE = 38, ERR_FILEFORM = 41, ERR_ENDED = 45
        Public ReadOnly Lk As New Object
        Public ReadOnly Chans As New Dictionary(Of Integer, Chan)
        Public ReadOnly Fxs As New Dictionary(Of Integer, Proc)        ' DSP and FX handles
        Public ReadOnly Encoders As New Dictionary(Of Integer, WavWriter)
        Public BufferMs As Integer = 500                               ' BASS_CONFIG_BUFFER
        <ThreadStatic> Public LastError As Integer
        Private LastHandle As Integer = &H10000

        Function NewHandle() As Integer
            LastHandle += 1 : Return LastHandle
        End Function
        Function Fail(code As Integer, Optional result As Integer = 0) As Integer
            LastError = code : Return result
        End Function
        Function Ok() As Integer
            LastError = 0 : Return 1
        End Function
        Function Ok(Of T)(result As T) As T
            LastError = 0 : Return result
        End Function
        Function Find(h As Integer) As Chan
            Dim c As Chan = Nothing
            If Not Chans.TryGetValue(h, c) Then LastError = ERR_HANDLE
            Return c
        End Function
        Function Register(c As Chan, flags As Integer) As Integer
            c.Handle = NewHandle() : c.Flags = flags : Chans(c.Handle) = c : Return Ok(c.Handle)
        End Function
        Function Clip(v As Double) As Short
            Return CShort(Math.Max(-32768, Math.Min(32767, v)))
        End Function
        ' The program's function pointers come from managed delegates: Mono hands back the original
        ' delegate, so it is rebuilt as the type asked for.
        Function FromPtr(ptr As IntPtr, t As Type) As [Delegate]
            Dim d = Marshal.GetDelegateForFunctionPointer(ptr, t)
            Return If(d.GetType() Is t, d, [Delegate].CreateDelegate(t, d.Target, d.Method))
        End Function
    End Module

    Friend Class ShortFifo : Inherits Queue(Of Short)
        Public Sub Add(a() As Short, n As Integer)
            For i = 0 To n - 1 : Enqueue(a(i)) : Next
        End Sub
        Public Function Take(buf() As Short, off As Integer, n As Integer) As Integer
            n = Math.Min(n, Count)
            For i = 0 To n - 1 : buf(off + i) = Dequeue() : Next
            Return n
        End Function
    End Class

    ' A channel: Fill gives its raw frames, Read adds its DSPs and effects.
    Friend MustInherit Class Chan
        Public Handle, Flags As Integer, Volume As Single = 1, Device As Integer = 1
        Public Freq As Integer = Hz, Bpf As Integer = 4                ' bytes a frame
        Public Mixer As MixerChan, Playing, Stopped As Boolean
        Public ReadOnly Procs As New List(Of Proc)                      ' highest priority first
        Public ReadOnly Queue As New ShortFifo                          ' rendered ahead for the device
        Public Done As Long                                             ' frames handed out, or sought to
        Public ReadOnly Property Decode As Boolean
            Get
                Return (Flags And &H200000) <> 0
            End Get
        End Property
        Protected MustOverride Function Fill(buf() As Short, frames As Integer) As Integer
        Public Overridable Function Length() As Long
            Return -1
        End Function
        Public Overridable Function Position() As Long
            Return Done
        End Function
        Public Overridable Function Seek(frame As Long) As Boolean
            Return False
        End Function
        Public Overridable Function Ended() As Boolean
            Return False
        End Function
        Public Overridable Function Waiting() As Long                  ' bytes
            Return If(Length() >= 0, (Length() - Position()) * 4, Queue.Count * 2)
        End Function

        Public Function Read(buf() As Short, frames As Integer) As Integer
            If Stopped Then Return 0
            Dim n = Fill(buf, frames)
            Done += n
            If n > 0 AndAlso Procs.Count > 0 Then
                Dim pin = GCHandle.Alloc(buf, GCHandleType.Pinned)
                Try
                    For Each p In Procs : p.Run(Me, buf, pin.AddrOfPinnedObject(), n) : Next
                Finally
                    pin.Free()
                End Try
            End If
            Return n
        End Function

        ' BASS_ChannelGetData: a length of 0 gives the bytes waiting.
        Public Overridable Function GetData(ptr As IntPtr, bytes As Integer) As Integer
            If bytes = 0 Then Return Ok(CInt(Waiting()))
            Dim buf((bytes \ 4) * 2 - 1) As Short, n = Read(buf, bytes \ 4)
            If n = 0 AndAlso Ended() Then Return Fail(ERR_ENDED, -1)
            If ptr <> IntPtr.Zero Then Marshal.Copy(buf, 0, ptr, n * 2)
            Return Ok(n * 4)
        End Function
    End Class

    ' A decoded file, held whole in memory.
    Friend Class FileChan : Inherits Chan
        Public Data() As Short
        Protected Overrides Function Fill(buf() As Short, frames As Integer) As Integer
            Dim n = CInt(Math.Min(frames, Length() - Done))
            Array.Copy(Data, Done * 2, buf, 0, n * 2) : Return n
        End Function
        Public Overrides Function Length() As Long
            Return Data.Length \ 2
        End Function
        Public Overrides Function Seek(frame As Long) As Boolean
            If frame > Length() Then Return False
            Done = frame : Return True
        End Function
        Public Overrides Function Ended() As Boolean
            Return Done >= Length()
        End Function
    End Class

    ' A push stream: hands out what BASS_StreamPutData queued, in order.
    Friend Class PushChan : Inherits Chan
        Public ReadOnly Q As New ShortFifo
        Public EndMark As Boolean
        Protected Overrides Function Fill(buf() As Short, frames As Integer) As Integer
            Return Q.Take(buf, 0, frames * 2) \ 2
        End Function
        Public Overrides Function Waiting() As Long
            Return Q.Count * 2
        End Function
        Public Overrides Function Ended() As Boolean
            Return EndMark AndAlso Q.Count = 0
        End Function
    End Class

    ' A user stream (BASS_StreamCreate with a STREAMPROC) that its proc fills. The stand-in lets
    ' BASS_ChannelSetPosition set its position, which the proc reads back with
    ' BASS_ChannelGetPosition to know where to go on from: the seam to the AIStreamEngine stand-in.
    Friend Class UserChan : Inherits Chan
        Public Proc As STREAMPROC, User As IntPtr, EndMark As Boolean
        Protected Overrides Function Fill(buf() As Short, frames As Integer) As Integer
            If EndMark Then Return 0
            Dim pin = GCHandle.Alloc(buf, GCHandleType.Pinned), r As Integer
            Try
                r = Proc(Handle, pin.AddrOfPinnedObject(), frames * 4, User)
            Finally
                pin.Free()
            End Try
            EndMark = r = -1 OrElse (r And &H80000000) <> 0                ' BASS_STREAMPROC_END
            Return If(r = -1, 0, Math.Min(frames, (r And &H7FFFFFFF) \ 4))
        End Function
        Public Overrides Function Seek(frame As Long) As Boolean
            Done = frame : EndMark = False : Return True
        End Function
        Public Overrides Function Ended() As Boolean
            Return EndMark
        End Function
    End Class

    ' A mixer: the sum of its sources, each after its own DSPs, effects and volume.
    Friend Class MixerChan : Inherits Chan
        Public ReadOnly Sources As New List(Of Chan)
        Protected Overrides Function Fill(buf() As Short, frames As Integer) As Integer
            Dim acc(frames * 2 - 1) As Double, tmp(frames * 2 - 1) As Short, most = 0
            For Each s In Sources
                Dim n = s.Read(tmp, frames), v = s.Volume
                most = Math.Max(most, n)
                For i = 0 To n * 2 - 1 : acc(i) += tmp(i) * v : Next
            Next
            If (Flags And &H20000) <> 0 Then most = frames            ' BASS_MIXER_NONSTOP: silence when none
            For i = 0 To most * 2 - 1 : buf(i) = Clip(acc(i)) : Next
            Return most
        End Function
    End Class

    ' A tempo stream (BASS_FX_TempoCreate). Tempo 0 and pitch 0 hand the source through exactly.
    ' Otherwise a plain WSOLA stretch: Hann-windowed grains of N frames at a hop of N/2, each grain
    ' read at the pitch ratio, grain starts advancing through the source at the tempo ratio and
    ' moved by up to W frames to where the source best matches the previous grain's continuation.
    ' Its position is the source position.
    Friend Class TempoChan : Inherits Chan
        Private Const N = 2048, H = N \ 2, W = 600, M = 512
        Private Shared ReadOnly Hann() As Single = Enumerable.Range(0, N).Select(Function(j) CSng(0.5 - 0.5 * Math.Cos(2 * Math.PI * j / N))).ToArray()
        Public Src As Chan, Tempo, Pitch As Single
        Private Win(32767) As Short, WinStart As Long, WinLen As Integer   ' source frames held
        Private At As Double, PrevG As Double = Double.NaN, SrcDone As Boolean  ' At: source frame of the play head
        Private ReadOnly Ola(N * 2 - 1) As Single, OutQ As New ShortFifo

        Public Overrides Function Length() As Long
            Return Src.Length()
        End Function
        Public Overrides Function Position() As Long
            Return CLng(At)
        End Function
        Public Overrides Function Ended() As Boolean
            Return SrcDone AndAlso OutQ.Count = 0 AndAlso At >= WinStart + WinLen - 1
        End Function
        Public Overrides Function Seek(frame As Long) As Boolean
            If Not Src.Seek(frame) Then Return False
            WinStart = frame : WinLen = 0 : At = frame : PrevG = Double.NaN : SrcDone = False
            Array.Clear(Ola, 0, Ola.Length) : OutQ.Clear() : Return True
        End Function

        ' Pulls source frames until the window reaches upTo (exclusive).
        Private Sub Ensure(upTo As Long)
            While WinStart + WinLen < upTo AndAlso Not SrcDone
                Dim need = CInt(upTo - WinStart - WinLen)
                If (WinLen + need) * 2 > Win.Length Then Array.Resize(Win, (WinLen + need) * 4)
                Dim tmp(need * 2 - 1) As Short, n = Src.Read(tmp, need)
                Array.Copy(tmp, 0, Win, WinLen * 2, n * 2) : WinLen += n
                If n = 0 Then SrcDone = Src.Ended() : Exit While
            End While
        End Sub
        Private Sub Trim(from As Long)
            Dim d = CInt(Math.Min(from - WinStart, WinLen))
            If d <= 0 Then Return
            Array.Copy(Win, d * 2, Win, 0, (WinLen - d) * 2) : WinLen -= d : WinStart += d
        End Sub
        Private Function Mono(pos As Double) As Double
            Dim k = CInt(CLng(pos) - WinStart) * 2
            Return CDbl(Win(k)) + Win(k + 1)
        End Function

        Protected Overrides Function Fill(buf() As Short, frames As Integer) As Integer
            If Tempo = 0 AndAlso Pitch = 0 Then
                Dim got = OutQ.Take(buf, 0, frames * 2) \ 2, p = CLng(At)
                Ensure(p + frames - got)
                Dim n = CInt(Math.Max(0, Math.Min(frames - got, WinStart + WinLen - p)))
                Array.Copy(Win, (p - WinStart) * 2, buf, got * 2, n * 2)
                At = p + n : PrevG = Double.NaN : Trim(p + n) : Return got + n
            End If
            Dim t = Math.Max(0.05, 1 + Tempo / 100), r = Math.Pow(2, Pitch / 12)
            While OutQ.Count < frames * 2
                Dim g = At, c = PrevG + H * r
                Ensure(CLng(Math.Max(g + W + (N - 1) * r, If(Double.IsNaN(c), 0, c + M * r))) + 2)
                Dim last = WinStart + WinLen
                If CLng(g) + 1 >= last Then Exit While                      ' source ended or stalled
                If Not Double.IsNaN(c) AndAlso c + M * r + 1 < last Then       ' WSOLA: best match to c
                    Dim best = 0.0, bestD = 0
                    For d = CInt(Math.Max(-W, WinStart - g)) To CInt(Math.Min(W, last - 2 - g - M * r)) Step 2
                        Dim dot = 0.0, e = 1.0
                        For j = 0 To M - 1 Step 4
                            Dim y = Mono(g + d + j * r) : dot += Mono(c + j * r) * y : e += y * y
                        Next
                        If dot / Math.Sqrt(e) > best Then best = dot / Math.Sqrt(e) : bestD = d
                    Next
                    g += bestD
                End If
                For j = 0 To N - 1
                    Dim x = g + j * r, i = CLng(Math.Floor(x)), fr = x - i
                    If i + 1 >= last Then Exit For
                    Dim k = CInt(i - WinStart) * 2, w = Hann(j)
                    Ola(j * 2) += CSng(w * (Win(k) * (1 - fr) + Win(k + 2) * fr))
                    Ola(j * 2 + 1) += CSng(w * (Win(k + 1) * (1 - fr) + Win(k + 3) * fr))
                Next
                For i = 0 To H * 2 - 1 : OutQ.Enqueue(Clip(Ola(i))) : Next
                Array.Copy(Ola, H * 2, Ola, 0, H * 2) : Array.Clear(Ola, H * 2, H * 2)
                PrevG = g : At += H * t
                Trim(CLng(Math.Floor(Math.Min(At - W, g + H * r))) - 1)
            End While
            Return OutQ.Take(buf, 0, frames * 2) \ 2
        End Function
    End Class

    ' A record channel: its data grows in real time from its start, the samples of the WAV file
    ' named by BASS_STUB_INPUT_WAV (silence when none is named, or past its end).
    Friend Class RecChan : Inherits Chan
        Public Data() As Short, StopAt As Long = -1
        Public ReadOnly Clock As Stopwatch = Stopwatch.StartNew()
        Protected Overrides Function Fill(buf() As Short, frames As Integer) As Integer
            Return 0
        End Function
        Public Function Made() As Long
            Return If(StopAt >= 0, StopAt, CLng(Clock.Elapsed.TotalSeconds * Freq))
        End Function
        Public Overrides Function GetData(ptr As IntPtr, bytes As Integer) As Integer
            Dim n = CInt(Math.Min(If(bytes = 0, Integer.MaxValue, bytes \ Bpf), Made() - Done))
            If bytes = 0 Then Return Ok(n * Bpf)
            If ptr <> IntPtr.Zero AndAlso n > 0 Then
                Dim nch = Bpf \ 2, s(n * nch - 1) As Short, off = Done * nch
                If Data IsNot Nothing AndAlso off < Data.Length Then Array.Copy(Data, off, s, 0, Math.Min(s.Length, Data.Length - off))
                Marshal.Copy(s, 0, ptr, s.Length)
            End If
            Done += n : Return Ok(n * Bpf)
        End Function
    End Class

    ' A DSP or effect on a channel; all share one priority order.
    Friend MustInherit Class Proc
        Public Handle, Priority As Integer, Owner As Chan
        Public MustOverride Sub Run(c As Chan, buf() As Short, ptr As IntPtr, frames As Integer)
        Public Overridable Sub SetParams(ptr As IntPtr)
        End Sub
    End Class

    ' The program's DSP function, called with the channel handle and its user value.
    Friend Class DspEntry : Inherits Proc
        Public Fn As DSPPROC, User As Integer
        Public Overrides Sub Run(c As Chan, buf() As Short, ptr As IntPtr, frames As Integer)
            Fn(Handle, c.Handle, ptr, frames * 4, User)
        End Sub
    End Class

    ' Parametric EQ (DX8 PARAMEQ): centre Hz, bandwidth in semitones, gain dB.
    Friend Class EqFx : Inherits Proc
        Private L, R As BiQuadFilter, Gain As Single
        Public Overrides Sub SetParams(ptr As IntPtr)
            Dim p = Marshal.PtrToStructure(Of BASSMain.BASS_DX8_PARAMEQ)(ptr)
            Dim n = Math.Pow(2, Math.Max(p.fBandwidth, 1) / 12), q = CSng(Math.Sqrt(n) / (n - 1))
            Dim centre = Math.Min(Math.Max(p.fCenter, 20), Hz * 0.45F)
            Gain = p.fGain : L = BiQuadFilter.PeakingEQ(Hz, centre, q, Gain) : R = BiQuadFilter.PeakingEQ(Hz, centre, q, Gain)
        End Sub
        Public Overrides Sub Run(c As Chan, buf() As Short, ptr As IntPtr, frames As Integer)
            If Gain = 0 Then Return                                     ' also before parameters are set
            For i = 0 To frames * 2 - 1 Step 2
                buf(i) = Clip(L.Transform(buf(i))) : buf(i + 1) = Clip(R.Transform(buf(i + 1)))
            Next
        End Sub
    End Class

    ' Echo (DX8 ECHO): wet/dry mix %, feedback %, left/right delay ms, pan delay swaps sides.
    Friend Class EchoFx : Inherits Proc
        Private P As New BASSMain.BASS_DX8_ECHO With {.fWetDryMix = 50, .fFeedback = 50, .fLeftDelay = 500, .fRightDelay = 500}
        Private DL(), DR() As Single, IL, IR As Integer
        Public Sub New()
            SetParams(IntPtr.Zero)
        End Sub
        Public Overrides Sub SetParams(ptr As IntPtr)
            If ptr <> IntPtr.Zero Then P = Marshal.PtrToStructure(Of BASSMain.BASS_DX8_ECHO)(ptr)
            DL = New Single(Math.Max(1, CInt(P.fLeftDelay * Hz / 1000)) - 1) {}
            DR = New Single(Math.Max(1, CInt(P.fRightDelay * Hz / 1000)) - 1) {} : IL = 0 : IR = 0
        End Sub
        Public Overrides Sub Run(c As Chan, buf() As Short, ptr As IntPtr, frames As Integer)
            Dim w = P.fWetDryMix / 100, fb = P.fFeedback / 100, swap = P.lPanDelay <> 0
            For i = 0 To frames * 2 - 1 Step 2
                Dim x = buf(i), y = buf(i + 1), a = DL(IL), b = DR(IR)
                DL(IL) = x + If(swap, b, a) * fb : DR(IR) = y + If(swap, a, b) * fb
                buf(i) = Clip(x * (1 - w) + a * w) : buf(i + 1) = Clip(y * (1 - w) + b * w)
                IL = (IL + 1) Mod DL.Length : IR = (IR + 1) Mod DR.Length
            Next
        End Sub
    End Class

    ' Reverb (DX8 REVERB): input gain dB, reverb mix dB, reverb time ms, high-frequency ratio.
    ' Per side four damped comb filters, tuned to the reverb time, then two all-passes.
    Friend Class ReverbFx : Inherits Proc
        Private P As New BASSMain.BASS_DX8_REVERB With {.fReverbTime = 1000, .fHighFreqRTRatio = 0.001F}
        Private Shared ReadOnly Lens() As Integer = {1116, 1188, 1277, 1356, 556, 441}
        Private ReadOnly Lines(11)() As Single, Idx(11) As Integer, Lp(11) As Double
        Public Sub New()
            For k = 0 To 11 : Lines(k) = New Single(Lens(k Mod 6) + If(k >= 6, 23, 0) - 1) {} : Next
        End Sub
        Public Overrides Sub SetParams(ptr As IntPtr)
            P = Marshal.PtrToStructure(Of BASSMain.BASS_DX8_REVERB)(ptr)
        End Sub
        Public Overrides Sub Run(c As Chan, buf() As Short, ptr As IntPtr, frames As Integer)
            Dim gIn = Math.Pow(10, P.fInGain / 20), gMix = Math.Pow(10, P.fReverbMix / 20)
            Dim t = Math.Max(P.fReverbTime, 1) / 1000, damp = 0.5 * (1 - Math.Min(Math.Max(P.fHighFreqRTRatio, 0.001), 0.999))
            Dim g = Lines.Select(Function(l) Math.Pow(10, -3 * l.Length / (t * Hz))).ToArray()
            For i = 0 To frames * 2 - 1
                Dim s = (i And 1) * 6, x = buf(i) * gIn, wet = 0.0
                For k = s To s + 3                                          ' combs
                    Dim y = Lines(k)(Idx(k))
                    Lp(k) = y + (Lp(k) - y) * damp
                    Lines(k)(Idx(k)) = CSng(x * (1 - g(k)) + Lp(k) * g(k)) : Idx(k) = (Idx(k) + 1) Mod Lines(k).Length
                    wet += y / 4
                Next
                For k = s + 4 To s + 5                                      ' all-passes
                    Dim b = Lines(k)(Idx(k))
                    Lines(k)(Idx(k)) = CSng(wet + b * 0.5) : Idx(k) = (Idx(k) + 1) Mod Lines(k).Length
                    wet = b - wet * 0.5
                Next
                buf(i) = Clip(x + wet * gMix)
            Next
        End Sub
    End Class

    ' A RIFF WAV file of 16-bit PCM, kept valid after every write.
    Friend Class WavWriter
        Private ReadOnly Fs As FileStream
        Private Bytes As Long
        Public Sub New(path As String, freq As Integer, nch As Integer)
            Fs = New FileStream(path, FileMode.Create, FileAccess.Write, FileShare.ReadWrite)
            Dim w As New BinaryWriter(Fs)
            w.Write("RIFF".ToCharArray()) : w.Write(36) : w.Write("WAVEfmt ".ToCharArray()) : w.Write(16)
            w.Write(1S) : w.Write(CShort(nch)) : w.Write(freq) : w.Write(freq * nch * 2) : w.Write(CShort(nch * 2)) : w.Write(16S)
            w.Write("data".ToCharArray()) : w.Write(0) : w.Flush()
        End Sub
        Public Sub Write(b() As Byte)
            Fs.Seek(0, SeekOrigin.End) : Fs.Write(b, 0, b.Length) : Bytes += b.Length
            Fs.Position = 4 : Fs.Write(BitConverter.GetBytes(CInt(36 + Bytes)), 0, 4)
            Fs.Position = 40 : Fs.Write(BitConverter.GetBytes(CInt(Bytes)), 0, 4) : Fs.Flush()
        End Sub
        Public Sub Close()
            Fs.Close()
        End Sub
    End Class

    ' Decodes WAV (RIFF, whatever the extension) and MP3 (NLayer) files.
    Friend Module Decoder
        Private ReadOnly Cache As New Dictionary(Of String, Tuple(Of Date, Short()))   ' the last few files

        ' The file as 16-bit stereo at 44100 Hz; Nothing, with the error code set, when it can't be read.
        Function Load(path As String) As Short()
            If String.IsNullOrEmpty(path) OrElse Not File.Exists(path) Then Fail(ERR_FILEOPEN) : Return Nothing
            Dim key = IO.Path.GetFullPath(path), stamp = File.GetLastWriteTimeUtc(path), hit As Tuple(Of Date, Short()) = Nothing
            SyncLock Cache
                If Cache.TryGetValue(key, hit) AndAlso hit.Item1 = stamp Then Return hit.Item2
            End SyncLock
            Dim freq, nch As Integer, raw = LoadRaw(path, freq, nch)
            If raw Is Nothing Then Fail(ERR_FILEFORM) : Return Nothing
            Dim data = Convert(raw, freq, nch, Hz, 2)
            SyncLock Cache
                If Cache.Count >= 8 Then Cache.Clear()
                Cache(key) = Tuple.Create(stamp, data)
            End SyncLock
            Return data
        End Function

        ' Interleaved samples scaled to ±1 at the file's own rate and channel count.
        Function LoadRaw(path As String, ByRef freq As Integer, ByRef nch As Integer) As Single()
            Try
                Dim b = File.ReadAllBytes(path)
                If b.Length >= 12 AndAlso Text.Encoding.ASCII.GetString(b, 0, 4) = "RIFF" Then Return ParseWav(b, freq, nch)
                Using mf As New NLayer.MpegFile(path)
                    freq = mf.SampleRate : nch = mf.Channels
                    Dim all As New List(Of Single), chunk(16383) As Single, n As Integer
                    Do
                        n = mf.ReadSamples(chunk, 0, chunk.Length) : all.AddRange(chunk.Take(n))
                    Loop While n > 0
                    Return If(all.Count > 0 AndAlso freq > 0, all.ToArray(), Nothing)
                End Using
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ' PCM of 8, 16, 24 or 32 bits, or 32-bit float.
        Private Function ParseWav(b() As Byte, ByRef freq As Integer, ByRef nch As Integer) As Single()
            Dim p = 12, fmt = 0, bits = 0
            While p + 8 <= b.Length
                Dim id = Text.Encoding.ASCII.GetString(b, p, 4), size = BitConverter.ToInt32(b, p + 4), q0 = p + 8
                If id = "fmt " Then
                    fmt = BitConverter.ToUInt16(b, q0) : nch = BitConverter.ToInt16(b, q0 + 2)
                    freq = BitConverter.ToInt32(b, q0 + 4) : bits = BitConverter.ToInt16(b, q0 + 14)
                    If fmt = &HFFFE Then fmt = BitConverter.ToUInt16(b, q0 + 24)   ' WAVE_FORMAT_EXTENSIBLE
                ElseIf id = "data" AndAlso bits > 0 AndAlso nch > 0 Then
                    ' A size that is unset or runs past the end (a file still being written) means "to the end".
                    Dim len = If(size <= 0 OrElse q0 + size > b.Length, b.Length - q0, size), bps = bits \ 8
                    Dim s((len \ (bps * nch)) * nch - 1) As Single
                    For i = 0 To s.Length - 1
                        Dim q = q0 + i * bps
                        Select Case bits
                            Case 8 : s(i) = (b(q) - 128) / 128.0F
                            Case 16 : s(i) = BitConverter.ToInt16(b, q) / 32768.0F
                            Case 24 : s(i) = ((CInt(b(q)) << 8 Or CInt(b(q + 1)) << 16 Or CInt(b(q + 2)) << 24) >> 8) / 8388608.0F
                            Case Else : s(i) = If(fmt = 3, BitConverter.ToSingle(b, q), CSng(BitConverter.ToInt32(b, q) / 2147483648.0))
                        End Select
                    Next
                    Return s
                End If
                If size < 0 Then Exit While
                p = q0 + size + (size And 1)
            End While
            Return Nothing
        End Function

        ' Linear resampling to 16-bit samples; mono in feeds both sides, mono out takes the left.
        Function Convert(src() As Single, inRate As Integer, inCh As Integer, outRate As Integer, outCh As Integer) As Short()
            Dim frames = src.Length \ inCh, outFrames = CInt(Math.Floor(frames * CDbl(outRate) / inRate))
            Dim o(outFrames * outCh - 1) As Short
            For f = 0 To outFrames - 1
                Dim x = f * CDbl(inRate) / outRate, i = CInt(Math.Floor(x)), fr = x - i, j = Math.Min(i + 1, frames - 1)
                For c = 0 To outCh - 1
                    Dim k = Math.Min(c, inCh - 1), a = src(i * inCh + k), b = src(j * inCh + k)
                    o(f * outCh + c) = Clip((a + (b - a) * fr) * 32768.0)
                Next
            Next
            Return o
        End Function
    End Module

    ' The stand-in devices. Output: device 0 "No sound" and device 1 "Stand-in output"; a thread
    ' pulls every played channel in real time, in 50 ms blocks (one block ahead), and, when
    ' BASS_STUB_OUTPUT_WAV is set, writes their sum to that WAV file. Input: device 0 "Stand-in input".
    Friend Module Dev
        Public Const Block As Integer = 2205
        Public ReadOnly Inited(1) As Boolean
        Public Current As Integer = -1, Started As Boolean = True, RecInited As Boolean
        Private Th As Thread, Out As WavWriter, OutTried As Boolean
        Private ReadOnly Names As IntPtr() = {"No sound", "Stand-in output", "Stand-in input"}.Select(Function(s) Marshal.StringToHGlobalAnsi(s)).ToArray()

        ' Fills a BASS_DEVICEINFO of output (input False) or input device d.
        Function Info(input As Boolean, d As Integer, ByRef di As BASSMain.BASS_DEVICEINFO) As Integer
            If If(input, d <> 0, d < 0 OrElse d > 1) Then Return Fail(BASSMain.BASS_ERROR_DEVICE)
            di.name = Names(If(input, 2, d))
            di.flags = 1 Or If(input OrElse d = 1, 2, 0) Or If(If(input, RecInited, Inited(d)), 4, 0)   ' ENABLED, DEFAULT, INIT
            Return Ok()
        End Function

        Sub EnsureThread()
            If Th IsNot Nothing Then Return
            Th = New Thread(AddressOf Run) With {.IsBackground = True, .Name = "BASS stand-in device"}
            Th.Start()
        End Sub

        Private Sub Run()
            Dim sw = Stopwatch.StartNew(), done As Long = 0
            Do
                Thread.Sleep(5)
                SyncLock Lk
                    Try
                        Dim due = CLng(sw.Elapsed.TotalSeconds * Hz) + Block
                        Dim live = Chans.Values.Where(Function(c) c.Playing).ToArray()
                        ' Idle, or more than half a second behind (an underrun): time goes on without data.
                        If live.Length = 0 OrElse Not Started OrElse due - done > Hz \ 2 Then done = due - Block
                        While done < due AndAlso live.Length > 0 AndAlso Started
                            PlayBlock(live) : done += Block
                        End While
                    Catch ex As Exception
                        Console.Error.WriteLine("BASS stand-in device: " & ex.ToString())
                    End Try
                End SyncLock
            Loop
        End Sub

        ' Renders a channel's queue ahead until it holds the frames asked for (or it has no more).
        Sub RenderAhead(c As Chan, frames As Integer)
            Dim tmp(Block * 2 - 1) As Short
            While c.Queue.Count < frames * 2
                Dim n = c.Read(tmp, Block)
                c.Queue.Add(tmp, n * 2)
                If n < Block Then Exit While
            End While
        End Sub

        Private Sub PlayBlock(live As Chan())
            Dim acc(Block * 2 - 1) As Double, tmp(Block * 2 - 1) As Short
            For Each c In live
                RenderAhead(c, Block)
                Dim got = c.Queue.Take(tmp, 0, Block * 2), v = c.Volume
                If got = 0 AndAlso c.Ended() Then c.Playing = False
                For i = 0 To got - 1 : acc(i) += tmp(i) * v : Next
            Next
            If Not OutTried Then
                OutTried = True
                Dim path = Environment.GetEnvironmentVariable("BASS_STUB_OUTPUT_WAV")
                If Not String.IsNullOrEmpty(path) Then Out = New WavWriter(path, Hz, 2)
            End If
            If Out Is Nothing Then Return
            Dim b(Block * 4 - 1) As Byte
            Buffer.BlockCopy(acc.Select(Function(x) Clip(x)).ToArray(), 0, b, 0, b.Length) : Out.Write(b)
        End Sub
    End Module
End Namespace
