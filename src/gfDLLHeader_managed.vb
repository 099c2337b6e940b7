' Supplies five audio callbacks that unmanaged code calls through the pointers handed out by the
' *_memaddress properties. Each callback takes a buffer of interleaved 16-bit stereo samples, its
' length in bytes, and an Integer setting in the last argument. The gain, balance, vocal-removal
' and mono callbacks copy the buffer into a Short array, rewrite it with clamping and copy it back
' in place. The level callback only reads the buffer and writes peak-based levels into the shared
' LevelList table, which GetRMSLevel reads by stream handle.
Imports System.Runtime.InteropServices

Module gfDLLHeader_managed
    ''' <summary>
    ''' The last parameter carries each callback's own setting, such as gain, balance or source
    ''' channel. Because the length is in bytes, every callback halves it to get the sample count.
    ''' </summary>
    Public Delegate Sub DSPProc(ByVal handle As Integer, ByVal channel As Integer, _
    ByVal buffer As IntPtr, ByVal length As Integer, ByVal user As Integer)

    Public ReadOnly Property GetLevelDSP_memaddress() As IntPtr
        Get
            Return GetFunctionPointerForDelegate(GetLevelDSP_Delegate) 'Return the pointer to our function to the caller (managed code)
        End Get
    End Property
    Public ReadOnly Property BalanceDSP_memaddress() As IntPtr
        Get
            Return GetFunctionPointerForDelegate(BalanceDSP_Delegate) 'Return the pointer to our function to the caller (managed code)
        End Get
    End Property
    Public ReadOnly Property GainDSP_memaddress() As IntPtr
        Get
            Return GetFunctionPointerForDelegate(GainDSP_Delegate) 'Return the pointer to our function to the caller (managed code)
        End Get
    End Property
    Public ReadOnly Property RemoveVocalsDSP_memaddress() As IntPtr
        Get
            Return GetFunctionPointerForDelegate(RemoveVocalsDSP_Delegate) 'Return the pointer to our function to the caller (managed code)
        End Get
    End Property
    Public ReadOnly Property MakeMonoDSP_memaddress() As IntPtr
        Get
            Return GetFunctionPointerForDelegate(MakeMonoDSP_Delegate) 'Return the pointer to our function to the caller (managed code)
        End Get
    End Property
    Public Function GetFunctionPointerForDelegate(ByVal dspProc As DSPProc) As IntPtr
        Return Marshal.GetFunctionPointerForDelegate(Of DSPProc)(dspProc) '.NET Framework Class Library
    End Function

    Private GetLevelDSP_Delegate As DSPProc = New DSPProc(AddressOf GetLevelDSP) 'This will prevent the garbage collector from collecting the delegate
    ''' <summary>
    ''' Sequential layout keeps the fields in declaration order. lTimeUsedMS holds the tick of the
    ''' slot's last update and decides which slot is reused when the table is full.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure Levels_Struct
        Public streamHandle As Integer
        Public levelLeft As Integer
        Public levelRight As Integer
        Public lTimeUsedMS As UInt32
    End Structure
    ''' <summary>
    ''' Finds or claims the channel's slot, then splits the buffer into 441-frame blocks and takes
    ''' each block's highest positive sample per side. It stores the square root of the mean of
    ''' those squared peaks. Example: left peaks of 3000 and 4000 give sqrt((9000000 + 16000000) /
    ''' 2), about 3535.5, which is stored as 3536.
    ''' </summary>
    Public Sub GetLevelDSP(ByVal handle As Integer, ByVal channel As Integer, _
    ByVal buffer As IntPtr, ByVal length As Integer, ByVal user As Integer)
        Dim i As Integer
        Dim iok As Integer = GetLevelListI(channel)
        ' A new channel takes the next free slot. Once all 200 slots are used, it takes over the
        ' slot with the smallest last-update tick.
        If iok = -1 Then
            If LevelList_MaxI >= LevelListTotalI Then
                Dim lTimeUsedMMin As UInt32 = &HFFFFFFFFUI
                For i = 0 To LevelList_MaxI - 1
                    If LevelList(i).lTimeUsedMS < lTimeUsedMMin Then
                        lTimeUsedMMin = LevelList(i).lTimeUsedMS
                        iok = i
                    End If
                Next
            Else
                iok = LevelList_MaxI
                LevelList_MaxI += 1
            End If
            LevelList(iok).streamHandle = channel
        End If
        ' Samples alternate left and right, so even indexes are left and odd ones are right.
        ' Samples past the last full block are copied but left out of the level.
        Dim sample(length \ 2 - 1) As Short
        Marshal.Copy(buffer, sample, 0, length \ 2)
        Dim lVoltageSumLeft As Long = 0
        Dim lVoltageSumRight As Long = 0
        ' 1764 bytes is 441 stereo frames of 16-bit samples, so 28224 bytes give 28224 \ 1764 = 16
        ' blocks.
        Dim NumberOfBlocks As Integer = length \ 1764 '10ms blocks
        Dim lBlockSamples As Integer = 441 '10ms block samples
        For i = 0 To NumberOfBlocks - 1
            Dim lMaxLeft As Integer = 0
            Dim lMaxRight As Integer = 0
            For k As Integer = i * lBlockSamples To (i + 1) * lBlockSamples - 1
                If sample(k * 2) > lMaxLeft Then lMaxLeft = sample(k * 2)
                If sample(k * 2 + 1) > lMaxRight Then lMaxRight = sample(k * 2 + 1)
            Next k
            ' A squared peak is at most 32767 squared, which still fits in Integer before it is
            ' added to the Long sums.
            lVoltageSumLeft += (lMaxLeft * lMaxLeft)
            lVoltageSumRight += (lMaxRight * lMaxRight)
        Next i
        ' A buffer shorter than one block leaves both sums at zero. This guard avoids dividing by
        ' zero, so the level becomes 0.
        If NumberOfBlocks = 0 Then NumberOfBlocks = 1
        LevelList(iok).levelLeft = Math.Sqrt(lVoltageSumLeft / NumberOfBlocks)
        LevelList(iok).levelRight = Math.Sqrt(lVoltageSumRight / NumberOfBlocks)
        LevelList(iok).lTimeUsedMS = GetTickCount()
    End Sub

    Public Function GetLevelListI(ByVal streamHandle As Integer) As Integer
        For i As Integer = 0 To LevelList_MaxI - 1
            If LevelList(i).streamHandle = streamHandle Then
                GetLevelListI = i
                Exit Function
            End If
        Next
        GetLevelListI = -1
    End Function

    Public LevelList() As Levels_Struct = New Levels_Struct(LevelListTotalI - 1) {}
    Public LevelList_MaxI As Integer = 0
    Public Const LevelListTotalI As Integer = 200
    Public Const levelBlockMs As Integer = 10
    ''' <summary>
    ''' Returns the last levels that GetLevelDSP stored for the stream. An unknown handle gets the
    ''' fixed values 51 and 50 instead.
    ''' </summary>
    Public Sub GetRMSLevel(ByVal streamHandle As Integer, ByRef levelLeft As Integer, ByRef levelRight As Integer)
        Dim iok As Integer = GetLevelListI(streamHandle)
        If iok <> -1 Then
            levelLeft = LevelList(iok).levelLeft
            levelRight = LevelList(iok).levelRight
        Else
            levelLeft = 51
            levelRight = 50
        End If
    End Sub

    Private RemoveVocalsDSP_Delegate As DSPProc = New DSPProc(AddressOf RemoveVocalsDSP)
    ''' <summary>
    ''' Subtracts a scaled copy of the opposite channel from each side, so sound that is equal in
    ''' both channels cancels. user is the scale times 10000, and 0 leaves the buffer untouched.
    ''' Example: user 10000 with left 1000 and right 800 gives left 200 and right -200.
    ''' </summary>
    Public Sub RemoveVocalsDSP(ByVal handle As Integer, ByVal channel As Integer, _
    ByVal buffer As IntPtr, ByVal length As Integer, ByVal user As Integer)
        If user <> 0 Then
            Dim sample(length \ 2 - 1) As Short
            Marshal.Copy(buffer, sample, 0, length \ 2)
            Dim gain As Double = user / 10000
            For i As Integer = 0 To sample.Length - 2 Step 2
                Dim left As Integer = sample(i)
                Dim Right As Integer = sample(i + 1)
                Dim newLeft As Integer = left - CInt(Right * gain)
                Dim newRight As Integer = Right - CInt(left * gain)
                sample(i) = Clamp(newLeft, -32768, 32767)
                sample(i + 1) = Clamp(newRight, -32768, 32767)
            Next
            Marshal.Copy(sample, 0, buffer, length \ 2)
        End If
    End Sub


    Private MakeMonoDSP_Delegate As DSPProc = New DSPProc(AddressOf MakeMonoDSP)
    ''' <summary>
    ''' Copies one side over the other so both sides carry the same signal. Any srcChannel other
    ''' than 0 or 1 leaves the buffer unchanged.
    ''' </summary>
    Public Sub MakeMonoDSP(ByVal handle As Integer, ByVal channel As Integer, _
    ByVal buffer As IntPtr, ByVal length As Integer, ByVal srcChannel As Integer)
        If srcChannel <> 0 And srcChannel <> 1 Then Exit Sub
        Dim sample(length \ 2 - 1) As Short
        Marshal.Copy(buffer, sample, 0, length \ 2)
        ' Not binds tighter than And, so this picks the opposite index: 0 gives -1 And 1 = 1, and
        ' 1 gives -2 And 1 = 0.
        Dim dstChannel As Integer = Not srcChannel And &H1
        For i As Integer = 0 To sample.Length - 2 Step 2
            sample(dstChannel + i) = sample(srcChannel + i)
        Next
        Marshal.Copy(sample, 0, buffer, length \ 2)
    End Sub

    Private GainDSP_Delegate As DSPProc = New DSPProc(AddressOf GainDSP)
    ''' <summary>
    ''' Scales every sample by gain / 10000 and skips the work at exactly 10000, which is unity.
    ''' Example: gain 20000 turns a sample of 20000 into 40000, which Clamp cuts to 32767.
    ''' </summary>
    Public Sub GainDSP(ByVal handle As Integer, ByVal channel As Integer, _
    ByVal buffer As IntPtr, ByVal length As Integer, ByVal gain As Integer)
        If gain <> 10000 Then
            Dim dblGain As Double = gain / 10000
            Dim sample(length \ 2 - 1) As Short
            Marshal.Copy(buffer, sample, 0, length \ 2)
            For i As Integer = 0 To sample.Length - 1
                sample(i) = Clamp(sample(i) * dblGain, -32768, 32767)
            Next
            Marshal.Copy(sample, 0, buffer, length \ 2)
        End If
    End Sub


    Private BalanceDSP_Delegate As DSPProc = New DSPProc(AddressOf BalanceDSP)
    ''' <summary>
    ''' Branches on the sign of intvalue / 100000. A negative value keeps the left output as left
    ''' and blends left into right. A positive value keeps right and blends right into left.
    ''' Example: -50000 leaves left unchanged and makes right 0.5 * left + 0.5 * right.
    ''' </summary>
    Public Sub BalanceDSP(ByVal handle As Integer, ByVal channel As Integer, _
    ByVal buffer As IntPtr, ByVal length As Integer, ByVal intvalue As Integer)
        If intvalue <> 0 Then
            Dim dblGain As Double = intvalue / 100000 'divided 100000 as convenient for integer conversion

            Dim sample(length \ 2 - 1) As Short
            Marshal.Copy(buffer, sample, 0, length \ 2)

            Dim leftToChannelX As Double
            Dim rightToChannelX As Double
            Dim leftToChannelY As Double
            Dim rightToChannelY As Double

            If dblGain < 0 Then
                leftToChannelX = 1
                rightToChannelX = 0
                leftToChannelY = Math.Abs(dblGain)
                rightToChannelY = 1 + dblGain
            Else
                leftToChannelX = 1 - dblGain
                rightToChannelX = dblGain
                leftToChannelY = 0
                rightToChannelY = 1
            End If

            For i As Integer = 0 To sample.Length - 2 Step 2
                ' The Double mix is rounded into Integer here, and Clamp then fits it back into
                ' the Short range.
                Dim x As Integer = sample(i) * leftToChannelX + sample(i + 1) * rightToChannelX
                Dim y As Integer = sample(i) * leftToChannelY + sample(i + 1) * rightToChannelY

                sample(i) = Clamp(x, -32768, 32767)
                sample(i + 1) = Clamp(y, -32768, 32767)
            Next

            Marshal.Copy(sample, 0, buffer, length \ 2)
        End If
    End Sub

    Public Function Clamp(ByVal value As Integer, ByVal min As Integer, ByVal max As Integer) As Integer
        If value < min Then
            Return min
        ElseIf value > max Then
            Return max
        Else
            Return value
        End If
    End Function

    Public Function GetTickCount() As UInt32
        ' Environment.TickCount turns negative once it passes Integer.MaxValue. Masking with a
        ' Long keeps the same bits as an unsigned value, so -1 becomes 4294967295 and CUInt
        ' accepts it.
        Return CUInt(Environment.TickCount And &HFFFFFFFFL)
    End Function

    Public GetLevel_initialized As Boolean = False
End Module
