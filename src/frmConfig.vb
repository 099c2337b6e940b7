' Lets the user edit the audio library's scan folders and pick the output and recording devices
' through the BASS audio library, with a test for each. Load fills the folder list from a
' "|"-separated string and both device lists from BASS. OK writes the choices back, and Cancel
' switches to the stored output device again. The output test plays a sound file on a stream kept
' in OutputTestStream. The input test opens a recording channel in recHandle that RecTestTimer
' polls to compute a level, which PictureBox1 draws as a bar; Util_StopRecTest releases that
' channel before a new test and on closing.
Imports System.Runtime.InteropServices

Public Class frmConfig

    ''' <summary>
    ''' Handle of the output test stream; 0 means it has not been created yet, so closing the form
    ''' only frees it when non-zero.
    ''' </summary>
    Private OutputTestStream As Integer = 0

    ''' <summary>
    ''' Handle of the running input test recording; 0 means no test is active, which
    ''' Util_StopRecTest and the timer both check.
    ''' </summary>
    Private recHandle As Integer = 0
    ''' <summary>
    ''' Meter level in the range the painter scales against 40 as full width.
    ''' </summary>
    Private recCurLevel As Double

    ''' <summary>
    ''' Minimum number of waiting bytes before the timer reads the recording, so small amounts build
    ''' up across ticks.
    ''' </summary>
    Const recTestBufferSize As Integer = 10000

    Private Sub frmConfig_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Call Util_StopRecTest()
        If OutputTestStream <> 0 Then
            BASSMain.BASS_StreamFree(OutputTestStream)
        End If
    End Sub
    Private Sub frmConfig_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Call SetScanDirs(AudioLibrary.GetScanDirsString)

        Dim dInfo As BASSMain.BASS_DEVICEINFO
        Dim wIndex As Integer

        wIndex = 1
        ' Output devices are listed from BASS device 1, so list index i is device i + 1, as OK and
        ' the output test assume.
        Do While BASSMain.BASS_GetDeviceInfo(wIndex, dInfo) <> 0
            ListBox3.Items.Add(Marshal.PtrToStringAnsi(dInfo.name))
            wIndex += 1
        Loop

        ' A stored device name that is not in the list must not stop loading; a failed assignment
        ' leaves no selection, and the check below then falls back.
        On Error Resume Next
        ListBox3.SelectedItem = App.AudioSettings.DeviceName
        On Error GoTo 0

        If ListBox3.SelectedIndex = -1 Then
            wIndex = BASSMain.BASS_GetDevice()
            ' BASS_GetDevice gives the current device number, and subtracting 1 turns it into a
            ' list index; -1 keeps the list unselected.
            ListBox3.SelectedIndex = IIf(wIndex = -1, -1, wIndex - 1)
        End If

        ' Input devices are listed from BASS record device 0, so list index i is device i.
        wIndex = 0
        Do While BASSMain.BASS_RecordGetDeviceInfo(wIndex, dInfo) <> 0
            ListBox2.Items.Add(Marshal.PtrToStringAnsi(dInfo.name))
            wIndex += 1
        Loop
        ' This error handler stays in effect to the end of the Sub, so a missing recording device
        ' name is silently ignored.
        On Error Resume Next
        ListBox2.SelectedItem = App.AudioSettings.RecDeviceName
    End Sub
    Private Sub SetScanDirs(ByVal wPaths As String)
        Dim wArr() As String
        Dim wItem As String

        ' An empty string leaves the current list untouched; empty segments are skipped, which
        ' drops the leading empty part that btn_OK_Click produces.
        If wPaths <> "" Then
            ListBox1.Items.Clear()
            wArr = Split(wPaths, "|")
            For Each wItem In wArr
                If wItem <> "" Then
                    ListBox1.Items.Add(wItem)
                End If
            Next
        End If
    End Sub
    Private Sub btn_Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Delete.Click
        If ListBox1.SelectedItem <> "" Then
            ListBox1.Items.RemoveAt(ListBox1.SelectedIndex)
        End If
    End Sub
    Private Sub btn_Add_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Add.Click
        Dim wPath As String

        FolderBrowserDialog1.SelectedPath = ""
        FolderBrowserDialog1.ShowDialog(Me)
        If FolderBrowserDialog1.SelectedPath <> "" Then
            For Each wPath In ListBox1.Items
                ' Any listed folder that is a case-insensitive prefix of the chosen path, ending at
                ' a folder separator, blocks it, so "C:\Music" also rejects "c:\music\rock" but
                ' not "C:\Music2".
                If Len(FolderBrowserDialog1.SelectedPath) >= Len(wPath) And Strings.Left(LCase(wPath), Len(wPath)) = Strings.Left(LCase(FolderBrowserDialog1.SelectedPath), Len(wPath)) And (InStr("\/", Mid(FolderBrowserDialog1.SelectedPath & "\", Len(wPath) + 1, 1)) > 0 Or InStr("\/", Strings.Right(wPath, 1)) > 0) Then
                    MsgBox("Folder already in list:" & vbCrLf & wPath)
                    Exit Sub
                End If
            Next
            ListBox1.Items.Add(FolderBrowserDialog1.SelectedPath)
        End If
    End Sub
    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        Dim wPath As String
        Dim wNewPath As String

        wNewPath = ""
        For Each wPath In ListBox1.Items
            ' Builds a string such as "|C:\A|C:\B", with a leading separator that SetScanDirs
            ' ignores.
            wNewPath &= "|" & wPath
        Next wPath
        ' The comparison ignores case, so only a real change in the folders triggers a new scan.
        If LCase(wNewPath) <> LCase(AudioLibrary.GetScanDirsString()) Then
            AudioLibrary.SetScanDirs(wNewPath)
            frmAudioLibraryOBJ.ScanNewFiles()
        End If
        ' A checked box clears the whole file list and rescans, even if a scan just ran above.
        If CheckBox1.Checked = True Then
            AudioLibrary.AudioFilesList.Clear()
            frmAudioLibraryOBJ.ScanNewFiles()
        End If

        Dim wID As Integer
        Dim wInfo As BASSMain.BASS_DEVICEINFO

        If ListBox3.SelectedIndex <> -1 Then
            wID = ListBox3.SelectedIndex + 1
            If BASSMain.BASS_GetDeviceInfo(wID, wInfo) <> 0 Then
                ' BASS_Init runs only for a device not yet initialized; here its result is not
                ' checked, and a failure shows up through BASS_SetDevice below.
                If (wInfo.flags And BASSMain.BASS_DEVICE_INIT) = 0 Then
                    BASSMain.BASS_Init(wID, App.AudioSettings.DeviceFreq, BASSMain.BASS_DEVICE_LATENCY, 0, 0)
                End If
            End If
            If BASSMain.BASS_SetDevice(wID) = 0 Then
                MsgBox("Error setting new output device", MsgBoxStyle.Exclamation)
            Else
                BASSMain.BASS_Start()
                App.AudioSettings.DeviceName = ListBox3.SelectedItem
                ' The mixer gets the list index, one less than the BASS device number.
                frmPlayer.PbMicX1.MixerSelect = wID - 1

                Project.UpdateOutStream_Device()
            End If
        End If
        App.AudioSettings.RecDeviceName = ListBox2.SelectedItem

        Me.Close()
    End Sub

    Private Sub BtnTestOutput_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnTestOutput.Click
        Dim wID As Integer
        Dim wInfo As BASSMain.BASS_DEVICEINFO

        If ListBox3.SelectedIndex <> -1 Then
            wID = ListBox3.SelectedIndex + 1

            If OutputTestStream = 0 Then
                ' The stream is created once and reused; later clicks only stop it so it can be
                ' moved and replayed.
                OutputTestStream = BASSMain.BASS_StreamCreateFileEX(0, UTIL_GetAbsolutePath(My.Settings.SoundTestAudioFile), 0, 0, 0)
            Else
                BASSMain.BASS_ChannelStop(OutputTestStream)
            End If

            If BASSMain.BASS_GetDeviceInfo(wID, wInfo) <> 0 Then
                If (wInfo.flags And BASSMain.BASS_DEVICE_INIT) = 0 Then
                    If BASSMain.BASS_Init(wID, App.AudioSettings.DeviceFreq, BASSMain.BASS_DEVICE_LATENCY, 0, 0) = 0 Then
                        MsgBox("Error initializing device", MsgBoxStyle.Critical)
                        Exit Sub
                    End If
                End If
            End If
            ' Moves the test stream to the chosen device before playing, so the sound comes from
            ' the device being tested.
            BASSMain.BASS_ChannelSetDevice(OutputTestStream, wID)
            If BASSMain.BASS_SetDevice(wID) <> 0 Then
                BASSMain.BASS_Start()
                ' The restart flag makes each click play the file from the beginning.
                BASSMain.BASS_ChannelPlay(OutputTestStream, True)
            Else
                BASSMain.BASS_Start()
            End If
        End If
    End Sub

    Private Sub BtnTestInput_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnTestInput.Click
        Dim wID As Integer

        wID = ListBox2.SelectedIndex

        Call Util_StopRecTest()
        ' Record devices use the list index directly, unlike output devices.
        If BASSMain.BASS_RecordInit(wID) <> 0 Then
            ' Stereo with no flags gives interleaved 16-bit samples, which the timer reads as
            ' Short values.
            recHandle = BASSMain.BASS_RecordStart(App.AudioSettings.DeviceFreq, 2, 0, 0, 0)
            If recHandle <> 0 Then
                RecTestTimer.Enabled = True
            Else
                BASSMain.BASS_RecordFree()
                MsgBox("Error starting the recording process")
            End If
        Else
            MsgBox("Error opening the device")
        End If
    End Sub
    Private Sub Util_StopRecTest()
        ' Does nothing when no test runs, so it can be called both before a new test and when the
        ' form closes.
        If recHandle <> 0 Then
            BASSMain.BASS_ChannelStop(recHandle)
            BASSMain.BASS_RecordFree()
            recHandle = 0
            RecTestTimer.Enabled = False
        End If
    End Sub
    Private Sub RecTestTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RecTestTimer.Tick
        Dim count As Integer
        Dim ptr As IntPtr
        Dim arr() As Short
        Dim samples As Integer
        Dim n As Integer
        Dim wStart As Integer
        Dim totL As Long
        Dim totR As Long
        Dim rmsL As Double
        Dim rmsR As Double
        Dim wL_Level As Integer
        Dim wR_Level As Integer
        Dim wGroupSize As Integer = 100
        Dim wAmplitude As Double
        Dim wWeightedCount As Integer

        If recHandle <> 0 Then
            ' Asking for 0 bytes returns how many bytes are waiting in the recording buffer
            ' without removing them.
            count = BASSMain.BASS_ChannelGetData(recHandle, 0, 0)
            If count > recTestBufferSize Then
                ptr = Marshal.AllocHGlobal(count + 10)
                ' Two bytes per 16-bit sample; for example 20000 bytes give 10000 samples, which
                ' form 100 groups of 100.
                samples = count / 2
                ReDim arr(samples)
                BASSMain.BASS_ChannelGetData(recHandle, ptr, count)
                Marshal.Copy(ptr, arr, 0, samples)
                Marshal.FreeHGlobal(ptr)
                n = 0
                totL = 0
                totR = 0
                wWeightedCount = 0
                Do While n < samples
                    wStart = n
                    wL_Level = 0
                    wR_Level = 0
                    ' Each group spans wGroupSize samples, which is 50 left/right pairs, and the
                    ' two steps of each pass read one left then one right sample.
                    Do While n - wStart < wGroupSize And n < samples
                        If Math.Abs(CInt(arr(n))) > wL_Level Then wL_Level = Math.Abs(CInt(arr(n)))
                        n += 1
                        If Math.Abs(CInt(arr(n))) > wR_Level Then wR_Level = Math.Abs(CInt(arr(n)))
                        n += 1
                    Loop
                    ' Only the peak of each group is squared and summed, so the result is an RMS
                    ' of group peaks rather than of every sample.
                    totL += wL_Level * wL_Level
                    totR += wR_Level * wR_Level
                    wWeightedCount += 1
                Loop

                ' wWeightedCount counts groups and is at least 1 here, since more than 5000
                ' samples were read.
                rmsL = Math.Sqrt(CDbl(totL) / wWeightedCount)
                rmsR = Math.Sqrt(CDbl(totR) / wWeightedCount)
                wAmplitude = Get_dB_From_int16RMS(rmsL, rmsR)

                ' For example an amplitude of -30 gives 100 - 30 - 60 = 10 before UTIL_FixValue,
                ' which the painter draws as a quarter of the box width.
                recCurLevel = Util.UTIL_FixValue(100 + wAmplitude - 60, 0, 40)

                PictureBox1.Refresh()
            End If
        End If
    End Sub
    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        ' A zero level draws nothing, leaving the box empty.
        If recCurLevel <> 0 Then
            e.Graphics.FillRectangle(Brushes.Green, 0, 0, CInt(PictureBox1.Width * (recCurLevel / 40)), PictureBox1.Height)
        End If
    End Sub

    Private Sub btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancel.Click
        BASSMain.BASS_Stop()
        ' Switches to the device number stored in the settings, undoing any BASS_SetDevice from
        ' the output test.
        BASSMain.BASS_SetDevice(App.AudioSettings.DeviceN)
        BASSMain.BASS_Start()

        Me.Close()
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Process.Start("http://www.dalnezo.com")
    End Sub
End Class
