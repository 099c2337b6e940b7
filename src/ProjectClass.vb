' Holds one editing project: a music file, a list of recorded voice takes and their mix settings,
' and keeps a PUSHPlayerClass in step so each setting change reaches playback. Most setters store
' a value in a field and forward it to Player, and LoadFromXML fills the fields directly, rebuilds
' Player, then replays the fields through those setters. Recording pairs RecordStart with
' RecordStop, which add a numbered .wma take under WorkPath and push a clone of the previous voice
' list onto the undo stack. ExportToWMA mixes music and voice through separate BASS mixers into a
' WMA file, and SaveToXML and LoadFromXML persist the fields under matching element names.
Imports System.IO
Imports System.Text
Imports System.Xml


Public Class ProjectClass
    Public AudioLibrarySettings As New Project_AudioLibrarySettingsClass
    ''' <summary>
    ''' An empty string means no music file; pvSetMusicFile then loads no snapshot and leaves the
    ''' marks alone.
    ''' </summary>
    Dim wMusicFile As String = ""

    ''' <summary>
    ''' The same list object is handed to Player in the constructor and by the VoiceFileList setter,
    ''' so a replacement must go through that setter for playback to follow it.
    ''' </summary>
    Dim wVoiceFileList As New VoiceFilesListClass

    ''' <summary>
    ''' Set only in pvSetMusicFile from the file on disk; ResetMarks and GetAudioLength read it.
    ''' </summary>
    Dim wMusicLength As Double
    Dim Recorder As RecorderClassV2
    Dim RecStartTime As Double
    ''' <summary>
    ''' True from a successful RecordStart until RecordStop; it blocks a second start and makes
    ''' GetVoiceRMS read the recorder instead of the player.
    ''' </summary>
    Dim IsRecording As Boolean = False
    ''' <summary>
    ''' Levels are percentages where 100 is full; BASS volumes are set from them as value / 100.
    ''' </summary>
    Dim wMusicLevel As Integer = 100
    Dim wVoiceLevel As Integer = 100
    Dim wMainLevel As Integer = 100
    Dim wTempo As Single = 0
    Dim wPitch As Single = 0
    Dim wBalance As Double = 0
    ''' <summary>
    ''' Remembered so ResetPlayerOBJ can apply the same solo choice to a new Player.
    ''' </summary>
    Dim wLastSoloChecked As SoloChannelPar_ENUM = SoloChannelPar_ENUM.None
    ''' <summary>
    ''' Both stacks hold VoiceFilesListClass objects: the undo stack gets a clone taken before an
    ''' edit, the redo stack gets the list that Undo replaced.
    ''' </summary>
    Dim UndoList As New Stack
    Dim RedoList As New Stack
    Dim wVoiceGainDB As Double
    ''' <summary>
    ''' ExportToWMA clears this at its start and checks it on every pass of its loop; the DoEvents
    ''' call in that loop lets UI code set it mid-export.
    ''' </summary>
    Public CancelExport As Boolean
    ''' <summary>
    ''' These three let code outside the class fire the events, since Visual Basic allows RaiseEvent
    ''' only inside the declaring class.
    ''' </summary>
    Public Sub RaiseEvent_ProjectLoaded
        RaiseEvent ProjectLoaded()
    End Sub
    Public Sub RaiseEvent_ProjectCreated
        RaiseEvent ProjectCreated()
    End Sub
    Public Sub RaiseEvent_MusicFileChanged
        RaiseEvent MusicFileChanged()
    End Sub

    Public Event MusicFileChanged()
    Public Event VoiceFileListChanged()
    Public Event UndoRedo_Action()
    Public Event UndoUpdated()
    Public Event VoiceFXChanged()
    Public Event MarkChanged(MarkNumber As Integer)

    Public Event ProjectLoaded()
    Public Event ProjectCreated()

    ''' <summary>
    ''' Set True by edits that change saved state; nothing in this class sets it back to False.
    ''' </summary>
    Public FileChanged As Boolean = False
    Public NewRecordingAdded As Boolean = False

    Public VoiceFX As New FXCollectionClass
    Public MusicFX As New FXCollectionClass

    Public Player As PUSHPlayerClass

    ''' <summary>
    ''' wMarks is declared with upper bound MaxMarks, so it holds marks 0 to 9; SaveToXML and
    ''' LoadFromXML name Mark0 to Mark9 one by one and must change along with this constant.
    ''' </summary>
    Public Const MaxMarks As Integer = 9
    Dim wMarks(MaxMarks) As Double

    ''' <summary>
    ''' Four stems each, indexes 0 to 3. The constructor starts every level at 1; balances start at
    ''' 0.
    ''' </summary>
    Private _stemLevel(3) As Double
    Private _stemBalance(3) As Double

    Private _stemSeparationBypass As Boolean = True

    ''' <summary>
    ''' The value is always stored, but it is only sent on and the file only marked changed when a
    ''' Player exists.
    ''' </summary>
    Property StemLevel(Index As Integer) As Double
        Get
            Return _stemLevel(Index)
        End Get
        Set(value As Double)
            _stemLevel(Index) = value
            If Player IsNot Nothing Then
                Player.SetStemLevel(Index, value)
                FileChanged = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' As the Default property, project(i) reads or sets StemBalance(i).
    ''' </summary>
    Default Property StemBalance(Index As Integer) As Double
        Get
            Return _stemBalance(Index)
        End Get
        Set(value As Double)
            _stemBalance(Index) = value
            If Player IsNot Nothing Then
                Player.SetStemBalance(Index, value)
                FileChanged = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' SaveToXML does not write this, so each new ProjectClass starts at True; RecordStart passes
    ''' it to Player.Play.
    ''' </summary>
    Public Property StemSeparationBypass() As Boolean
        Get
            Return _stemSeparationBypass
        End Get
        Set(value As Boolean)
            _stemSeparationBypass = value
            If Player IsNot Nothing Then
                Player.SetStemSeparationBypass(value)
            End If
        End Set
    End Property
    ''' <summary>
    ''' The dB value is stored and sent to Player at once; ExportToWMA and SaveToXML read the stored
    ''' value.
    ''' </summary>
    Public Property VoiceGainDB As Double
        Get
            Return wVoiceGainDB
        End Get
        Set(value As Double)
            wVoiceGainDB = value
            Player.VoiceGain_dB = wVoiceGainDB
        End Set
    End Property
    ReadOnly Property MusicLength As Double
        Get
            Return wMusicLength
        End Get

    End Property

    ''' <summary>
    ''' The setter marks the file changed and raises MarkChanged with the index it wrote; an index
    ''' outside 0 to MaxMarks fails on the array.
    ''' </summary>
    Property Marks(Index As Integer) As Double
        Get
            Return wMarks(Index)
        End Get
        Set(ByVal Value As Double)
            wMarks(Index) = Value
            FileChanged = True
            RaiseEvent MarkChanged(Index)
        End Set
    End Property

    ''' <summary>
    ''' While recording, the larger of the recorder's two values is returned, e.g. 40 and 55 give
    ''' 55; otherwise the player's voice value is returned.
    ''' </summary>
    Public Function GetVoiceRMS() As Integer
        Dim R1, R2 As Integer
        If IsRecording Then
            Recorder.GetRMS(R1, R2)
            If R1 > R2 Then Return R1 Else Return R2
        Else
            Return Player.GetVoiceRMS
        End If
    End Function
    Public Function GetMusicRMS() As Integer
        Return Player.GetMusicRMS
    End Function

    ''' <summary>
    ''' The main mixer volume is value / 100, so 100 gives 1.0 and 50 gives 0.5. This level is not
    ''' saved; the constructor and LoadFromXML set it from MainVolume.
    ''' </summary>
    Property MainLevel As Integer
        Get
            Return wMainLevel
        End Get
        Set(value As Integer)
            wMainLevel = value
            BASSMain.BASS_ChannelSetAttribute(Player.BassMixHandle, BASS_ATTRIB_VOL, value / 100)
        End Set
    End Property

    Property MusicLevel As Integer
        Get
            Return wMusicLevel
        End Get
        Set(value As Integer)
            wMusicLevel = value
            Player.LevelMusic = value
        End Set
    End Property

    Property VoiceLevel As Integer
        Get
            Return wVoiceLevel
        End Get
        Set(value As Integer)
            wVoiceLevel = value
            Player.LevelVoice = value
        End Set
    End Property

    Enum SoloChannelPar_ENUM
        Voice
        Music
        None
    End Enum

    ''' <summary>
    ''' Only Player's levels change; wMusicLevel and wVoiceLevel keep their values, so None puts
    ''' them back. With MusicLevel 80, Voice sets music to 0 and a later None restores 80.
    ''' </summary>
    Public Sub SoloChannel(wChannel As SoloChannelPar_ENUM)
        wLastSoloChecked = wChannel
        Select Case wChannel
            Case SoloChannelPar_ENUM.Voice
                Player.LevelMusic = 0
                Player.LevelVoice = wVoiceLevel
            Case SoloChannelPar_ENUM.Music
                Player.LevelMusic = wMusicLevel
                Player.LevelVoice = 0
            Case SoloChannelPar_ENUM.None
                Player.LevelVoice = wVoiceLevel
                Player.LevelMusic = wMusicLevel

        End Select

    End Sub

    ''' <summary>
    ''' Setting MusicFile always respaces the marks; LoadFromXML calls pvSetMusicFile with False
    ''' instead so loaded marks survive.
    ''' </summary>
    Property MusicFile As String
        Get
            Return wMusicFile
        End Get
        Set(value As String)
            pvSetMusicFile(value, True)
        End Set
    End Property

    ''' <summary>
    ''' Order matters: the length is read first because ResetMarks spaces marks over it, and
    ''' wMusicFile is assigned before LoadSnapshot because that call reads the MusicFile property.
    ''' An empty path still creates a music player and raises MusicFileChanged.
    ''' </summary>
    Private Sub pvSetMusicFile(value As String, wResetMarks As Boolean)
        wMusicLength = UTIL_GetAudioFileLength(value)
        Player.MusicFilePlayer = New MusicFilePlayerClass(value)
        Player.MusicFilePlayer.Level = wMusicLevel

        wMusicFile = value
        If value <> "" Then
            Snapshot = Module1.SnapshotManager.LoadSnapshot(MusicFile)
            If wResetMarks Then ResetMarks()
        End If
        RaiseEvent MusicFileChanged()
    End Sub

    ''' <summary>
    ''' Marks are spread evenly from zero: a length of 100 gives a step of 100 / 10 = 10 and marks
    ''' 0, 10, up to 90, so the last mark sits one step before the end. A length of 0 puts all marks
    ''' at 0.
    ''' </summary>
    Private Sub ResetMarks()
        Dim MarkStep As Double
        Dim wMark As Double
        Dim i As Integer
        MarkStep = wMusicLength / (MaxMarks + 1)
        wMark = 0
        For i = 0 To MaxMarks
            wMarks(i) = wMark
            wMark += MarkStep
        Next

    End Sub

    ''' <summary>
    ''' The setter also points Player at the new list; Undo, Redo and ClearRecordedData depend on
    ''' that.
    ''' </summary>
    Public Property VoiceFileList As VoiceFilesListClass
        Get
            Return wVoiceFileList
        End Get
        Set(value As VoiceFilesListClass)
            wVoiceFileList = value
            Player.wVoiceFileList = wVoiceFileList
        End Set
    End Property
    ''' <summary>
    ''' Pitch, Balance and Tempo each store, mark the file changed and forward to Player; because
    ''' LoadFromXML replays them, a freshly loaded project ends with FileChanged True.
    ''' </summary>
    Public Property Pitch As Single
        Get
            Return wPitch
        End Get
        Set(value As Single)
            wPitch = value
            FileChanged = True
            Player.Pitch = value
        End Set
    End Property

    Public Property Balance As Double
        Get
            Return wBalance
        End Get
        Set(value As Double)
            wBalance = value
            FileChanged = True
            Player.Balance = value
        End Set
    End Property

    Public Property Tempo As Single
        Get
            Return wTempo
        End Get
        Set(value As Single)
            wTempo = value
            FileChanged = True
            Player.Tempo = value
        End Set
    End Property
    ''' <summary>
    ''' Player is built first because the FX assignments and the MainLevel setter below use it.
    ''' Music FX starts with EQ on under a preset name and voice reduction on; voice FX only gets
    ''' its EQ type.
    ''' </summary>
    Public Sub New()
        Player = New PUSHPlayerClass(wMusicFile, wVoiceFileList)
        For i = 0 To _stemLevel.Length - 1
            _stemLevel(i) = 1
        Next
        Player.VoiceFX = VoiceFX
        VoiceFX.EQ.EQType = FXEQClass.EQTypeEnum.Voice
        Player.MusicFX = MusicFX
        MusicFX.EQ.EQType = FXEQClass.EQTypeEnum.Music
        MusicFX.EQ.Enabled = True
        MusicFX.EQ.sPresetName = "//default5bands"
        MusicFX.VoiceReduction.Enabled = True
        MainLevel = MainVolume
    End Sub
    ''' <summary>
    ''' Returns the longer of the music and voice lengths; when they are equal the voice list's
    ''' length is returned.
    ''' </summary>
    Public Function GetAudioLength() As Double
        If wMusicLength > VoiceFileList.GetLength Then
            Return wMusicLength
        Else
            Return VoiceFileList.GetLength
        End If
    End Function
    Public AudioFileCounter As Integer = 0
    ''' <summary>
    ''' Returns False when already recording, when WorkPath cannot be created, or when recorder
    ''' setup fails, in which case the function ends without a Return and gives its default False;
    ''' RecordInitErrorMsg then has the reason. WorkPath is only created once ProjectFilename is
    ''' set. The take is named from AudioFileCounter, e.g. counter 3 writes WorkPath\3.wma.
    ''' </summary>
    Public Function RecordStart(StartTime As Double) As Boolean
        If IsRecording = True Then Exit Function

        If ProjectFilename <> "" Then
            If Dir(WorkPath, vbDirectory) = "" Then
                Try
                    MkDir(WorkPath)
                Catch ex As Exception
                    Return False
                End Try

            End If
        End If

        Recorder = New RecorderClassV2(WorkPath & "\" & AudioFileCounter & ".wma", App.AudioSettings.DeviceFreq, 2, App.AudioSettings.RecDeviceN)
        RecStartTime = StartTime
        ' Playback is prepared and moved to StartTime before the recorder starts, matching the
        ' RecStartTime at which RecordStop places the take.
        Player.InitPlayback()
        Player.Seek(StartTime)

        If Recorder.InitRecording = True Then
            Recorder.Start()
            Player.Play(StemSeparationBypass)
            IsRecording = True
            Return True
        End If
    End Function

    Public ReadOnly Property RecordInitErrorMsg As String
        Get
            If Recorder IsNot Nothing Then
                Return Recorder.GetInitError
            Else
                Return Nothing
            End If

        End Get
    End Property
    ''' <summary>
    ''' Must follow a successful RecordStart: it uses that Recorder and the counter value that named
    ''' the take file.
    ''' </summary>
    Public Sub RecordStop()
        Recorder.Stop()
        Player.Stop()
        ' The clone is pushed before the new take is added, so Undo brings back the list without
        ' this take. A new take drops what could be redone.
        UndoList.Push(VoiceFileList.GetCloneObj)
        RedoList.Clear()
        RaiseEvent UndoUpdated()
        wVoiceFileList.AddRecording(WorkPath & "\" & AudioFileCounter & ".wma", RecStartTime, -1)
        ' The counter moves on only after the take is added under its old value, so the next take
        ' gets a new file name; the counter is saved in the project so numbering continues after a
        ' reload.
        AudioFileCounter += 1
        IsRecording = False
        FileChanged = True
        NewRecordingAdded = True
        RaiseEvent VoiceFileListChanged()
    End Sub

    ''' <summary>
    ''' Adds a file with no undo snapshot and without setting FileChanged.
    ''' </summary>
    Public Sub Test_AddVoiceFile(Filename As String, StartTime As Double)
        wVoiceFileList.AddRecording(Filename, StartTime, -1)
        RaiseEvent VoiceFileListChanged()
    End Sub

    ''' <summary>
    ''' The current list goes onto the redo stack and the popped list is assigned through the setter
    ''' so Player follows; Redo mirrors this. Both do nothing on an empty stack.
    ''' </summary>
    Public Sub Undo()
        If UndoList.Count > 0 Then
            RedoList.Push(VoiceFileList)
            VoiceFileList = UndoList.Pop
            RaiseEvent UndoRedo_Action()
        End If
    End Sub
    Public Sub Redo()
        If RedoList.Count > 0 Then
            UndoList.Push(VoiceFileList)
            VoiceFileList = RedoList.Pop
            RaiseEvent UndoRedo_Action()
        End If
    End Sub
    Public ReadOnly Property UndoCount As Integer
        Get
            Return UndoList.Count
        End Get
    End Property
    Public ReadOnly Property RedoCount As Integer
        Get
            Return RedoList.Count
        End Get
    End Property

    Public Snapshot As WaveSnapshot

    ''' <summary>
    ''' Returns False only when the encoder cannot be opened, at 44100 Hz stereo. Music runs through
    ''' its own mixer with MusicFX, voice through another with the gain DSP and VoiceFX, and both
    ''' feed the main mixer at the stored percentage levels.
    ''' </summary>
    Public Function ExportToWMA(FileName As String, Optional BitRate As Integer = 128000) As Boolean 'Only supports voice ,Music
        Dim wStep As Integer = 100000

        Dim VoiceFilePUSHPlayer As New VoiceFilePUSHPlayer

        Dim EncoderHandle As Integer
        EncoderHandle = BASSWMA.BASS_WMA_EncodeOpenFile(44100, 2, 0, BitRate, FileName)
        If EncoderHandle = 0 Then
            Return False
        End If

        Dim vMusicFile As Integer = 0
        Dim vMusicLen As Integer = 0
        Dim vMusicMixStream As Integer = 0
        Dim vVoiceMixStream As Integer = 0
        Dim vMainMixStream As Integer = 0


        If wMusicFile <> "" Then
            vMusicFile = BASSMain.BASS_StreamCreateFileEX(0, wMusicFile, 0, 0, 2228224)
            If vMusicFile Then
                vMusicMixStream = BASSmix.BASS_Mixer_StreamCreate(44100, 2, 2228224)

                BASSmix.BASS_Mixer_StreamAddChannel(vMusicMixStream, vMusicFile, 0)
                MusicFX.StreamApplyFX(vMusicMixStream)

                ' A byte length, compared with the byte count i in the loop below.
                vMusicLen = CInt(BASSMain.BASS_ChannelGetLength(vMusicFile, BASS_POS_BYTE))
            End If

        End If

        vVoiceMixStream = BASSmix.BASS_Mixer_StreamCreate(44100, 2, 2228224)
        ' The gain factor for wVoiceGainDB is passed multiplied by 10000 as the DSP's parameter
        ' value.
        BASSMain.BASS_ChannelSetDSP(vVoiceMixStream, gfDLLHeader_managed.GainDSP_memaddress, Get_Factor_from_dB(wVoiceGainDB) * 10000, 0)
        BASSmix.BASS_Mixer_StreamAddChannel(vVoiceMixStream, VoiceFilePUSHPlayer.OutStream, 0)
        VoiceFX.StreamApplyFX(vVoiceMixStream)

        BASSMain.BASS_ChannelSetAttribute(vMusicMixStream, BASS_ATTRIB_VOL, wMusicLevel / 100)
        BASSMain.BASS_ChannelSetAttribute(vVoiceMixStream, BASS_ATTRIB_VOL, wVoiceLevel / 100)

        vMainMixStream = BASSmix.BASS_Mixer_StreamCreate(44100, 2, 2228224)

        BASSmix.BASS_Mixer_StreamAddChannel(vMainMixStream, vMusicMixStream, 0)
        BASSmix.BASS_Mixer_StreamAddChannel(vMainMixStream, vVoiceMixStream, 0)

        VoiceFilePUSHPlayer.Init(wVoiceFileList, wStep)
        VoiceFilePUSHPlayer.Seek(0)
        Dim i As Integer = 0
        Dim pBuffer As IntPtr
        pBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(wStep + 10)
        CancelExport = False
        ' Each pass pulls wStep bytes from the main mixer and encodes them. The loop runs while
        ' the voice player still pushes data or music bytes remain: 1,000,000 music bytes with a
        ' step of 100000 give at least 10 passes. A cancel ends it early and the function still
        ' returns True.
        While ((VoiceFilePUSHPlayer.Push Or i < vMusicLen)) And CancelExport = False
            BASSMain.BASS_ChannelGetData(vMainMixStream, pBuffer, wStep)
            BASSWMA.BASS_WMA_EncodeWrite(EncoderHandle, pBuffer, wStep)
            System.Windows.Forms.Application.DoEvents()
            i += wStep
        End While
        ' The buffer, all streams and the encoder are released after the loop, whether it finished
        ' or was cancelled.
        Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
        VoiceFilePUSHPlayer.Stop()
        BASSMain.BASS_StreamFree(VoiceFilePUSHPlayer.OutStream)
        BASSMain.BASS_StreamFree(vMusicFile)
        BASSMain.BASS_StreamFree(vMusicMixStream)
        BASSMain.BASS_StreamFree(vVoiceMixStream)
        BASSMain.BASS_StreamFree(vMainMixStream)
        BASSWMA.BASS_WMA_EncodeClose(EncoderHandle)
        Return True
    End Function
    ''' <summary>
    ''' Returns False only when the file cannot be created. Each element name must match a Case
    ''' label in LoadFromXML, and numbers are turned into text by implicit conversion.
    ''' </summary>
    Public Function SaveToXML(Filename As String) As Boolean
        Dim xw As XmlTextWriter
        Try
            xw = New XmlTextWriter(Filename, Encoding.UTF8)
        Catch ex As Exception
            Return False
        End Try

        xw.Formatting = Formatting.Indented
        xw.Indentation = 4

        xw.WriteStartDocument()

        xw.WriteStartElement("Project")

        xw.WriteElementString("MusicFile", wMusicFile)

        xw.WriteElementString("AudioFileCounter", CStr(AudioFileCounter))
        xw.WriteElementString("VoiceGain", wVoiceGainDB)


        xw.WriteElementString("MusicLevel", wMusicLevel)
        xw.WriteElementString("VoiceLevel", wVoiceLevel)
        xw.WriteElementString("Pitch", wPitch)
        xw.WriteElementString("Tempo", wTempo)
        xw.WriteElementString("Balance", wBalance)

        xw.WriteElementString("AudioLibrarySettings.isDefaultProject", AudioLibrarySettings.IsDefaultProject)

        xw.WriteElementString("Mark0", wMarks(0))
        xw.WriteElementString("Mark1", wMarks(1))
        xw.WriteElementString("Mark2", wMarks(2))
        xw.WriteElementString("Mark3", wMarks(3))
        xw.WriteElementString("Mark4", wMarks(4))
        xw.WriteElementString("Mark5", wMarks(5))
        xw.WriteElementString("Mark6", wMarks(6))
        xw.WriteElementString("Mark7", wMarks(7))
        xw.WriteElementString("Mark8", wMarks(8))
        xw.WriteElementString("Mark9", wMarks(9))

        xw.WriteElementString("stem0Level", _stemLevel(0))
        xw.WriteElementString("stem1Level", _stemLevel(1))
        xw.WriteElementString("stem2Level", _stemLevel(2))
        xw.WriteElementString("stem3Level", _stemLevel(3))

        xw.WriteElementString("stem0Balance", _stemBalance(0))
        xw.WriteElementString("stem1Balance", _stemBalance(1))
        xw.WriteElementString("stem2Balance", _stemBalance(2))
        xw.WriteElementString("stem3Balance", _stemBalance(3))

        ' The FX collections and the voice list write their own children inside these wrapper
        ' elements; LoadFromXML hands the reader back to them on the same names.
        xw.WriteStartElement("VoiceFX")
        VoiceFX.SaveSettings(xw)
        xw.WriteEndElement()

        xw.WriteStartElement("MusicFX")
        MusicFX.SaveSettings(xw)
        xw.WriteEndElement()

        xw.WriteStartElement("VoiceFilesList")
        wVoiceFileList.SaveToXML(xw)
        xw.WriteEndElement()

        xw.WriteEndDocument()

        xw.Close()
        Return True

    End Function

    ''' <summary>
    ''' The reader first skips to the Project element, then matches each element by lower-cased
    ''' name; unknown names are ignored, and a missing element leaves its field unchanged.
    ''' </summary>
    Public Function LoadFromXML(Filename As String) As Boolean
        Dim xr As XmlTextReader
        Try
            xr = New XmlTextReader(Filename)
            xr.XmlResolver = Nothing
            Do Until xr.IsStartElement("Project") Or xr.EOF
                Application.DoEvents()
                xr.Read()
            Loop
        Catch ex As Exception
            If xr IsNot Nothing Then xr.Close()
            MsgBox(ex.Message)
            Return False
        End Try

        ' A file that can't be read to its end is closed and fails the load like one that can't be
        ' opened.
        Try
            Do While xr.Read
                If xr.NodeType = XmlNodeType.Element Then
                    Select Case LCase(xr.Name)
                        Case LCase("MusicFile")
                            wMusicFile = xr.ReadString

                        Case LCase("AudioFileCounter")
                            ' ReadFloat's value is narrowed implicitly into the Integer fields
                            ' such as the counter and levels.
                            AudioFileCounter = Util.ReadFloat(xr)


                        Case LCase("MusicLevel")
                            wMusicLevel = Util.ReadFloat(xr)

                        Case LCase("VoiceLevel")
                            wVoiceLevel = Util.ReadFloat(xr)

                        Case LCase("Pitch")
                            wPitch = Util.ReadFloat(xr)

                        Case LCase("Tempo")
                            wTempo = Util.ReadFloat(xr)


                        Case LCase("Balance")
                            wBalance = Util.ReadFloat(xr)
                        Case LCase("AudioLibrarySettings.isDefaultProject")
                            AudioLibrarySettings.IsDefaultProject = Util.ReadBoolean(xr)

                        Case LCase("VoiceFX")
                            VoiceFX.LoadSettings(xr, "VoiceFX", False)
                        Case LCase("MusicFX")
                            MusicFX.LoadSettings(xr, "MusicFX", True)
                        Case LCase("VoiceFilesList")
                            wVoiceFileList.LoadFromXML(xr, "VoiceFilesList")

                        Case LCase("VoiceGain")
                            wVoiceGainDB = Util.ReadFloat(xr)

                        Case LCase("Mark0")
                            wMarks(0) = Util.ReadFloat(xr)

                        Case LCase("Mark1")
                            wMarks(1) = Util.ReadFloat(xr)

                        Case LCase("Mark2")
                            wMarks(2) = Util.ReadFloat(xr)

                        Case LCase("Mark3")
                            wMarks(3) = Util.ReadFloat(xr)

                        Case LCase("Mark4")
                            wMarks(4) = Util.ReadFloat(xr)

                        Case LCase("Mark5")
                            wMarks(5) = Util.ReadFloat(xr)

                        Case LCase("Mark6")
                            wMarks(6) = Util.ReadFloat(xr)

                        Case LCase("Mark7")
                            wMarks(7) = Util.ReadFloat(xr)

                        Case LCase("Mark8")
                            wMarks(8) = Util.ReadFloat(xr)

                        Case LCase("Mark9")
                            wMarks(9) = Util.ReadFloat(xr)

                        Case LCase("stem0Level")
                            _stemLevel(0) = Util.ReadFloat(xr)
                        Case LCase("stem1Level")
                            _stemLevel(1) = Util.ReadFloat(xr)
                        Case LCase("stem2Level")
                            _stemLevel(2) = Util.ReadFloat(xr)
                        Case LCase("stem3Level")
                            _stemLevel(3) = Util.ReadFloat(xr)

                        Case LCase("stem0Balance")
                            _stemBalance(0) = Util.ReadFloat(xr)
                        Case LCase("stem1Balance")
                            _stemBalance(1) = Util.ReadFloat(xr)
                        Case LCase("stem2Balance")
                            _stemBalance(2) = Util.ReadFloat(xr)
                        Case LCase("stem3Balance")
                            _stemBalance(3) = Util.ReadFloat(xr)

                    End Select
                End If

            Loop
        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        Finally
            xr.Close()
        End Try

        ' A new Player is built for the loaded file and list and the FX are reattached;
        ' pvSetMusicFile with False keeps the loaded marks, and the setters below send the loaded
        ' values into Player.
        Player = New PUSHPlayerClass(wMusicFile, wVoiceFileList)
        Player.VoiceFX = VoiceFX
        VoiceFX.EQ.EQType = FXEQClass.EQTypeEnum.Voice
        Player.MusicFX = MusicFX
        MusicFX.EQ.EQType = FXEQClass.EQTypeEnum.Music
        MusicFX.EQ.Enabled = True
        pvSetMusicFile(wMusicFile, False)
        Tempo = wTempo
        Pitch = wPitch
        Balance = wBalance
        MusicLevel = wMusicLevel
        VoiceLevel = wVoiceLevel
        MainLevel = MainVolume
        Player.VoiceGain_dB = wVoiceGainDB
        ' Set only after a successful load; RecordStart reads it to decide whether to create
        ' WorkPath.
        ProjectFilename = Filename

        Return True

    End Function
    Public WorkPath As String
    Public ProjectFilename As String
    ''' <summary>
    ''' The result is returned as Object; the voice FX are restarted and VoiceFXChanged raised only
    ''' when loading succeeds.
    ''' </summary>
    Public Function LoadGlobalPreset(Filename As String)
        If VoiceFX.LoadSettingsFromFile(Filename) = True Then
            VoiceFX.StreamRestartFX()
            RaiseEvent VoiceFXChanged()
            Return True
        End If
        Return False


    End Function
    ''' <summary>
    ''' Moves the player's mix output to the device chosen in the audio settings.
    ''' </summary>
    Public Sub UpdateOutStream_Device()
        BASSMain.BASS_ChannelSetDevice(Player.BassMixHandle, App.AudioSettings.DeviceN)
    End Sub
    ''' <summary>
    ''' Takes the same undo step as RecordStop, so Undo brings the old takes back; the empty list is
    ''' assigned through the setter so Player follows.
    ''' </summary>
    Public Sub ClearRecordedData()
        FileChanged = True
        UndoList.Push(VoiceFileList.GetCloneObj)
        RedoList.Clear()
        RaiseEvent UndoUpdated()
        VoiceFileList = New VoiceFilesListClass()
        RaiseEvent VoiceFileListChanged()
    End Sub

    ''' <summary>
    ''' Works in two passes. First, takes in the list whose ID the voice player does not report as
    ''' used are removed and their files deleted. Second, .wma files in WorkPath with numeric names
    ''' that no remaining take references are deleted: an unreferenced 7.wma is deleted, while
    ''' intro.wma is skipped because its name is not numeric.
    ''' </summary>
    Public Sub RemoveUnusedFiles()


        Dim VoiceFilePUSHPlayer As New VoiceFilePUSHPlayer

        VoiceFilePUSHPlayer.Init(wVoiceFileList, 100000)

        Dim UsedFilesList As Collection = VoiceFilePUSHPlayer.GetUsedFilesList()

        VoiceFilePUSHPlayer.Stop()

        'Remove unused files from Project
        Dim FoundIt As Boolean
        Dim CheckID As Integer
        Dim col As Collection = wVoiceFileList.GetFileCollection

        For Each item As VoiceFileClass In col
            FoundIt = False
            CheckID = item.ID
            For Each checkitem As Integer In UsedFilesList
                If checkitem = CheckID Then
                    FoundIt = True
                    Exit For
                End If
            Next
            If FoundIt = False Then
                If My.Computer.FileSystem.FileExists(item.Filename) Then My.Computer.FileSystem.DeleteFile(item.Filename)

                wVoiceFileList.RemoveFile(CheckID)
            End If
        Next
        'Remove unused Files from Directory

        UsedFilesList = New Collection
        col = wVoiceFileList.GetFileCollection


        For Each item As VoiceFileClass In col
            UsedFilesList.Add(item.Filename)
        Next


        Dim AllFilesList As ObjectModel.ReadOnlyCollection(Of String)
        Try
            ' If WorkPath is missing or cannot be listed, the second pass is skipped.
            AllFilesList = My.Computer.FileSystem.GetFiles(WorkPath, FileIO.SearchOption.SearchTopLevelOnly, "*.wma")
        Catch ex As Exception
            Exit Sub
        End Try

        For Each item As String In AllFilesList
            If IsNumeric(Path.GetFileNameWithoutExtension(item)) Then
                FoundIt = False
                For Each CheckItem As String In UsedFilesList
                    ' Full paths are compared in lower case, so relative paths and different
                    ' letter case still match.
                    If LCase(Path.GetFullPath(item)) = LCase(Path.GetFullPath(CheckItem)) Then
                        FoundIt = True
                        Exit For
                    End If
                Next

                If FoundIt = False Then
                    My.Computer.FileSystem.DeleteFile(item)
                End If

            End If
        Next

    End Sub

    Public Sub ResetPlayerOBJ()
        ' A new player is built from the old one, and the last solo choice is applied to it.
        Player = New PUSHPlayerClass(Player)

        SoloChannel(wLastSoloChecked)

    End Sub

End Class
