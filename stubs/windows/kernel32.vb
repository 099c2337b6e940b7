' Stand-in for the global memory functions of kernel32.dll that pbMicX calls around its mixer
' requests. The program keeps these addresses in 32-bit Integers, which can't hold an address of
' this 64-bit process, so the blocks are kept here by handle: GlobalLock answers with the handle
' itself, as Windows does for fixed memory, and only the mixer stand-in receives it, which never
' reads or writes it.
Friend Module kernel32
    Private Blocks As New Dictionary(Of Integer, Byte())
    Private NextHandle As Integer = 1

    Public Function GlobalAlloc(ByVal wFlags As Integer, ByVal dwBytes As Integer) As Integer
        SyncLock Blocks
            GlobalAlloc = NextHandle
            Blocks.Add(NextHandle, New Byte(dwBytes - 1) {})
            NextHandle += 1
        End SyncLock
    End Function

    Public Function GlobalLock(ByVal hMem As Integer) As Integer
        SyncLock Blocks
            If Blocks.ContainsKey(hMem) Then Return hMem
        End SyncLock
        Return 0
    End Function

    ''' <summary>
    ''' 0 when the block was freed; the handle itself when it is unknown, as Windows answers.
    ''' </summary>
    Public Function GlobalFree(ByVal hMem As Integer) As Integer
        SyncLock Blocks
            If Blocks.Remove(hMem) Then Return 0
        End SyncLock
        Return hMem
    End Function
End Module
