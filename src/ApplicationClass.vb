' Holds the application's settings and starts and stops the BASS audio library. Init can first
' call LoadSettings, which reads an XML file at iniPath into this object's fields and into the
' form settings objects. InitBASSAudio then checks the BASS and BASS_FX versions and opens the
' output device whose name matches the saved one. Free can first call SaveSettings, which writes
' the current values from the player and library forms to the same file, and then frees each
' initialized device. The FreeCalled flag links the two halves: it is cleared only after audio
' setup succeeds, so device cleanup runs once per successful init.
Option Compare Text

Public Class ApplicationClass
    ''' <summary>
    ''' Resolved once when the object is created, so SaveSettings and LoadSettings always use the
    ''' same file.
    ''' </summary>
    Private iniPath As String = Util.UTIL_GetAbsolutePath(My.Settings.IniPath)
    ''' <summary>
    ''' Shared by save and load, and pointed at the library form's ListView each time before use.
    ''' </summary>
    Private LibraryListView_Settings As New util_ListViewColumn_ReaderWriter
    Public Const BannerURL As String = "http://www.dalnezo.example/links/jamapp/ad-eng1.php"
    Public Shared BannerFile As String
    Public AudioSettings As New AudioSettingsClass
    Public AudioLibraryFormSettings As New AudioLibraryFormSettings_Class
    Public PlayerFormSettings As New PlayerFormSettings_Class
    Public LibraryScanFolders As String
    Public LastErrMessage As String
    Public ClearLibraryItems As Boolean = False
    ''' <summary>
    ''' Starts True and stays True until a saved file is loaded, because SaveSettings always writes
    ''' False.
    ''' </summary>
    Public FirstTimeRun As Boolean = True
    Public LastRun As Date
    Public AllowBanners As Boolean = True
    Public EnableML As Boolean = True

    ''' <summary>
    ''' Filled only by LoadSettings. SaveSettings takes the gains from the player form's trackbars
    ''' instead of from these fields.
    ''' </summary>
    Public EQBand1Gain As Double
    Public EQBand2Gain As Double
    Public EQBand3Gain As Double
    Public EQBand4Gain As Double
    Public EQBand5Gain As Double
    Public EQGain As Double

    ''' <summary>
    ''' Starts True, so calling Free before a successful init skips the BASS cleanup.
    ''' </summary>
    Private FreeCalled As Boolean = True

    ''' <summary>
    ''' Returns False only when the writer can't be created. Exceptions raised after that point are
    ''' not caught here.
    ''' </summary>
    Public Function SaveSettings() As Boolean
        Dim writer As Xml.XmlTextWriter
        Try
            writer = New Xml.XmlTextWriter(iniPath, System.Text.Encoding.UTF8)
        Catch ex As Exception
            Return False
        End Try
        writer.Formatting = Xml.Formatting.Indented
        writer.Indentation = 4
        'Start document
        writer.WriteStartDocument()
        'Start root node
        writer.WriteStartElement("Settings")
        'Write settings to the file here
        writer.WriteElementString("Audio.InputDevice", Me.AudioSettings.RecDeviceName)
        writer.WriteElementString("Audio.OutputDevice", Me.AudioSettings.DeviceName)
        writer.WriteElementString("LibraryScanFolders", AudioLibrary.GetScanDirsString)
        ' Booleans and numbers become text through implicit conversion, so True is written as
        ' "True". The library geometry comes from curLeft and the other cur fields, not from the
        ' form's own Left and Top.
        writer.WriteElementString("Library.Visible", frmAudioLibraryOBJ.Visible)
        writer.WriteElementString("Library.Left", frmAudioLibraryOBJ.curLeft)
        writer.WriteElementString("Library.Top", frmAudioLibraryOBJ.curTop)
        writer.WriteElementString("Library.Width", frmAudioLibraryOBJ.curWidth)
        writer.WriteElementString("Library.Height", frmAudioLibraryOBJ.curHeight)
        writer.WriteElementString("Player.Left", frmPlayerOBJ.Left)
        writer.WriteElementString("Player.Top", frmPlayerOBJ.Top)
        writer.WriteElementString("Player.EQBand1Gain", frmPlayerOBJ.trkEQ1.Value)
        writer.WriteElementString("Player.EQBand2Gain", frmPlayerOBJ.trkEQ2.Value)
        writer.WriteElementString("Player.EQBand3Gain", frmPlayerOBJ.trkEQ3.Value)
        writer.WriteElementString("Player.EQBand4Gain", frmPlayerOBJ.trkEQ4.Value)
        writer.WriteElementString("Player.EQBand5Gain", frmPlayerOBJ.trkEQ5.Value)
        writer.WriteElementString("Player.EQGain", frmPlayerOBJ.TrkGain.Value)
        ' Always False, so every later load clears FirstTimeRun.
        writer.WriteElementString("FirstTimeRun", False)
        writer.WriteElementString("AllowBanners", AllowBanners)
        ' Stored as the file time of today's date at midnight, and turned back into a date in
        ' LoadSettings by Date.FromFileTime.
        writer.WriteElementString("LastRun", Date.Today.ToFileTime)

        'Start LibraryColumns node/section
        writer.WriteStartElement("LibraryColumns")
        'Write LibraryColumns data
        LibraryListView_Settings.wList = frmAudioLibraryOBJ.ListView1
        ' The column data goes inside the LibraryColumns element, so wList must be set first.
        LibraryListView_Settings.SaveToFile(writer)
        'End LibraryColumns node/section
        writer.WriteEndElement()

        'End settings file
        writer.WriteEndDocument()
        ' Closing flushes the file. Until this runs, the file on disk may be incomplete.
        writer.Close()
        Return True
    End Function

    ''' <summary>
    ''' Returns False when the file is missing, so the caller keeps the default field values.
    ''' </summary>
    Public Function LoadSettings() As Boolean
        If My.Computer.FileSystem.FileExists(iniPath) = False Then Return False
        Dim reader As Xml.XmlTextReader
        Try
            reader = New Xml.XmlTextReader(iniPath)
            ' Skips everything before the Settings root, stopping at end of file if there is no
            ' root. DoEvents keeps the UI responsive meanwhile.
            Do Until reader.IsStartElement("Settings") Or reader.EOF
                Application.DoEvents()
                reader.Read()
            Loop
        Catch ex As Exception
            If reader IsNot Nothing Then reader.Close()
            MsgBox(ex.Message, , "LoadSettings error")
            Return False
        End Try
        ' A file that can't be read to its end still leaves its reader closed, and the start goes on
        ' with what was read, as with a file that can't be opened.
        Try
            ' Values are matched by element name. Unknown elements are ignored, and each value
            ' read before an error is kept.
            Do While reader.Read
                If reader.NodeType = Xml.XmlNodeType.Element Then
                    ' Both sides are lowercased; Option Compare Text already makes Select Case
                    ' compare strings case-insensitively.
                    Select Case LCase(reader.Name)
                        Case LCase("LibraryScanFolders")
                            LibraryScanFolders = reader.ReadString
                        Case LCase("LibraryColumns")
                            Me.LibraryListView_Settings.wList = frmAudioLibraryOBJ.ListView1
                            ' Gets the reader while it is positioned on the LibraryColumns
                            ' element, together with that element's name.
                            Me.LibraryListView_Settings.LoadFromFile(reader, "LibraryColumns")
                        Case LCase("Audio.InputDevice")
                            Me.AudioSettings.RecDeviceName = reader.ReadString
                        Case LCase("Audio.OutputDevice")
                            Me.AudioSettings.DeviceName = reader.ReadString
                        Case LCase("LastRun")
                            ' The text is converted to a Long file time implicitly before being
                            ' turned into a date.
                            Me.LastRun = Date.FromFileTime(reader.ReadString)
                        Case LCase("FirstTimeRun")
                            Me.FirstTimeRun = Util.ReadBoolean(reader)
                        Case LCase("AllowBanners")
                            Me.AllowBanners = Util.ReadBoolean(reader)
                        Case LCase("Library.Left")
                            ' Assigned through App rather than Me, so these values land in the
                            ' form settings objects that App holds.
                            App.AudioLibraryFormSettings.Left = Util.ReadFloat(reader)
                        Case LCase("Library.Top")
                            App.AudioLibraryFormSettings.Top = Util.ReadFloat(reader)
                        Case LCase("Library.Width")
                            App.AudioLibraryFormSettings.Width = Util.ReadFloat(reader)
                        Case LCase("Library.Height")
                            App.AudioLibraryFormSettings.Height = Util.ReadFloat(reader)
                        Case LCase("Library.Visible")
                            App.AudioLibraryFormSettings.Visible = Util.ReadBoolean(reader)
                        Case LCase("Player.Left")
                            App.PlayerFormSettings.Left = Util.ReadFloat(reader)
                        Case LCase("Player.Top")
                            App.PlayerFormSettings.Top = Util.ReadFloat(reader)
                        Case LCase("Player.EQBand1Gain")
                            Me.EQBand1Gain = Util.ReadFloat(reader)
                        Case LCase("Player.EQBand2Gain")
                            Me.EQBand2Gain = Util.ReadFloat(reader)
                        Case LCase("Player.EQBand3Gain")
                            Me.EQBand3Gain = Util.ReadFloat(reader)
                        Case LCase("Player.EQBand4Gain")
                            Me.EQBand4Gain = Util.ReadFloat(reader)
                        Case LCase("Player.EQBand5Gain")
                            Me.EQBand5Gain = Util.ReadFloat(reader)
                        Case LCase("Player.EQGain")
                            Me.EQGain = Util.ReadFloat(reader)
                    End Select
                End If
            Loop
        Catch ex As Exception
            MsgBox(ex.Message, , "LoadSettings error")
            Return False
        Finally
            ' Runs on both the success and the error path, so the file is never left open.
            reader.Close()
        End Try
        Return True
    End Function
    ''' <summary>
    ''' The result of LoadSettings is ignored, so a missing or bad file still lets audio start with
    ''' default values.
    ''' </summary>
    Public Function Init(Optional ByVal CallLoadSettings As Boolean = True) As Boolean
        If CallLoadSettings Then LoadSettings()
        If InitBASSAudio() Then
            Return True
        End If
    End Function

    Private Function InitBASSAudio() As Boolean
        ' check the correct BASS version was loaded
        If HiWord(BASS_GetVersion) <> BASSVERSION Then
            MsgBox("An incorrect version of BASS.DLL was loaded" & vbCrLf & "Version loaded: " & Hex(BASS_GetVersion), MsgBoxStyle.Critical)
            End
        End If
        ' A value of -1 asks BASS for the default device when no saved name matches.
        Dim RecDeviceID As Integer = -1
        Dim nDevice As Integer
        Dim deviceInfo As New BASS_DEVICEINFO
        nDevice = 1
        ' Device numbers are walked from 1 until BASS_GetDeviceInfo fails, and the last
        ' case-insensitive match wins. For example, with device 1 "Speakers" and device 2
        ' "Headphones", a saved name of "headphones" gives 2.
        Do While BASS_GetDeviceInfo(nDevice, deviceInfo)
            If LCase(Runtime.InteropServices.Marshal.PtrToStringAnsi(deviceInfo.name)) = LCase(Me.AudioSettings.DeviceName) Then RecDeviceID = nDevice
            nDevice = nDevice + 1
        Loop

        ' If the matched device fails to open, the default device is tried next. Only when both
        ' fail does the process end.
        If BASS_Init(RecDeviceID, AudioSettings.DeviceFreq, BASS_DEVICE_LATENCY, 0, IntPtr.Zero) <> 1 Then
            If BASS_Init(-1, AudioSettings.DeviceFreq, BASS_DEVICE_LATENCY, 0, IntPtr.Zero) = 0 Then
                MsgBox("Error initializing Bass.dll", MsgBoxStyle.Critical)
                End
            End If
        End If
        Dim info As BASS_INFO = New BASS_INFO
        BASS_GetInfo(info)

        ' Sets the playback buffer length to 500 milliseconds.
        BASS_SetConfig(BASS_CONFIG_BUFFER, 500)

        ' check the correct BASS_FX version was loaded
        If HiWord(BASS_FX_GetVersion) <> BASSVERSION Then
            MsgBox("An incorrect version of BASS_FX.DLL was loaded (2.4 is required)", MsgBoxStyle.Critical)
            End
        End If
        ' Cleared only after every check has passed, which allows Free to release the devices.
        Me.FreeCalled = False
        Return True
    End Function
    ''' <summary>
    ''' Settings are saved before the FreeCalled check, so they are written on every call.
    ''' </summary>
    Public Sub Free(Optional ByVal CallSaveSettings As Boolean = True)
        If CallSaveSettings Then SaveSettings()
        Dim deviceInfo As New BASS_DEVICEINFO
        Dim i As Integer
        If FreeCalled = True Then Exit Sub
        i = 1
        ' Each device flagged as initialized is made current before BASS_Free, because BASS_Free
        ' acts on the current device.
        Do While BASS_GetDeviceInfo(i, deviceInfo)
            If (deviceInfo.flags And BASS_DEVICE_INIT) <> 0 Then
                BASS_SetDevice(i)
                BASS_Free()
            End If
            i += 1
        Loop
        FreeCalled = True
    End Sub
End Class
