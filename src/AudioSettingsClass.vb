' Keeps playback and recording device names and a frequency, and maps each name to a BASS device
' index by enumerating devices, yielding -1 when no name matches.
Option Compare Text
Option Strict Off

Public Class AudioSettingsClass
Public DeviceName As String
Public DeviceFreq As Integer
Public RecDeviceName As String

Public Function RecDeviceN() As Integer
Dim i As Integer
Dim result As Integer
Dim di As BASSMain.BASS_DEVICEINFO


result = -1
i = 0
Do While (BASSMain.BASS_RecordGetDeviceInfo(i, di) <> 0)
    ' Matching ignores case, and a later device with the same name overwrites an earlier index.
    If LCase(Runtime.InteropServices.Marshal.PtrToStringAnsi(di.name)) = LCase(RecDeviceName) Then result = i

    i = i + 1
Loop

RecDeviceN = result
End Function

Public Function DeviceN() As Integer
Dim i As Integer
Dim result As Integer
Dim di As BASSMain.BASS_DEVICEINFO

result = -1
' Playback scanning starts at index 1, while recording scanning starts at 0.
i = 1
Do While (BASSMain.BASS_GetDeviceInfo(i, di))
    If LCase(Runtime.InteropServices.Marshal.PtrToStringAnsi(di.name)) = LCase(DeviceName) Then result = i

    i = i + 1
Loop

DeviceN = result
End Function

Public Sub New()
DeviceName = ""
DeviceFreq = 44100
RecDeviceName = ""
End Sub
End Class
