' Stand-in for the sound card mixer functions of winmm.dll that pbMicX calls. This machine has no
' mixer driver: every call fails as winmm does without one, so pbMicX reports
' DeviceDriverNotPresent and leaves the microphone controls alone.
Friend Module winmm
    Private Const MMSYSERR_BADDEVICEID As Integer = 2
    Private Const MMSYSERR_INVALHANDLE As Integer = 5
    Private Const MMSYSERR_NODRIVER As Integer = 6

    Public Function mixerOpen(ByRef phmx As Integer, ByVal uMxId As Integer, ByVal dwCallback As Integer, ByVal dwInstance As Integer, ByVal fdwOpen As Integer) As Integer
        phmx = 0
        Return MMSYSERR_NODRIVER
    End Function

    Public Function mixerClose(ByVal hmx As Integer) As Integer
        Return MMSYSERR_INVALHANDLE
    End Function

    Public Function mixerGetDevCaps(ByVal uMxId As Integer, ByRef pmxcaps As pbMicX.MIXERCAPS, ByVal cbmxcaps As Integer) As Integer
        Return MMSYSERR_BADDEVICEID
    End Function

    Public Function mixerGetLineInfo(ByVal hmxobj As Integer, ByRef pmxl As pbMicX.MIXERLINE, ByVal fdwInfo As Integer) As Integer
        Return MMSYSERR_INVALHANDLE
    End Function

    Public Function mixerGetLineControls(ByVal hmxobj As Integer, ByRef pmxlc As pbMicX.MIXERLINECONTROLS, ByVal fdwControls As Integer) As Integer
        Return MMSYSERR_INVALHANDLE
    End Function

    Public Function mixerGetControlDetails(ByVal hmxobj As Integer, ByRef pMxcd As pbMicX.MIXERCONTROLDETAILS, ByVal fdwDetails As Integer) As Integer
        Return MMSYSERR_INVALHANDLE
    End Function

    Public Function mixerSetControlDetails(ByVal hmxobj As Integer, ByRef pMxcd As pbMicX.MIXERCONTROLDETAILS, ByVal fdwDetails As Integer) As Integer
        Return MMSYSERR_INVALHANDLE
    End Function
End Module
