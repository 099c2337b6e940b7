' Builds, attaches and persists a per-stream audio effect chain on the BASS library: reverb, echo
' delay, an equalizer made of parametric EQ bands, a single bass-reduction band, and a
' vocal-removal DSP. FXCollectionClass owns one instance of each, attaches the enabled ones to a
' BASS channel handle, and can tear them down and rebuild them with the handle it remembers. Each
' effect class keeps its parameters in public fields. StreamApplyFX creates the BASS effect, then
' UpdateFXSettings pushes those fields to it, so a settings change reaches the audio only once the
' effect is applied. Settings round-trip through XML: the collection writes one wrapper element
' per effect, and each effect reads its own children until it meets its own closing element.
Imports System.Runtime.InteropServices

Public Class FXBaseClass
    Private FXHandle As Integer
    Private lStreamHandle As Integer

    Public Enabled As Boolean = False
    Public sMix As Integer

    Public Sub UpdateFXSettings()
        'Do Nothing.
    End Sub

    Public Sub StreamApplyFX(ByVal StreamHandle As Integer)
        lStreamHandle = StreamHandle
    End Sub

    Public Sub StreamRemoveFX()
        BASSMain.BASS_ChannelRemoveFX(lStreamHandle, FXHandle)
    End Sub

    Public Sub LoadSettings()

    End Sub

    Public Sub SaveSettings()

    End Sub

End Class

Public Class FXCollectionClass

    Public Reverb As FXReverbClass = New FXReverbClass
    Public Delay As FXDelayClass = New FXDelayClass
    Public EQ As FXEQClass = New FXEQClass
    Public BassReduction As FXParamEQClass = New FXParamEQClass
    Public VoiceReduction As FXVoiceRemovalClass = New FXVoiceRemovalClass

    ''' <summary>
    ''' Last handle passed to StreamApplyFX. StreamRestartFX reuses it, so the collection follows
    ''' one channel at a time.
    ''' </summary>
    Private lStreamHandle As Integer

    Public Sub StreamApplyFX(ByVal StreamHandle As Integer)
        lStreamHandle = StreamHandle
        ' Disabled effects are skipped here, but StreamRemoveFX below calls remove on all five
        ' regardless of Enabled.
        If Reverb.Enabled = True Then Reverb.StreamApplyFX(StreamHandle)
        If Delay.Enabled = True Then Delay.StreamApplyFX(StreamHandle)
        If EQ.Enabled = True Then EQ.StreamApplyFX(StreamHandle)
        If BassReduction.Enabled = True Then BassReduction.StreamApplyFX(StreamHandle)
        If VoiceReduction.Enabled = True Then VoiceReduction.StreamApplyFX(StreamHandle)
    End Sub

    Public Sub StreamRemoveFX()
        Reverb.StreamRemoveFX()
        Delay.StreamRemoveFX()
        EQ.StreamRemoveFX()
        BassReduction.StreamRemoveFX()
        VoiceReduction.StreamRemoveFX()
    End Sub

    ''' <summary>
    ''' Everything is detached first, then only the effects enabled now are attached again to the
    ''' remembered channel, so toggling Enabled takes effect through this call.
    ''' </summary>
    Public Sub StreamRestartFX()
        Me.StreamRemoveFX()
        Me.StreamApplyFX(lStreamHandle)
    End Sub

    ''' <summary>
    ''' Reads until the closing element named EndElementString, compared case-insensitively. Each
    ''' effect's LoadSettings consumes its children and its own closing tag, so this loop resumes at
    ''' the next sibling. With IgnoreEQSettings True the EQ element is not handed over; its children
    ''' Enabled, sLevel and sPresetName then pass through this loop, match no case, and are dropped,
    ''' so the current EQ values stay.
    ''' </summary>
    Public Sub LoadSettings(ByVal xmlObj As System.Xml.XmlTextReader, ByVal EndElementString As String, ByVal IgnoreEQSettings As Boolean)
        While xmlObj.Read
            If xmlObj.NodeType = Xml.XmlNodeType.Element Then
                Select Case LCase(xmlObj.Name)
                    Case LCase("Reverb") : Me.Reverb.LoadSettings(xmlObj, "Reverb")
                    Case LCase("Delay") : Me.Delay.LoadSettings(xmlObj, "Delay")
                    Case LCase("EQ") : If IgnoreEQSettings = False Then Me.EQ.LoadSettings(xmlObj, "EQ")
                    Case LCase("BassReduction") : Me.BassReduction.LoadSettings(xmlObj, "BassReduction")
                    Case LCase("VoiceReduction") : Me.VoiceReduction.LoadSettings(xmlObj, "VoiceReduction")
                End Select
            ElseIf xmlObj.NodeType = Xml.XmlNodeType.EndElement Then
                If LCase(xmlObj.Name) = LCase(EndElementString) Then
                    Exit While
                End If
            End If
        End While
    End Sub

    ''' <summary>
    ''' Wrapper names written here must match the cases in LoadSettings; each child writes only its
    ''' own fields inside its wrapper.
    ''' </summary>
    Public Sub SaveSettings(ByVal xmlObj As System.Xml.XmlTextWriter)
        With Me
            xmlObj.WriteStartElement("Reverb") : .Reverb.SaveSettings(xmlObj) : xmlObj.WriteEndElement()
            xmlObj.WriteStartElement("Delay") : .Delay.SaveSettings(xmlObj) : xmlObj.WriteEndElement()
            xmlObj.WriteStartElement("EQ") : .EQ.SaveSettings(xmlObj) : xmlObj.WriteEndElement()
            xmlObj.WriteStartElement("BassReduction") : .BassReduction.SaveSettings(xmlObj) : xmlObj.WriteEndElement()
            xmlObj.WriteStartElement("VoiceReduction") : .VoiceReduction.SaveSettings(xmlObj) : xmlObj.WriteEndElement()
        End With
    End Sub

    ''' <summary>
    ''' Returns False only when opening or reading the file throws. A file with no Settings
    ''' element reaches EOF and loads nothing, but still returns True. The file is closed either way.
    ''' </summary>
    Public Function LoadSettingsFromFile(ByVal Filename As String) As Boolean

        Dim xmlReader As Xml.XmlTextReader = Nothing
        Try
            xmlReader = New Xml.XmlTextReader(Filename)
            ' With no resolver, the reader does not fetch external DTDs or entities named in the
            ' file.
            xmlReader.XmlResolver = Nothing

            'Move to "Settings":
            While xmlReader.IsStartElement("Settings") = False And xmlReader.EOF = False
                ' DoEvents keeps the UI responsive while nodes are skipped. IsStartElement also
                ' moves past declarations and whitespace, so the loop stops on the Settings start
                ' tag or at end of file.
                Application.DoEvents()
                xmlReader.Read()
            End While

            ' False means the EQ block is loaded as well; reading stops at the closing Settings
            ' tag.
            Me.LoadSettings(xmlReader, "Settings", False)
        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        Finally
            If xmlReader IsNot Nothing Then xmlReader.Close()
        End Try

        Return True
    End Function

    Public Function SaveSettingsToFile(ByVal Filename As String) As Boolean
        Dim xmlObj As Xml.XmlTextWriter
        Try
            ' Only a failure to create the writer returns False. Exceptions from the writes below
            ' are not caught here and reach the caller.
            xmlObj = New Xml.XmlTextWriter(Filename, System.Text.Encoding.UTF8)
        Catch ex As Exception
            Return False
        End Try

        ' Indentation only adds whitespace nodes, which the LoadSettings loops pass over because
        ' they are neither Element nor EndElement.
        xmlObj.Formatting = Xml.Formatting.Indented
        xmlObj.Indentation = 4

        xmlObj.WriteStartDocument()
        xmlObj.WriteStartElement("Settings")
        Me.SaveSettings(xmlObj)
        xmlObj.WriteEndElement()


        xmlObj.WriteEndDocument()
        xmlObj.Close()
        Return True
    End Function

    ''' <summary>
    ''' Gives the bass-reduction band its own starting values (100 Hz centre, bandwidth 12, gain -6)
    ''' instead of the FXParamEQClass defaults of 1000, 12 and -3. Values loaded from settings later
    ''' replace them.
    ''' </summary>
    Public Sub New()
        BassReduction.sfCenter = 100
        BassReduction.sfBandwidth = 12
        BassReduction.sfGain = -6
    End Sub
End Class
''' <summary>
''' Wraps the DirectX 8 echo effect of BASS; the fields map one-to-one onto BASS_DX8_ECHO.
''' </summary>
Public Class FXDelayClass
    Private FXHandle As Integer
    Private lStreamHandle As Integer

    Public Enabled As Boolean = False
    Public sfWetDryMix As Single = 40
    Public sfFeedback As Single = 20
    Public sfLeftDelay As Single = 320
    Public sfRightDelay As Single = 320
    Public slPanDelay As Integer = 0

    Public Sub UpdateFXSettings()
        ' The struct is filled from the fields, copied into a 100-byte unmanaged block and handed
        ' to BASS_FXSetParameters for the current FXHandle. The block is freed right after the
        ' call. It changes the audio only once StreamApplyFX has set FXHandle.
        Dim EchoParams As BASSMain.BASS_DX8_ECHO
        With EchoParams
            .fWetDryMix = Me.sfWetDryMix
            .fFeedback = Me.sfFeedback
            .fLeftDelay = Me.sfLeftDelay
            .fRightDelay = Me.sfRightDelay
            .lPanDelay = Me.slPanDelay
        End With
        Dim lpData As IntPtr
        lpData = Marshal.AllocHGlobal(100)
        Marshal.StructureToPtr(Of BASSMain.BASS_DX8_ECHO)(EchoParams, lpData, True)
        BASSMain.BASS_FXSetParameters(FXHandle, lpData)
        Marshal.FreeHGlobal(lpData)
    End Sub

    Public Sub StreamApplyFX(ByVal StreamHandle As Integer)
        ' FXHandle is an Integer, so comparing it with Nothing tests for zero. A nonzero handle
        ' means an earlier effect exists, and it is removed before a new one is created.
        If FXHandle <> Nothing Then Me.StreamRemoveFX()
        lStreamHandle = StreamHandle

        ' The last argument is the BASS priority, and higher values run first on a channel. Reverb
        ' (1000) therefore runs before delay (500), the EQ bands (100) and the vocal-removal DSP
        ' (10).
        FXHandle = BASSMain.BASS_ChannelSetFX(StreamHandle, BASSMain.BASS_DX8_EFFECT.BASS_FX_DX8_ECHO, 500)
        lStreamHandle = StreamHandle

        ' A new effect starts with its DirectX defaults, so the stored fields are pushed
        ' immediately.
        Me.UpdateFXSettings()
    End Sub

    Public Sub StreamRemoveFX()
        BASSMain.BASS_ChannelRemoveFX(lStreamHandle, FXHandle)
    End Sub

    ''' <summary>
    ''' Unknown elements are ignored, and a missing element leaves that field's current value
    ''' unchanged.
    ''' </summary>
    Public Sub LoadSettings(ByVal xmlObj As System.Xml.XmlTextReader, ByVal EndElementString As String)
        While xmlObj.Read
            If xmlObj.NodeType = Xml.XmlNodeType.Element Then
                Select Case LCase(xmlObj.Name)
                    Case LCase("Enabled") : Me.Enabled = ReadBoolean(xmlObj)
                    Case LCase("sfWetDryMix") : Me.sfWetDryMix = ReadFloat(xmlObj)
                    Case LCase("sfFeedback") : Me.sfFeedback = ReadFloat(xmlObj)
                    Case LCase("sfLeftDelay") : Me.sfLeftDelay = ReadFloat(xmlObj)
                    Case LCase("sfRightDelay") : Me.sfRightDelay = ReadFloat(xmlObj)
                    Case LCase("slPanDelay") : Me.slPanDelay = ReadFloat(xmlObj)
                End Select
            ElseIf xmlObj.NodeType = Xml.XmlNodeType.EndElement Then
                If LCase(xmlObj.Name) = LCase(EndElementString) Then Exit While
            End If
        End While
    End Sub

    Public Sub SaveSettings(ByVal xmlObj As System.Xml.XmlTextWriter)
        ' Values are written as text by implicit conversion and parsed back by ReadBoolean and
        ' ReadFloat in LoadSettings.
        xmlObj.WriteElementString("Enabled", Enabled)
        xmlObj.WriteElementString("sfWetDryMix", sfWetDryMix)
        xmlObj.WriteElementString("sfFeedback", sfFeedback)
        xmlObj.WriteElementString("sfLeftDelay", sfLeftDelay)
        xmlObj.WriteElementString("sfRightDelay", sfRightDelay)
        xmlObj.WriteElementString("slPanDelay", slPanDelay)
    End Sub
End Class

''' <summary>
''' Builds an equalizer from a list of FXParamEQClass bands, each a separate BASS parametric EQ
''' effect. sPresetName chooses the bands: the built-in five-band layout, no bands at all, or the
''' bands from a preset XML file.
''' </summary>
Public Class FXEQClass

    Private FXHandle As Integer
    Private lStreamHandle As Integer

    Private ParamEQs As List(Of FXParamEQClass) = New List(Of FXParamEQClass)

    Public Enabled As Boolean = False
    ''' <summary>
    ''' Set to "- None" in the constructor. A preset with this name, compared case-insensitively, or
    ''' an empty name gives no bands.
    ''' </summary>
    Public ReadOnly EmptyPresetName As String
    Public Const Preset5BandEQName As String = "//default5bands"
    Public sPresetName As String
    ''' <summary>
    ''' Scales the gains read from preset files: each gain is multiplied by sLevel / 6, so the
    ''' default 6 leaves them unchanged.
    ''' </summary>
    Public sLevel As Single = 6
    ''' <summary>
    ''' Chooses the folder that relative preset names are resolved against.
    ''' </summary>
    Public EQType As EQTypeEnum = FXEQClass.EQTypeEnum.Voice

    Public Enum EQTypeEnum
        Music = 0
        Voice = 1
    End Enum

    ''' <summary>
    ''' Rebuilds the whole band list from the preset and reattaches it, so gains set through
    ''' BandGain are replaced by the preset's values, which are 0 for the five-band layout.
    ''' </summary>
    Public Sub UpdateFXSettings()
        StreamApplyFX(lStreamHandle)
    End Sub

    ''' <summary>
    ''' Default property, so eq(2) addresses a band directly. It is valid only for the five-band
    ''' preset, where BandNumber runs 0 to 4 in the order 80, 150, 800, 2000 and 8000 Hz. The setter
    ''' pushes the new gain to that band's live effect without a rebuild. StreamApplyFX is the only
    ''' thing that fills the list, so before that call there is no band at any index.
    ''' </summary>
    Default Public Property BandGain(ByVal BandNumber As Integer) As Single
        Get
            If sPresetName <> Preset5BandEQName Then Throw New Exception("Preset is not 5 band EQ")
            Return Me.ParamEQs(BandNumber).sfGain
        End Get
        Set(ByVal value As Single)
            If sPresetName <> Preset5BandEQName Then Throw New Exception("Preset is not 5 band EQ")
            Me.ParamEQs(BandNumber).sfGain = value
            Me.ParamEQs(BandNumber).UpdateFXSettings()
        End Set
    End Property

    Private Function util_GetPresetsPath() As String
        If EQType = EQTypeEnum.Music Then
            Return My.Settings.FXEqPresetsPathMusic
        Else
            Return My.Settings.FXEqPresetsPathVoice
        End If
    End Function

    Public Sub StreamApplyFX(ByVal StreamHandle As Integer)

        'First: create the collection!
        lStreamHandle = StreamHandle
        ' Rebuilding first detaches the old bands from the channel, so repeated calls do not stack
        ' effects.
        CreateParamEQCollection()

        ' The bands' Enabled stays False, but FXParamEQClass.StreamApplyFX does not check it, so
        ' every band in the list is attached.
        For Each p As FXParamEQClass In ParamEQs
            p.StreamApplyFX(StreamHandle)
        Next
    End Sub

    Public Sub StreamRemoveFX()
        RemoveParamEQs()
    End Sub

    ''' <summary>
    ''' Centres are in Hz, with bandwidths 12, 10, 12, 12 and 24. All gains start flat at 0, and
    ''' sLevel is not applied.
    ''' </summary>
    Private Sub CreateDefault5BandsEQ()
        utilCreateAndAddEQ(80, 12)
        utilCreateAndAddEQ(150, 10)
        utilCreateAndAddEQ(800, 12)
        utilCreateAndAddEQ(2000, 12)
        utilCreateAndAddEQ(8000, 24)
    End Sub
    Private Sub utilCreateAndAddEQ(ByVal CenterBand As Single, ByVal BandwidthST As Single)
        Dim aParamEQ As FXParamEQClass = New FXParamEQClass
        aParamEQ.sfBandwidth = BandwidthST
        aParamEQ.sfCenter = CenterBand
        aParamEQ.sfGain = 0
        ParamEQs.Add(aParamEQ)
    End Sub

    Private Sub CreateParamEQCollection()
        Dim Filename As String
        Dim xmlObj As Xml.XmlTextReader

        ' The band effects must be detached while their objects are still in the list; clearing
        ' the list first would leave them on the channel.
        RemoveParamEQs()
        ParamEQs.Clear()

        If sPresetName = Preset5BandEQName Then
            CreateDefault5BandsEQ()
            Exit Sub
        ElseIf sPresetName = "" Or LCase(sPresetName) = LCase(EmptyPresetName) Then
            Exit Sub
        End If

        Filename = sPresetName
        'Fix the path:
        If InStr(Filename, ":") < 1 Then Filename = UTIL_GetAbsolutePath(util_GetPresetsPath) & "\" & Filename

        'Check if file exists:
        If Dir(Filename) = "" Then Exit Sub

        'Read the file:
        xmlObj = New Xml.XmlTextReader(Filename)
        ' External resources named in the preset file are not resolved.
        xmlObj.XmlResolver = Nothing
        Try
            'Move to "Bands"
            While xmlObj.IsStartElement("Bands") = False And xmlObj.EOF = False
                ' Skips ahead to the Bands start tag. A read error here closes the file and leaves
                ' the list empty.
                Application.DoEvents()
                xmlObj.Read()
            End While
        Catch ex As Exception
            xmlObj.Close()
            Exit Sub
        End Try

        'Read Entries:
        'These entries are empty, with 4 parameters: width="1" centerfreq="80" gain="-7.27272749" index="0"
        While xmlObj.Read()
            ' A band is any element with exactly four attributes; other elements are skipped. The
            ' index attribute is not read, so bands keep the order of the file.
            If xmlObj.NodeType = Xml.XmlNodeType.Element And xmlObj.HasAttributes = True And xmlObj.AttributeCount = 4 Then
                Dim aParamEQ As FXParamEQClass = New FXParamEQClass
                aParamEQ.sfBandwidth = CSng(xmlObj.Item("width"))
                aParamEQ.sfCenter = CSng(xmlObj.Item("centerfreq"))

                ' With the sample entry above, gain -7.27272749 and sLevel 3 give -7.27 × 0.5 ≈
                ' -3.64 before the call to UTIL_FixValue with limits -12 and 12. With sLevel 12
                ' the product is about -14.55.
                aParamEQ.sfGain = UTIL_FixValue(CSng(xmlObj.Item("gain")) * (sLevel / 6), -12, 12)

                ParamEQs.Add(aParamEQ)
            End If
        End While
        xmlObj.Close()

    End Sub

    ''' <summary>
    ''' Detaches every band from its channel but keeps the list; CreateParamEQCollection clears it
    ''' afterwards.
    ''' </summary>
    Private Sub RemoveParamEQs()
        For Each p As FXParamEQClass In ParamEQs
            p.StreamRemoveFX()
        Next
    End Sub

    Public Sub LoadSettings(ByVal xmlObj As System.Xml.XmlTextReader, ByVal EndElementString As String)
        While xmlObj.Read
            If xmlObj.NodeType = Xml.XmlNodeType.Element Then
                Select Case LCase(xmlObj.Name)
                    Case LCase("Enabled") : Me.Enabled = ReadBoolean(xmlObj)
                    Case LCase("sLevel") : Me.sLevel = ReadFloat(xmlObj)
                    ' The text may be a bare file name, which is resolved against the presets
                    ' folder. A path containing a colon is used as is.
                    Case LCase("sPresetName") : Me.sPresetName = xmlObj.ReadString()
                End Select
            ElseIf xmlObj.NodeType = Xml.XmlNodeType.EndElement Then
                If LCase(xmlObj.Name) = LCase(EndElementString) Then Exit While
            End If
        End While
    End Sub
    Public Sub SaveSettings(ByVal xmlObj As System.Xml.XmlTextWriter)
        xmlObj.WriteElementString("Enabled", Enabled)
        xmlObj.WriteElementString("sPresetName", sPresetName)
        xmlObj.WriteElementString("sLevel", sLevel)
    End Sub

    Public Sub New()
        EmptyPresetName = "- None"
    End Sub
End Class
''' <summary>
''' One DirectX 8 parametric EQ band with a centre frequency in Hz, a bandwidth and a gain. It is
''' used alone for bass reduction and in lists by FXEQClass.
''' </summary>
Public Class FXParamEQClass
    Private FXHandle As Integer
    Private lStreamHandle As Integer

    Public Enabled As Boolean = False
    Public sfCenter As Single = 1000
    Public sfBandwidth As Single = 12
    Public sfGain As Single = -3

    Public Sub UpdateFXSettings()
        Dim ParamEQParams As BASSMain.BASS_DX8_PARAMEQ
        With ParamEQParams
            .fCenter = Me.sfCenter
            .fBandwidth = Me.sfBandwidth
            .fGain = Me.sfGain
        End With
        Dim lpData As IntPtr
        lpData = Marshal.AllocHGlobal(100)
        Marshal.StructureToPtr(Of BASSMain.BASS_DX8_PARAMEQ)(ParamEQParams, lpData, True)
        BASSMain.BASS_FXSetParameters(FXHandle, lpData)
        Marshal.FreeHGlobal(lpData)
    End Sub

    Public Sub StreamApplyFX(ByVal StreamHandle As Integer)
        If FXHandle <> Nothing Then Me.StreamRemoveFX()
        lStreamHandle = StreamHandle

        ' Priority 100 places the bands after reverb and delay and before the vocal-removal DSP.
        FXHandle = BASSMain.BASS_ChannelSetFX(StreamHandle, BASSMain.BASS_DX8_EFFECT.BASS_FX_DX8_PARAMEQ, 100)
        lStreamHandle = StreamHandle

        Me.UpdateFXSettings()
    End Sub

    Public Sub StreamRemoveFX()
        BASSMain.BASS_ChannelRemoveFX(lStreamHandle, FXHandle)
    End Sub

    Public Sub LoadSettings(ByVal xmlObj As System.Xml.XmlTextReader, ByVal EndElementString As String)
        While xmlObj.Read
            If xmlObj.NodeType = Xml.XmlNodeType.Element Then
                Select Case LCase(xmlObj.Name)
                    Case LCase("Enabled") : Me.Enabled = ReadBoolean(xmlObj)
                    Case LCase("sfCenter") : Me.sfCenter = ReadFloat(xmlObj)
                    Case LCase("sfBandwidth") : Me.sfBandwidth = ReadFloat(xmlObj)
                    Case LCase("sfGain") : Me.sfGain = ReadFloat(xmlObj)
                End Select
            ElseIf xmlObj.NodeType = Xml.XmlNodeType.EndElement Then
                If LCase(xmlObj.Name) = LCase(EndElementString) Then Exit While
            End If
        End While
    End Sub

    Public Sub SaveSettings(ByVal xmlObj As System.Xml.XmlTextWriter)
        xmlObj.WriteElementString("Enabled", Enabled)
        xmlObj.WriteElementString("sfCenter", sfCenter)
        xmlObj.WriteElementString("sfBandwidth", sfBandwidth)
        xmlObj.WriteElementString("sfGain", sfGain)
    End Sub
End Class
''' <summary>
''' Wraps the DirectX 8 reverb effect; the fields map onto BASS_DX8_REVERB.
''' </summary>
Public Class FXReverbClass
    Private FXHandle As Integer
    Private lStreamHandle As Integer

    Public Enabled As Boolean = False
    Public sfInGain As Single = 0
    Public sfReverbMix As Single = 0
    Public sfReverbTime As Single = 1000
    Public sfHighFreqRTRatio As Single = 0.001F

    Public Sub UpdateFXSettings()
        Dim ReverbParams As BASSMain.BASS_DX8_REVERB
        With ReverbParams
            .fHighFreqRTRatio = Me.sfHighFreqRTRatio
            .fReverbMix = Me.sfReverbMix
            .fReverbTime = Me.sfReverbTime
            .fInGain = Me.sfInGain
        End With
        Dim lpData As IntPtr
        lpData = Marshal.AllocHGlobal(100)
        Marshal.StructureToPtr(Of BASSMain.BASS_DX8_REVERB)(ReverbParams, lpData, True)
        BASSMain.BASS_FXSetParameters(FXHandle, lpData)
        Marshal.FreeHGlobal(lpData)
    End Sub

    ''' <summary>
    ''' Unlike the other effect classes, this one sets lStreamHandle only after creating the effect,
    ''' so this removal uses the channel from the previous call.
    ''' </summary>
    Public Sub StreamApplyFX(ByVal StreamHandle As Integer)
        If FXHandle <> Nothing Then Me.StreamRemoveFX()

        FXHandle = BASSMain.BASS_ChannelSetFX(StreamHandle, BASSMain.BASS_DX8_EFFECT.BASS_FX_DX8_REVERB, 1000)
        lStreamHandle = StreamHandle

        Me.UpdateFXSettings()
    End Sub

    Public Sub StreamRemoveFX()
        BASSMain.BASS_ChannelRemoveFX(lStreamHandle, FXHandle)
    End Sub

    Public Sub LoadSettings(ByVal xmlObj As System.Xml.XmlTextReader, ByVal EndElementString As String)
        While xmlObj.Read
            If xmlObj.NodeType = Xml.XmlNodeType.Element Then
                Select Case LCase(xmlObj.Name)
                    Case LCase("Enabled") : Me.Enabled = ReadBoolean(xmlObj)
                    Case LCase("sfInGain") : Me.sfInGain = ReadFloat(xmlObj)
                    Case LCase("sfReverbMix") : Me.sfReverbMix = ReadFloat(xmlObj)
                    Case LCase("sfReverbTime") : Me.sfReverbTime = ReadFloat(xmlObj)
                    Case LCase("sfHighFreqRTRatio") : Me.sfHighFreqRTRatio = ReadFloat(xmlObj)
                End Select
            ElseIf xmlObj.NodeType = Xml.XmlNodeType.EndElement Then
                If LCase(xmlObj.Name) = LCase(EndElementString) Then Exit While
            End If
        End While
    End Sub

    Public Sub SaveSettings(ByVal xmlObj As System.Xml.XmlTextWriter)
        xmlObj.WriteElementString("Enabled", Enabled)
        xmlObj.WriteElementString("sfInGain", sfInGain)
        xmlObj.WriteElementString("sfReverbMix", sfReverbMix)
        xmlObj.WriteElementString("sfReverbTime", sfReverbTime)
        xmlObj.WriteElementString("sfHighFreqRTRatio", sfHighFreqRTRatio)
    End Sub
End Class

''' <summary>
''' Removes vocals with a DSP callback rather than a DirectX effect. It therefore uses
''' BASS_ChannelSetDSP and BASS_ChannelRemoveDSP, and FXHandle holds a DSP handle.
''' </summary>
Public Class FXVoiceRemovalClass
    Private FXHandle As Integer
    Private lStreamHandle As Integer

    Public Enabled As Boolean = False
    Public sFactor As Single = 0

    Public Sub UpdateFXSettings()
        ' The factor is fixed when the DSP is attached, so a new sFactor takes effect only by
        ' detaching and attaching again.
        StreamRemoveFX() : StreamApplyFX(lStreamHandle)
    End Sub

    Public Sub StreamApplyFX(ByVal StreamHandle As Integer)
        lStreamHandle = StreamHandle

        ' sFactor is scaled by 100 and passed as the DSP's user value, so 0.75 becomes 75. The
        ' callback address comes from gfDLLHeader_managed, and priority 10 places it after every
        ' DirectX effect in this file.
        FXHandle = BASSMain.BASS_ChannelSetDSP(StreamHandle, gfDLLHeader_managed.RemoveVocalsDSP_memaddress, CType(sFactor * 100, IntPtr), 10)
    End Sub

    Public Sub StreamRemoveFX()
        BASSMain.BASS_ChannelRemoveDSP(lStreamHandle, FXHandle)
    End Sub

    Public Sub LoadSettings(ByVal xmlObj As System.Xml.XmlTextReader, ByVal EndElementString As String)
        While xmlObj.Read
            If xmlObj.NodeType = Xml.XmlNodeType.Element Then
                Select Case LCase(xmlObj.Name)
                    Case LCase("Enabled") : Me.Enabled = ReadBoolean(xmlObj)
                    Case LCase("sFactor") : Me.sFactor = ReadFloat(xmlObj)
                End Select
            ElseIf xmlObj.NodeType = Xml.XmlNodeType.EndElement Then
                If LCase(xmlObj.Name) = LCase(EndElementString) Then Exit While
            End If
        End While
    End Sub

    Public Sub SaveSettings(ByVal xmlObj As System.Xml.XmlTextWriter)
        xmlObj.WriteElementString("Enabled", Enabled)
        xmlObj.WriteElementString("sFactor", sFactor)
    End Sub

End Class
