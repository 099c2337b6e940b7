' Drives audio-engine features from buttons and check boxes, using fixed file paths. One player
' feeds a shared effects collection, a voice-file list plays through its own mixer, and a
' recorder's thread counter is shown in the title bar. Effect check boxes only act once the
' single-file player exists and has a mixer handle. They then flip one flag in FX and restart the
' effects. Other handlers run one-off checks: unmanaged memory filling, a timed push-player loop,
' project save and load, file scanning, and a caught exception.
Imports System.IO
Imports System.Collections.ObjectModel
Imports AIStreamEngine
Public Class StartUpForm
    ''' <summary>
    ''' Created by Button4; Timer1 reads it on each tick.
    ''' </summary>
    Private recorder As RecorderClass
    Private vpObj As VoiceFilesPlayerClass
    Private mPlayer As PlayerClass
    ''' <summary>
    ''' Holds the mixer created by Button2, so the next Button2 click can free it before making a
    ''' new one.
    ''' </summary>
    Private vpMix As Integer
    ''' <summary>
    ''' Shared by Button1, which attaches it to the player's mixer, and by the check-box handlers,
    ''' which toggle its parts and restart it.
    ''' </summary>
    Dim FX As New FXCollectionClass

    ''' <summary>
    ''' Maps to RtlFillMemory, which writes Length copies of the Fill byte starting at Destination.
    ''' </summary>
    Public Declare Sub FillMemory Lib "kernel32.dll" Alias "RtlFillMemory" (ByVal Destination As IntPtr, ByVal Length As Integer, ByVal Fill As Byte)


    Private Sub StartUpForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing


    End Sub

    Private Sub StartUpForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Visible = False
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Each click replaces mPlayer, so the check boxes then act on the newest player.
        mPlayer = New PlayerClass("D:\Temp\ClassTest\base.mp3", New VoiceFilesListClass)
        mPlayer.PlayVoiceFiles = False
        mPlayer.InitPlayback()
        mPlayer.Seek(40)


        mPlayer.Play(True)
        ' Effects go on after Play, onto the player's mixer handle; StreamRestartFX in the
        ' check-box handlers relies on this link.
        FX.StreamApplyFX(CInt(mPlayer.BassMixHandle))
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        vpObj?.Stop()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        Dim vList As New VoiceFilesListClass

        Dim clock As New PlayerClockClass

        ' The previous click's voice player is stopped and its mixer freed.
        vpObj?.Stop()
        BassMain.BASS_StreamFree(vpMix)
        ' On the first click vpMix is still 0; afterwards it holds the previous mixer.
        Dim mix As Integer = BassMix.BASS_Mixer_StreamCreate(App.AudioSettings.DeviceFreq, 2, 0)
        vpMix = mix
        Dim reverbFx As New FXReverbClass

        vList.AddRecording("D:\Temp\ClassTest\base.mp3", 0, -1)
        vList.AddRecording("D:\Temp\ClassTest\4.mp3", 5, -1)
        vList.AddRecording("D:\Temp\ClassTest\base2.mp3", 11, -1)
        vList.AddRecording("D:\Temp\ClassTest\2.mp3", 10, -1)

        ' Four recordings are queued, each with its own start offset.
        vpObj = New VoiceFilesPlayerClass(vList)
        vpObj.InitPlayback()

        vpObj.Seek(0)


        ' The voice player's output joins the new mixer, and the mixer starts before the player
        ' plays.
        BassMix.BASS_Mixer_StreamAddChannel(mix, vpObj.BassMixHandle, 0)
        BassMain.BASS_ChannelPlay(mix, 0)

        ' The clock is assigned and reset before Play, so the player starts from a fresh clock.
        vpObj.wClock = clock
        vpObj.wClock.Reset()
        vpObj.Play()

    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        recorder = New RecorderClass("d:\temp\output.wma", App.AudioSettings.DeviceFreq, 2, -1)
        ' If setup fails, the error is shown and neither the timer nor the recording starts, so
        ' Timer1 never reads a null recorder through this path.
        If recorder.InitRecording = False Then
            MsgBox(recorder.GetInitError, , "Error initializing recorder")
            Return
        End If
        Timer1.Enabled = True
        recorder.Start()

    End Sub

    Private Sub MarshalTest(sender As Object, e As EventArgs) Handles Button5.Click
        ' The array holds 1001 bytes (0 to 1000), but only the first 1000 make the round trip
        ' through the 4000-byte unmanaged block, so element 1000 stays 0.
        Dim FillMemArray(1000) As Byte
        Dim FillMemPtr As IntPtr

        FillMemPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(4000)


        System.Runtime.InteropServices.Marshal.Copy(FillMemArray, 0, FillMemPtr, 1000)


        ' All 1000 copied zeros become &H1E, so after the copy back elements 0 to 999 read &H1E.
        FillMemory(FillMemPtr, 1000, &H1E)

        System.Runtime.InteropServices.Marshal.Copy(FillMemPtr, FillMemArray, 0, 1000)


        'free the space
        System.Runtime.InteropServices.Marshal.FreeHGlobal(FillMemPtr)
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        recorder?.Stop()
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Str adds a leading space to non-negative numbers.
        Me.Text = Str(recorder.RecorderThreadCOUNTER)
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click

    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        Dim chk As CheckBox = CType(sender, CheckBox)
        ' No player yet, or a zero mixer handle, means no stream to apply effects to, so the flag is
        ' left as it was.
        If mPlayer Is Nothing OrElse mPlayer.BassMixHandle = 0 Then Return
        FX.Reverb.Enabled = chk.Checked
        FX.StreamRestartFX()

    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        mPlayer?.Stop()
    End Sub

    Private Sub CheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox2.CheckedChanged
        Dim chk As CheckBox = CType(sender, CheckBox)
        If mPlayer Is Nothing OrElse mPlayer.BassMixHandle = 0 Then Return
        FX.Delay.Enabled = chk.Checked
        FX.StreamRestartFX()

    End Sub

    Private Sub CheckBox4_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox4.CheckedChanged
        Dim chk As CheckBox = CType(sender, CheckBox)
        If mPlayer Is Nothing OrElse mPlayer.BassMixHandle = 0 Then Return
        FX.BassReduction.Enabled = chk.Checked
        FX.StreamRestartFX()


    End Sub

    Private Sub CheckBox5_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox5.CheckedChanged
        Dim chk As CheckBox = CType(sender, CheckBox)
        If mPlayer Is Nothing OrElse mPlayer.BassMixHandle = 0 Then Return
        FX.VoiceReduction.Enabled = chk.Checked
        FX.StreamRestartFX()

    End Sub

    Private Sub CheckBox3_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox3.CheckedChanged
        Dim chk As CheckBox = CType(sender, CheckBox)
        If mPlayer Is Nothing OrElse mPlayer.BassMixHandle = 0 Then Return
        ' When checked, the EQ is enabled with a preset file name set before the restart;
        ' unchecking only disables it.
        If chk.Checked = True Then
            FX.EQ.Enabled = True
            FX.EQ.sPresetName = "bright.xml"
            FX.StreamRestartFX()
        Else
            FX.EQ.Enabled = False
            FX.StreamRestartFX()
        End If

    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Project.SaveToXML("d:\temp\project.xml")
    End Sub
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        LoadProject("d:\temp\project.xml")
    End Sub

    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        Dim files As ReadOnlyCollection(Of String)
        ' This searches subfolders for both patterns; results are appended without clearing the
        ' list, so repeated clicks add duplicates.
        files = My.Computer.FileSystem.GetFiles("d:\music", FileIO.SearchOption.SearchAllSubDirectories, "*.wma", "*.mp3")
        For Each file As String In files
            Me.ListBox1.Items.Add(file)

        Next
    End Sub

    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        ' The shared list is emptied first, and the scan then runs against an empty list.
        AudioLibrary.AudioFilesList.Clear()
        frmAudioLibraryOBJ.ScanNewFiles()
    End Sub


    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click
        Dim col As New Collection
        ' The second Add reuses the key "asd", which Microsoft.VisualBasic.Collection rejects with
        ' an ArgumentException.
        col.Add("1", "asd")
        col.Add("2", "asd")

    End Sub

    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click
        Dim myList As New VoiceFilesListClass
        Dim myPush As New VoiceFilePUSHPlayer

        Dim mix As Integer = BassMix.BASS_Mixer_StreamCreate(App.AudioSettings.DeviceFreq, 2, 0)

        myList.AddRecording("D:\Temp\ClassTest\base.mp3", 0, -1)
        myList.AddRecording("D:\Temp\ClassTest\4.mp3", 5, -1)
        myList.AddRecording("D:\Temp\ClassTest\base2.mp3", 11, -1)
        myList.AddRecording("D:\Temp\ClassTest\2.mp3", 10, -1)

        ' The push player's output stream joins the mixer before Init and Seek.
        BassMix.BASS_Mixer_StreamAddChannel(mix, myPush.OutStream, 0)
        BassMain.BASS_ChannelPlay(mix, 0)


        myPush.Init(myList, 100000)
        myPush.Seek(0)


        Dim last_time As Double
        Dim index As Integer = 0

        ' Push is called about every 0.1 seconds while it returns True; DoEvents keeps the form
        ' responsive during the busy wait.
        While myPush.Push
            last_time = DateAndTime.Timer

            While (DateAndTime.Timer - last_time) < 0.1
                Application.DoEvents()
            End While

            index += 1
        End While

        myPush.Stop()

        ' The mixer is freed only after the loop ends and the push player stops.
        BassMain.BASS_StreamFree(mix)
    End Sub

    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        Dim t As New AIStreamEngine.Form1

        ' Default device at 44100 Hz; this runs on every click before the form shows.
        BassMain.BASS_Init(-1, 44100, BASS_DEVICE_LATENCY, 0, IntPtr.Zero)
        t.Show()
        Try
            Crash()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Sub Crash()
        Dim i As Integer

        ' i is 0, so the integer division throws DivideByZeroException, which Button15 catches and
        ' shows.
        i = 2 \ i
    End Sub

End Class
