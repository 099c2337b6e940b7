' Stand-in for the AIStreamEngine stem-separation library, which can't be had here. The separation
' model is a plain stand-in; the data flow does real work:
'   BassFileStream (a file decoded through the BASS stand-in)
'   -> TensorFlowModelStream (stereo split into four stereo stems: 0 voice, 1 drums, 2 bass, 3 other)
'   -> DownMix (each stem at its level and balance, summed to stereo)
'   -> StemSeparationStream_v1 (a decoding BASS channel whose data is pulled from the DownMix).
' The seam with the BASS stand-in: StemSeparationStream_v1 makes a BASS user stream with
' BASS_StreamCreate(44100, 2, flags, pointer to a STREAMPROC, 0). BASS calls the proc with
' (handle, buffer, length, user) for 16-bit stereo data (the float flag is not honoured), and lets
' BASS_ChannelSetPosition set that stream's position; the proc reads the position back with
' BASS_ChannelGetPosition and, when it has moved, seeks the chain there. A count Or &H80000000
' (BASS_STREAMPROC_END) ends the stream. Samples inside the chain are Single at 16-bit scale.

Namespace AIStreamEngine
    ' A plain empty form.
    Public Class Form1
        Inherits System.Windows.Forms.Form
        Public Sub New()
            Text = "AIStreamEngine"
        End Sub
    End Class
End Namespace

Namespace AIStreamEngine.ML
    ' The separation model: a plain stand-in that always loads.
    Public Class OpenVINOModelWrapper
        Public errorMessage As String = ""
    End Class
End Namespace

Namespace AIStreamEngine.DataFlow
    Public Class StreamFormat
        Public Channels As Integer = 2
    End Class

    Public Class StreamPosition
        Public SamplePos As Long        ' in sample frames
    End Class

    ' A link of the chain: gives interleaved frames pulled from its parent.
    Public MustInherit Class AudioStream
        Protected Parent As AudioStream
        Public Sub SetParentStream(parent As AudioStream)
            Me.Parent = parent
        End Sub
        Public Overridable ReadOnly Property OutputFormat As StreamFormat
            Get
                Return New StreamFormat
            End Get
        End Property
        Public Overridable Function GetStreamLength() As StreamPosition
            Return Parent.GetStreamLength()
        End Function
        Friend MustOverride Function Read(buf() As Single, frames As Integer) As Integer
        Friend Overridable Sub Seek(frame As Long)
            Parent.Seek(frame)
        End Sub
    End Class

    ' The stem splitter: 8 channels out, four stereo stems (0 voice, 1 drums, 2 bass, 3 other), by a
    ' crude split whose parts add back up to the input. Short-time spectra (2048 frames, sqrt-Hann
    ' windows, hop 1024, so the overlap-add rebuilds the input exactly) are split per bin by masks
    ' that sum to 1: bass = below 120..200 Hz; voice = the centre (L and R alike) of 150..5000 Hz;
    ' drums = what is left above 4..6 kHz, and bins whose level jumps (onsets); other = the rest.
    ' With Bypass on, the mask is all voice: stem 0 is the input untouched (DownMix then mixes at
    ' unity). Its output runs in step with its input (the analysis delay is read ahead).
    Public Class TensorFlowModelStream
        Inherits AudioStream
        Private Const N = 2048, H = 1024
        Private Shared ReadOnly Wnd() As Single = Enumerable.Range(0, N).Select(Function(i) CSng(Math.Sqrt(0.5 - 0.5 * Math.Cos(2 * Math.PI * i / N)))).ToArray()
        Public Bypass As Boolean                                        ' read at each hop
        Friend LastBypassed As Boolean
        Private InL(N - 1), InR(N - 1), PrevMag(N \ 2), Out(-1) As Single, Acc(N * 8 - 1) As Double
        Private OutLen, Discard As Integer, InReal, OutDone As Long, InEnded As Boolean

        Public Sub New()
            Reset()
        End Sub
        Public Overrides ReadOnly Property OutputFormat As StreamFormat
            Get
                Return New StreamFormat With {.Channels = 8}
            End Get
        End Property
        Public Function Init(model As ML.OpenVINOModelWrapper, flag As Boolean) As Boolean
            Return model IsNot Nothing
        End Function
        Private Sub Reset()
            Array.Clear(InL, 0, N) : Array.Clear(InR, 0, N) : Array.Clear(Acc, 0, Acc.Length) : Array.Clear(PrevMag, 0, PrevMag.Length)
            OutLen = 0 : Discard = H : InReal = 0 : OutDone = 0 : InEnded = False
        End Sub
        Friend Overrides Sub Seek(frame As Long)
            Reset() : Parent.Seek(frame)
        End Sub

        Friend Overrides Function Read(buf() As Single, frames As Integer) As Integer
            While OutLen < frames AndAlso (Not InEnded OrElse OutDone + OutLen < InReal)
                Hop()
            End While
            Dim n = Math.Min(frames, OutLen)
            If InEnded Then n = CInt(Math.Max(0, Math.Min(n, InReal - OutDone)))
            Array.Copy(Out, buf, n * 8) : Array.Copy(Out, n * 8, Out, 0, (OutLen - n) * 8)
            OutLen -= n : OutDone += n : LastBypassed = Bypass
            Return n
        End Function

        ' Reads H frames, analyses the last N, adds the four stems' spectra back into Acc and hands
        ' out the H frames that are then complete.
        Private Sub Hop()
            Dim inp(H * 2 - 1) As Single, got = Parent.Read(inp, H)
            If got < H Then InEnded = True
            InReal += got
            Array.Copy(InL, H, InL, 0, H) : Array.Copy(InR, H, InR, 0, H)
            For i = 0 To H - 1 : InL(H + i) = inp(i * 2) : InR(H + i) = inp(i * 2 + 1) : Next
            Dim zr(N - 1), zi(N - 1) As Double                                  ' L + iR in one transform
            For i = 0 To N - 1 : zr(i) = InL(i) * Wnd(i) : zi(i) = InR(i) * Wnd(i) : Next
            FFT(zr, zi, False)
            Dim m(3, N \ 2) As Double, by = Bypass
            For k = 0 To N \ 2
                Dim j = (N - k) Mod N, f = k * 44100.0 / N
                Dim lr = (zr(k) + zr(j)) / 2, li = (zi(k) - zi(j)) / 2, rr = (zi(k) + zi(j)) / 2, ri = (zr(j) - zr(k)) / 2
                Dim mL = Math.Sqrt(lr * lr + li * li), mR = Math.Sqrt(rr * rr + ri * ri)
                Dim centre = 1 - Math.Sqrt((lr - rr) ^ 2 + (li - ri) ^ 2) / (mL + mR + 0.000001)
                Dim bass = Clamp((200 - f) / 80), v = (1 - bass) * Clamp((f - 150) / 150) * Clamp((5000 - f) / 1500) * centre * centre
                Dim onset = If(mL + mR > 3 * PrevMag(k) + 1, 1.0, 0.0), d = (1 - bass - v) * Math.Max(Clamp((f - 4000) / 2000), onset)
                PrevMag(k) = CSng(mL + mR)
                If by Then bass = 0 : v = 1 : d = 0
                m(0, k) = v : m(1, k) = d : m(2, k) = bass : m(3, k) = 1 - bass - v - d
            Next
            For s = 0 To 3
                Dim yr(N - 1), yi(N - 1) As Double
                For k = 0 To N - 1
                    Dim g = m(s, Math.Min(k, N - k)) : yr(k) = zr(k) * g : yi(k) = zi(k) * g
                Next
                FFT(yr, yi, True)
                For i = 0 To N - 1 : Acc(i * 8 + s * 2) += yr(i) * Wnd(i) / N : Acc(i * 8 + s * 2 + 1) += yi(i) * Wnd(i) / N : Next
            Next
            If Discard > 0 Then
                Discard -= H                                                  ' the analysis delay
            Else
                If (OutLen + H) * 8 > Out.Length Then Array.Resize(Out, (OutLen + H) * 16)
                For i = 0 To H * 8 - 1 : Out(OutLen * 8 + i) = CSng(Acc(i)) : Next
                OutLen += H
            End If
            Array.Copy(Acc, H * 8, Acc, 0, H * 8) : Array.Clear(Acc, H * 8, H * 8)
        End Sub

        ' In-place radix-2 FFT; the inverse is not scaled.
        Private Shared ReadOnly CosT() As Double = Enumerable.Range(0, N \ 2).Select(Function(k) Math.Cos(2 * Math.PI * k / N)).ToArray()
        Private Shared ReadOnly SinT() As Double = Enumerable.Range(0, N \ 2).Select(Function(k) Math.Sin(2 * Math.PI * k / N)).ToArray()
        Private Shared Sub FFT(re() As Double, im() As Double, inverse As Boolean)
            Dim j = 0
            For i = 1 To N - 1
                Dim bit = N >> 1
                While (j And bit) <> 0
                    j = j Xor bit : bit >>= 1
                End While
                j = j Or bit
                If i < j Then
                    Dim t = re(i) : re(i) = re(j) : re(j) = t : t = im(i) : im(i) = im(j) : im(j) = t
                End If
            Next
            Dim len = 2
            While len <= N
                Dim half = len \ 2, st = N \ len
                For i = 0 To N - 1 Step len
                    For k = 0 To half - 1
                        Dim wr = CosT(k * st), wi = If(inverse, SinT(k * st), -SinT(k * st)), a = i + k, b = a + half
                        Dim xr = re(b) * wr - im(b) * wi, xi = re(b) * wi + im(b) * wr
                        re(b) = re(a) - xr : im(b) = im(a) - xi : re(a) += xr : im(a) += xi
                    Next
                Next
                len *= 2
            End While
        End Sub
        Private Shared Function Clamp(x As Double) As Double
            Return Math.Min(1, Math.Max(0, x))
        End Function
    End Class

    ' Mixes stereo pairs (stems) down to stereo, each at its level (0..1) and balance (-1 left ..
    ' 1 right, 0 unchanged: the other side is turned down). Changes take effect on the next block.
    Public Class DownMix
        Inherits AudioStream
        ' Replaced whole on a change, so a block being mixed sees one consistent set (thread-safe).
        Private _lvl() As Double = {1, 1, 1, 1}, _bal() As Double = {0, 0, 0, 0}
        Public Property InputChannels As Integer = 8                    ' stems = InputChannels / 2, up to 4
        Public Property ChannelLevel(stem As Integer) As Double
            Get
                Return _lvl(stem)
            End Get
            Set(value As Double)
                Dim a = CType(_lvl.Clone(), Double()) : a(stem) = value : _lvl = a
            End Set
        End Property
        ' Read whole (a copy), changed and written back.
        Public Property ChannelBalance As Double()
            Get
                Return CType(_bal.Clone(), Double())
            End Get
            Set(value As Double())
                _bal = CType(value.Clone(), Double())
            End Set
        End Property
        Friend Overrides Function Read(buf() As Single, frames As Integer) As Integer
            Dim nch = InputChannels, lvl = _lvl, bal = _bal, inp(frames * nch - 1) As Single, n = Parent.Read(inp, frames)
            Dim tf = TryCast(Parent, TensorFlowModelStream), unity = tf IsNot Nothing AndAlso tf.LastBypassed
            For i = 0 To n - 1
                Dim l = 0.0, r = 0.0
                For s = 0 To Math.Min(nch \ 2, 4) - 1
                    Dim g = If(unity, 1, lvl(s)), b = If(unity, 0, bal(s))
                    l += inp(i * nch + s * 2) * g * If(b > 0, 1 - b, 1) : r += inp(i * nch + s * 2 + 1) * g * If(b < 0, 1 + b, 1)
                Next
                buf(i * 2) = CSng(l) : buf(i * 2 + 1) = CSng(r)
            Next
            Return n
        End Function
    End Class
End Namespace

Namespace AIStreamEngine.DataFlow.Media
    ' A file decoded through the BASS stand-in (a decoding file stream), stereo.
    Public Class BassFileStream
        Inherits AudioStream
        Private ReadOnly Handle As Integer
        Public Sub New(path As String)
            Handle = BASSMain.BASS_StreamCreateFileEX(0, path, 0, 0, BASSMain.BASS_STREAM_DECODE)
        End Sub
        Public Overrides Function GetStreamLength() As StreamPosition
            Return New StreamPosition With {.SamplePos = Math.Max(0, BASSMain.BASS_ChannelGetLength(Handle, 0)) \ 4}
        End Function
        Friend Overrides Sub Seek(frame As Long)
            BASSMain.BASS_ChannelSetPosition(Handle, frame * 4, 0)
        End Sub
        Friend Overrides Function Read(buf() As Single, frames As Integer) As Integer
            Dim s(frames * 2 - 1) As Short, pin = GCHandle.Alloc(s, GCHandleType.Pinned), got As Integer
            Try
                got = BASSMain.BASS_ChannelGetData(Handle, pin.AddrOfPinnedObject(), frames * 4)
            Finally
                pin.Free()
            End Try
            For i = 0 To got \ 2 - 1 : buf(i) = s(i) : Next
            Return Math.Max(0, got \ 4)
        End Function
    End Class
End Namespace

Namespace AIStreamEngine.BassExtensions
    ' A decoding BASS channel (streamHandle) of length frames pulled from parent (see the seam above).
    Public Class StemSeparationStream_v1
        Private Delegate Function StreamProc(handle As Integer, buffer As IntPtr, length As Integer, user As IntPtr) As Integer
        Public ReadOnly streamHandle As Integer
        Private ReadOnly _src As DataFlow.AudioStream, _len As Long, _proc As StreamProc
        Private _pos As Long

        Public Sub New(parent As DataFlow.AudioStream, flags As Integer, length As Integer)
            _src = parent : _len = length : _proc = AddressOf Fill
            streamHandle = BASSMain.BASS_StreamCreate(44100, 2, flags, Marshal.GetFunctionPointerForDelegate(_proc), IntPtr.Zero)
        End Sub

        Private Function Fill(handle As Integer, buffer As IntPtr, length As Integer, user As IntPtr) As Integer
            Dim at = BASSMain.BASS_ChannelGetPosition(handle, 0) \ 4
            If at <> _pos Then _src.Seek(at) : _pos = at
            Dim frames = CInt(Math.Max(0, Math.Min(length \ 4, _len - _pos)))
            Dim f(frames * 2 - 1) As Single, n = _src.Read(f, frames), s(n * 2 - 1) As Short
            For i = 0 To n * 2 - 1 : s(i) = CShort(Math.Min(Math.Max(f(i), -32768), 32767)) : Next
            If n > 0 Then Marshal.Copy(s, 0, buffer, n * 2)
            _pos += n
            Return n * 4 Or If(_pos >= _len OrElse n < frames, &H80000000, 0)
        End Function
    End Class
End Namespace
