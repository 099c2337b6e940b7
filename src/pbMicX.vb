Option Explicit On

Imports System.Runtime.InteropServices

Partial Friend Class pbMicX
	Inherits System.Windows.Forms.UserControl

	''' <summary>
	''' These parameterless events come from the property setters and the timer; the typed
	''' events below come from Refresh_Renamed and carry the new value.
	''' </summary>
	Event MicGainChange()
	Event MicVolumeChange()
	Event MicMuteChange()
	Event MixerSelectChange()

	''' <summary>
	''' Starts True, so the MicGain, MicMute and MicVolume setters do nothing until the host
	''' calls UnlockChanges.
	''' </summary>
	Private LockChanges As Boolean = True

	Private Const MAXPNAMELEN As Short = 32
	Private Const MIXER_SHORT_NAME_CHARS As Short = 16
	Private Const MIXER_LONG_NAME_CHARS As Short = 64

	Private Const MIXERLINE_COMPONENTTYPE_DST_FIRST As Integer = &H0S
	Private Const MIXERLINE_COMPONENTTYPE_DST_SPEAKERS As Integer = (MIXERLINE_COMPONENTTYPE_DST_FIRST + 4)
	Private Const MIXERLINE_COMPONENTTYPE_SRC_FIRST As Integer = &H1000S
	Private Const MIXERLINE_COMPONENTTYPE_SRC_MICROPHONE As Integer = (MIXERLINE_COMPONENTTYPE_SRC_FIRST + 3)

	Private Const MIXER_GETLINEINFOF_COMPONENTTYPE As Integer = &H3S
	Private Const MIXER_GETLINEINFOF_SOURCE As Integer = &H1S

	Private Const MIXER_GETCONTROLDETAILSF_VALUE As Integer = &H0S
	Private Const MIXER_SETCONTROLDETAILSF_VALUE As Integer = &H0S

	' Use for Windows 95 and for Windows NT 3
	Private Const MIXERCONTROL_CT_CLASS_CUSTOM As Integer = &H0S
	Private Const MIXERCONTROL_CT_UNITS_CUSTOM As Integer = &H0S
	Private Const MIXERCONTROL_CONTROLTYPE_CUSTOM As Integer = (MIXERCONTROL_CT_CLASS_CUSTOM Or MIXERCONTROL_CT_UNITS_CUSTOM)

	' Use for Windows 95 only
	Private Const MIXERCONTROL_CT_CLASS_SWITCH As Integer = &H20000000
	Private Const MIXERCONTROL_CT_SC_SWITCH_BOOLEAN As Integer = &H0S
	Private Const MIXERCONTROL_CT_UNITS_BOOLEAN As Integer = &H10000
	Private Const MIXERCONTROL_CONTROLTYPE_BOOLEAN As Integer = (MIXERCONTROL_CT_CLASS_SWITCH Or MIXERCONTROL_CT_SC_SWITCH_BOOLEAN Or MIXERCONTROL_CT_UNITS_BOOLEAN)
	Private Const MIXERCONTROL_CONTROLTYPE_ONOFF As Integer = (MIXERCONTROL_CONTROLTYPE_BOOLEAN + 1)
	Private Const MIXERCONTROL_CONTROLTYPE_MUTE As Integer = (MIXERCONTROL_CONTROLTYPE_BOOLEAN + 2)
	Private Const MIXERCONTROL_CONTROLTYPE_MONO As Integer = (MIXERCONTROL_CONTROLTYPE_BOOLEAN + 3)
	Private Const MIXERCONTROL_CONTROLTYPE_LOUDNESS As Integer = (MIXERCONTROL_CONTROLTYPE_BOOLEAN + 4)
	Private Const MIXERCONTROL_CONTROLTYPE_STEREOENH As Integer = (MIXERCONTROL_CONTROLTYPE_BOOLEAN + 5)
	Private Const MIXERCONTROL_CT_SC_SWITCH_BUTTON As Integer = &H1000000

	' Use for Windows 95 only
	Private Const MIXERCONTROL_CONTROLTYPE_BUTTON As Integer = (MIXERCONTROL_CT_CLASS_SWITCH Or MIXERCONTROL_CT_SC_SWITCH_BUTTON Or MIXERCONTROL_CT_UNITS_BOOLEAN)

	' Use for Windows 95 only
	Private Const MIXERCONTROL_CT_CLASS_SLIDER As Integer = &H40000000
	Private Const MIXERCONTROL_CT_UNITS_SIGNED As Integer = &H20000
	Private Const MIXERCONTROL_CONTROLTYPE_SLIDER As Integer = (MIXERCONTROL_CT_CLASS_SLIDER Or MIXERCONTROL_CT_UNITS_SIGNED)

	' Use for Windows 95 only
	Private Const MIXERCONTROL_CT_CLASS_FADER As Integer = &H50000000
	Private Const MIXERCONTROL_CT_UNITS_UNSIGNED As Integer = &H30000
	Private Const MIXERCONTROL_CONTROLTYPE_FADER As Integer = (MIXERCONTROL_CT_CLASS_FADER Or MIXERCONTROL_CT_UNITS_UNSIGNED)
	Private Const MIXERCONTROL_CONTROLTYPE_VOLUME As Integer = (MIXERCONTROL_CONTROLTYPE_FADER + 1)

	''' <summary>
	''' Selects how mixerGetLineControls picks controls; only ONEBYTYPE is used here.
	''' </summary>
	Private Enum MGLC
		MIXER_GETLINECONTROLSF_ALL = &H0S
		MIXER_GETLINECONTROLSF_ONEBYID = &H1S
		MIXER_GETLINECONTROLSF_ONEBYTYPE = &H2S
	End Enum


	'Event Declarations:
	Event GainChange As GainChangeEventHandler
	Event MuteChange As MuteChangeEventHandler
	Event VolumeChange As VolumeChangeEventHandler


	Private m_mc As MIXERCAPS
	Private m_mxc_gain As New MIXERCONTROL
	Private m_mxc_mute As New MIXERCONTROL
	Private m_mxc_volume As New MIXERCONTROL
	Private m_mxl As MIXERLINE

	Public Enum pb_MIXER_RETURN_STATE
		Ready = 0
		UnspecifiedDeviceError
		BadDeviceID
		DriverFailedEnable
		DeviceAlreadyAllocated
		DeviceHandleInvalid
		DeviceDriverNotPresent
		MemoryAllocationError
		FunctionNotSupported
		ErrorValueOutOfRange
		InvalidFlag
		InvalidParameter
		HandleIsBusy

		''' <summary>
		''' Values 0 to 12 follow the winmm MMSYSERR numbering, so a raw return code can be cast
		''' straight to this enum. The mixer-specific codes start at 1024, and the next two
		''' members follow as 1025 and 1026.
		''' </summary>
		InvalidLine = &H400S
		InvalidControl
		InvalidValue
	End Enum

	''' <summary>
	''' Holds the same values as pb_MIXER_RETURN_STATE, so casting between the two in GetMicLine
	''' keeps the code unchanged.
	''' </summary>
	Public Enum rec_MIXER_RETURN_STATE
		Ready = 0
		UnspecifiedDeviceError
		BadDeviceID
		DriverFailedEnable
		DeviceAlreadyAllocated
		DeviceHandleInvalid
		DeviceDriverNotPresent
		MemoryAllocationError
		FunctionNotSupported
		ErrorValueOutOfRange
		InvalidFlag
		InvalidParameter
		HandleIsBusy

		InvalidLine = &H400S
		InvalidControl
		InvalidValue
	End Enum

	''' <summary>
	''' 99 is not a mixer value; Refresh_Renamed sets it when no gain control is found on the
	''' microphone line.
	''' </summary>
	Public Enum pb_GAIN_STATE
		Off = 0
		On_Renamed = 1
		No_Gain = 99
	End Enum

	''' <summary>
	''' 99 is not a mixer value; Refresh_Renamed sets it when the line has no mute control.
	''' </summary>
	Public Enum pb_MUTE_STATE
		Off = 0
		On_Renamed = 1
		No_Mute = 99
	End Enum

	''' <summary>
	''' The value is passed as the mixer device ID to mixerOpen and mixerGetDevCaps.
	''' </summary>
	Public Enum pb_MIXER_SELECT
		Mixer_0 = 0
		Mixer_1
		Mixer_2
		Mixer_3
		Mixer_4
	End Enum

	' Default Property Values:
	Const m_def_MicGain As Boolean = False
	Const m_def_MicMute As Boolean = False
	Const m_def_MixerSelect As Short = 0
	Const m_def_MixerState As Short = 0
	'Property Variables:
	Dim m_hMixer As Integer
	Dim m_MicCtrlCount As Integer
	Dim m_MicGain As pb_GAIN_STATE
	Dim m_MicGainLabel As String
	Dim m_MicGainLabelShort As String
	Dim m_MicLabel As String
	Dim m_MicLabelShort As String
	Dim m_MicMute As pb_MUTE_STATE
	Dim m_MicMuteLabel As String
	Dim m_MicMuteLabelShort As String
	Dim m_MicVolume As Integer
	Dim m_MixerName As String
	Dim m_MixerSelect As pb_MIXER_SELECT
	Dim m_MixerState As pb_MIXER_RETURN_STATE

	''' <summary>
	''' Declare statements without Auto marshal as ANSI, so each Char in these ByValArray fields
	''' takes one byte; szPname is 32 bytes, matching MAXPNAMELEN.
	''' </summary>
	<StructLayout(LayoutKind.Sequential)> Friend Structure MIXERCAPS
		Public wMid As Short
		Public wPid As Short
		Public vDriverVersion As Integer
		<VBFixedString(MAXPNAMELEN), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=MAXPNAMELEN)> Public szPname() As Char
		Public fdwSupport As Integer
		Public cDestinations As Integer
	End Structure

	<StructLayout(LayoutKind.Sequential)> Friend Structure MIXERCONTROL
		Public cbStruct As Integer
		Public dwControlID As Integer
		Public dwControlType As Integer
		Public fdwControl As Integer
		Public cMultipleItems As Integer
		<VBFixedString(MIXER_SHORT_NAME_CHARS), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=MIXER_SHORT_NAME_CHARS)> Public szShortName() As Char
		<VBFixedString(MIXER_LONG_NAME_CHARS), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=MIXER_LONG_NAME_CHARS)> Public szName() As Char
		Public lMinimum As Integer
		Public lMaximum As Integer
		' Note: We avoid having a Dynamic array inside a structure.
		'       It actually works, but requires passing an array of
		'       structures instead of just one structure when calling
		'       the mixerGetLineControlsA function.
		<VBFixedArray(9), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Public reserved() As Integer

		Public Sub Initialize()
			' ReDim reserved(9) gives ten elements, indices 0 to 9, matching SizeConst:=10 in
			' the marshalled layout.
			ReDim reserved(9)
		End Sub
	End Structure

	<StructLayout(LayoutKind.Sequential)> Private Structure MIXERCONTROLDETAILS_BOOLEAN
		Public fValue As Integer
	End Structure

	<StructLayout(LayoutKind.Sequential)> Friend Structure MIXERCONTROLDETAILS
		Public cbStruct As Integer
		Public dwControlID As Integer
		Public cChannels As Integer
		Public item As Integer
		Public cbDetails As Integer
		Public paDetails As Integer
	End Structure

	<StructLayout(LayoutKind.Sequential)> Private Structure MIXERCONTROLDETAILS_UNSIGNED
		Public dwValue As Integer
	End Structure

	<StructLayout(LayoutKind.Sequential)> Friend Structure MIXERLINE
		Public cbStruct As Integer
		Public dwDestination As Integer
		Public dwSource As Integer
		Public dwLineID As Integer
		Public fdwLine As Integer
		Public dwUser As Integer
		Public dwComponentType As Integer
		Public cChannels As Integer
		Public cConnections As Integer
		Public cControls As Integer
		<VBFixedString(MIXER_SHORT_NAME_CHARS), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=MIXER_SHORT_NAME_CHARS)> Public szShortName() As Char
		<VBFixedString(MIXER_LONG_NAME_CHARS), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=MIXER_LONG_NAME_CHARS)> Public szName() As Char
		Public dwType As Integer
		Public dwDeviceID As Integer
		Public wMid As Short
		Public wPid As Short
		Public vDriverVersion As Integer
		<VBFixedString(MAXPNAMELEN), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=MAXPNAMELEN)> Public szPname() As Char
	End Structure

	<StructLayout(LayoutKind.Sequential)> Friend Structure MIXERLINECONTROLS
		Public cbStruct As Integer
		Public dwLineID As Integer
		Public dwControl As Integer
		Public cControls As Integer
		Public cbmxctrl As Integer
		Public pamxctrl As Integer
	End Structure




	'Interface Declarations:
	Delegate Sub GainChangeEventHandler(ByVal Sender As System.Object, ByVal e As GainChangeEventArgs)
	Delegate Sub MuteChangeEventHandler(ByVal Sender As System.Object, ByVal e As MuteChangeEventArgs)
	Delegate Sub VolumeChangeEventHandler(ByVal Sender As System.Object, ByVal e As VolumeChangeEventArgs)

	'Data Object Declarations:
	<ProgId("VolumeChangeEventArgs_NET.VolumeChangeEventArgs")> Public NotInheritable Class VolumeChangeEventArgs
		Inherits EventArgs
		Public lVol As Integer
		Public Sub New(ByRef lVol As Integer)
			MyBase.New()
			Me.lVol = lVol
		End Sub
	End Class

	<ProgId("MuteChangeEventArgs_NET.MuteChangeEventArgs")> Public NotInheritable Class MuteChangeEventArgs
		Inherits EventArgs
		Public lMute As Integer
		Public Sub New(ByRef lMute As Integer)
			MyBase.New()
			Me.lMute = lMute
		End Sub
	End Class

	<ProgId("GainChangeEventArgs_NET.GainChangeEventArgs")> Public NotInheritable Class GainChangeEventArgs
		Inherits EventArgs
		Public lGain As Integer
		Public Sub New(ByRef lGain As Integer)
			MyBase.New()
			Me.lGain = lGain
		End Sub
	End Class


	<System.Diagnostics.DebuggerNonUserCode()>
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		' Must follow InitializeComponent, because MixerSelect can enable Timer1, which only
		' exists after the designer code runs.
		UserControl_Initialize()
	End Sub

	Public Property hMixer() As Integer
		Get
			hMixer = m_hMixer
		End Get
		Set(ByVal Value As Integer)
			'----------------------------------------------------------------------------
			'Use this property to return a handle to the sound card
			'mixer capabilities or set the handle of the sound card
			'with which you want to work.  This property can be set
			'only at design time via the Properties window.
			'At run time, it is read only.
			'----------------------------------------------------------------------------

		End Set
	End Property

	Public Property MicCtrlCount() As Integer
		Get
			MicCtrlCount = m_MicCtrlCount
		End Get
		Set(ByVal Value As Integer)
			'----------------------------------------------------------------------------
			'Use this property to break your system Microphone
			'Line controls into several Mic Line choices.  For example: Mic Volume
			'control, Boost mute control, etc.
			'This property can be set only at design time via the Properties window.
			'At run time, it is read only.
			'----------------------------------------------------------------------------

		End Set
	End Property

	Public Property MicGain() As pb_GAIN_STATE
		Get
			MicGain = m_MicGain
		End Get
		Set(ByVal Value As pb_GAIN_STATE)
			'----------------------------------------------------------------------------
			'Use this property to handle your system Microphone
			'boost control.  Set this property at design time via
			'the Properties window or at run time in code.
			'Use this property at run time to turn the microphone
			'boost on and off or check the state of microphone boost.
			'----------------------------------------------------------------------------

			If LockChanges Then
				Exit Property
			End If

			' Errors are swallowed and the event is raised regardless of the outcome. The
			' stored value stands until the next Refresh_Renamed replaces it with what the
			' mixer reports.
			On Error Resume Next
			' Save the propery value to the local private variable.
			m_MicGain = Value
			' Display the updated mic boost status in code.
			SetMicControlValue(CInt(m_MicGain), m_mxc_gain)
			RaiseEvent MicGainChange()
		End Set
	End Property

	Public Property MicGainLabel() As String
		Get
			MicGainLabel = m_MicGainLabel
		End Get
		Set(ByVal Value As String)
			'----------------------------------------------------------------------------
			'Use this property to return the microphone boost label
			'of your sound card.  Return the name to the long name,
			'used primarily for screen real estate.
			'This property can be only read at run time and cannot be set.
			'----------------------------------------------------------------------------

		End Set
	End Property

	Public Property MicGainLabelShort() As String
		Get
			MicGainLabelShort = m_MicGainLabelShort
		End Get
		Set(ByVal Value As String)
			'----------------------------------------------------------------------------
			'Use this property to return the microphone boost label
			'of your sound card.  Return the short name, used primarily
			'for menuing under Windows 95/98.
			'This property can be only read at run time and cannot be set.
			'----------------------------------------------------------------------------

		End Set
	End Property

	Public Property MicLabel() As String
		Get
			MicLabel = m_MicLabel
		End Get
		Set(ByVal Value As String)
			'----------------------------------------------------------------------------
			'Use this property to return the system volume microphone
			'label.  Return the name to the long name, used primarily
			'for screen real estate.
			'This property can be only read at run time and cannot be set.
			'----------------------------------------------------------------------------

		End Set
	End Property

	Public Property MicLabelShort() As String
		Get
			MicLabelShort = m_MicLabelShort
		End Get
		Set(ByVal Value As String)
			'----------------------------------------------------------------------------
			'Use this property to return the system volume microphone
			'label.  Return the short name, used primarily for
			'menuing under Windows 95/98.
			'This property can be only read at run time and cannot be set.
			'----------------------------------------------------------------------------

		End Set
	End Property

	Public Property MicMute() As pb_MUTE_STATE
		Get
			MicMute = m_MicMute
		End Get
		Set(ByVal Value As pb_MUTE_STATE)
			'----------------------------------------------------------------------------
			'Use this property to handle your system Microphone
			'mute control.  Set this property at design time via
			'the Properties window or at run time in code.
			'Use this property at run time to turn the microphone
			'mute on and off or check the state of microphone mute.
			'----------------------------------------------------------------------------

			If LockChanges Then
				Exit Property
			End If

			On Error Resume Next
			' Save the propery value to the local private variable.
			m_MicMute = Value
			' Display the updated mic mute status in code.
			SetMicControlValue(CInt(m_MicMute), m_mxc_mute)
			RaiseEvent MicMuteChange()
		End Set
	End Property

	Public Property MicMuteLabel() As String
		Get
			MicMuteLabel = m_MicMuteLabel
		End Get
		Set(ByVal Value As String)
			'----------------------------------------------------------------------------
			'Use this property to return the microphone mute label
			'of your sound card.  Return the name to the long name,
			'used primarily for screen real estate.
			'This property can be only read at run time and cannot be set.
			'----------------------------------------------------------------------------

		End Set
	End Property

	Public Property MicMuteLabelShort() As String
		Get
			MicMuteLabelShort = m_MicMuteLabelShort
		End Get
		Set(ByVal Value As String)
			'----------------------------------------------------------------------------
			'Use this property to return the microphone mute label
			'of your sound card.  Return the short name, used primarily
			'for menuing under Windows 95/98.
			'This property can be only read at run time and cannot be set.
			'----------------------------------------------------------------------------

		End Set
	End Property

	Public Property MicVolume() As Integer
		Get
			MicVolume = m_MicVolume
		End Get
		Set(ByVal Value As Integer)
			'----------------------------------------------------------------------------
			'Use this property to handle your system Microphone
			'volume control.  Set this property at design time via
			'the Properties window or at run time in code.
			'Use this property at run time to set the level of
			'microphone volume or check the state of the microphone
			'volume.
			'----------------------------------------------------------------------------

			If LockChanges Then
				Exit Property
			End If

			On Error Resume Next
			' Save the propery value to the local private variable.
			m_MicVolume = Value
			' Display the updated mic volume status in code.
			SetMicControlValue(m_MicVolume, m_mxc_volume)
			RaiseEvent MicVolumeChange()
		End Set
	End Property

	Public Property MixerName() As String
		Get
			MixerName = m_MixerName
		End Get
		Set(ByVal Value As String)
			'----------------------------------------------------------------------------
			'Use this property to return the sound card mixer system device name.
			'This property can be only read at run time and cannot be set.
			'----------------------------------------------------------------------------

		End Set
	End Property

	Public Property MixerSelect() As pb_MIXER_SELECT
		Get
			MixerSelect = m_MixerSelect
		End Get
		Set(ByVal Value As pb_MIXER_SELECT)
			'----------------------------------------------------------------------------
			'Use this property to select which mixer device you want to use
			'For all mixers up to 5 (0 to 4). Obviously, the more mixer devices, the less
			'compatibility between those devices and your application. In fact, the
			'best way to take advantage of more than one mixer device is to create a control
			'array of pbMixer user controls.
			'----------------------------------------------------------------------------

			' Save the propery value to the local private variable.
			m_MixerSelect = Value

			' Shutdown existing mixer device.
			If m_hMixer Then
				mixerClose(m_hMixer)
				m_hMixer = 0
			End If

			' Now open a mixer device.
			m_MixerState = CType(mixerOpen(m_hMixer, CInt(m_MixerSelect), 0, 0, 0), pb_MIXER_RETURN_STATE)

			' If successful, initialize the mixer device and start the timer.
			If m_MixerState = pb_MIXER_RETURN_STATE.Ready And m_hMixer Then

				mixerGetDevCaps(CInt(m_MixerSelect), m_mc, Marshal.SizeOf(m_mc))
				' The device name is null-padded to 32 characters; only the text before the
				' first null is kept.
				m_MixerName = Strings.Left(New String(m_mc.szPname), InStr(1, New String(m_mc.szPname), Chr(0)) - 1)

				m_MixerState = GetMicLine(m_mxl)

				If m_MixerState = pb_MIXER_RETURN_STATE.Ready Then
					' The number of controls reported for the microphone line, not the number
					' this control uses.
					m_MicCtrlCount = m_mxl.cControls
					Refresh_Renamed()
					' Polling starts only once a microphone line is found.
					Timer1.Enabled = True
				End If
			Else
				On Error Resume Next
				Timer1.Enabled = False
			End If

			' Raised whether or not the open succeeded; the host should read MixerState to
			' learn the outcome.
			RaiseEvent MixerSelectChange()
		End Set
	End Property

	Public Property MixerState() As pb_MIXER_RETURN_STATE
		Get
			MixerState = m_MixerState
		End Get
		Set(ByVal Value As pb_MIXER_RETURN_STATE)
			'----------------------------------------------------------------------------
			'Use this property to return the state of the last mixer action or request.
			'This property can be only read at run time and cannot be set.
			'----------------------------------------------------------------------------

		End Set
	End Property

	Private Function GetMicLine(ByRef dstMxl As MIXERLINE) As pb_MIXER_RETURN_STATE
		Dim Status As rec_MIXER_RETURN_STATE
		Dim mxl As MIXERLINE
		Dim i As Integer

		' Obtain the source component type "microphone", which tells the
		' total number of audio sources connected to a particular destination
		' of the audio line.
		mxl = New MIXERLINE()
		' mixerGetLineInfo reads cbStruct to learn how large a block it may fill, so it must
		' be set before each call.
		mxl.cbStruct = Marshal.SizeOf(mxl)
		' Looks up the speakers destination by component type first; the microphone is then
		' searched for only among that destination's sources.
		mxl.dwComponentType = MIXERLINE_COMPONENTTYPE_DST_SPEAKERS
		Status = CType(mixerGetLineInfo(m_hMixer, mxl, MIXER_GETLINEINFOF_COMPONENTTYPE), rec_MIXER_RETURN_STATE)
		If Status <> rec_MIXER_RETURN_STATE.Ready Then
			GetMicLine = CType(Status, pb_MIXER_RETURN_STATE)
			Exit Function
		End If

		' Enumerate the audio lines connected to the destination.
		For i = 0 To mxl.cConnections - 1
			' If this is not initialized, the call fails because a pointer
			' is overwritten.
			dstMxl.cbStruct = Marshal.SizeOf(dstMxl)
			dstMxl.dwDestination = mxl.dwDestination
			' Sources are numbered 0 to cConnections - 1 within the destination; on a match
			' dstMxl is left holding that source's line, whose dwLineID is used for every
			' control lookup.
			dstMxl.dwSource = i
			Status = CType(mixerGetLineInfo(m_hMixer, dstMxl, MIXER_GETLINEINFOF_SOURCE), rec_MIXER_RETURN_STATE)
			' Find the microphone.
			If Status = rec_MIXER_RETURN_STATE.Ready Then
				If dstMxl.dwComponentType = MIXERLINE_COMPONENTTYPE_SRC_MICROPHONE Then
					GetMicLine = CType(Status, pb_MIXER_RETURN_STATE)
					Exit Function
				End If
			End If
		Next i
		' No microphone among the destination's sources.
		GetMicLine = pb_MIXER_RETURN_STATE.InvalidLine

	End Function

	Private Function GetMicLineControl(ByRef mxc As MIXERCONTROL, ByVal lLineID As Integer, ByVal ctlType As Integer) As pb_MIXER_RETURN_STATE
		Dim Status As Integer
		Dim mxlc As MIXERLINECONTROLS
		Dim lGlobal As Integer

		mxlc = New MIXERLINECONTROLS()
		mxlc.cbStruct = Marshal.SizeOf(mxlc)
		mxlc.dwLineID = lLineID
		' With MIXER_GETLINECONTROLSF_ONEBYTYPE, dwControl holds the control type, not a
		' control ID.
		mxlc.dwControl = ctlType
		' The buffer is sized for exactly one MIXERCONTROL, which is all a lookup by type
		' returns.
		mxlc.cbmxctrl = Marshal.SizeOf(mxc)

		' Allocate memory with GlobalAlloc() in a "C" like manner.
		lGlobal = GlobalAlloc(&H40S, Marshal.SizeOf(mxc))
		mxlc.pamxctrl = GlobalLock(lGlobal)
		Status = mixerGetLineControls(m_hMixer, mxlc, MGLC.MIXER_GETLINECONTROLSF_ONEBYTYPE)
		If Status = rec_MIXER_RETURN_STATE.Ready Then

			' Copy from a memory pointer to an allocated structure.
			' This assumes there is only one channel.
			mxc = CType(Marshal.PtrToStructure(New System.IntPtr(mxlc.pamxctrl), GetType(MIXERCONTROL)), MIXERCONTROL)
		End If

		' Free the allocated memory.
		GlobalFree(lGlobal)

		' The winmm code is returned unchanged, so callers can compare it with
		' pb_MIXER_RETURN_STATE.Ready.
		GetMicLineControl = CType(Status, pb_MIXER_RETURN_STATE)

	End Function

	Private Function GetMicControlValue(ByRef mxc As MIXERCONTROL) As Integer
		Dim mxcd As MIXERCONTROLDETAILS
		Dim vol As MIXERCONTROLDETAILS_UNSIGNED
		Dim lGlobal As Integer

		mxcd = New MIXERCONTROLDETAILS()
		mxcd.item = 0
		mxcd.dwControlID = mxc.dwControlID
		mxcd.cbStruct = Marshal.SizeOf(mxcd)
		vol = New MIXERCONTROLDETAILS_UNSIGNED()
		mxcd.cbDetails = Marshal.SizeOf(vol)
		lGlobal = GlobalAlloc(&H40S, Marshal.SizeOf(vol))
		mxcd.paDetails = GlobalLock(lGlobal)
		' One channel with item 0 reads or writes a single value shared by all channels, so
		' one MIXERCONTROLDETAILS_UNSIGNED is enough. Boolean mute and boost controls use the
		' same 4-byte layout.
		mxcd.cChannels = 1

		' The result goes into m_MixerState, so MixerState always reflects the last mixer
		' call.
		m_MixerState = CType(mixerGetControlDetails(m_hMixer, mxcd, MIXER_GETCONTROLDETAILSF_VALUE), pb_MIXER_RETURN_STATE)
		vol = CType(Marshal.PtrToStructure(New System.IntPtr(mxcd.paDetails), GetType(MIXERCONTROLDETAILS_UNSIGNED)), MIXERCONTROLDETAILS_UNSIGNED)
		GlobalFree(lGlobal)

		' The value is returned as its absolute value.
		GetMicControlValue = Math.Abs(vol.dwValue)

	End Function

	Private Function SetMicControlValue(ByVal lValue As Integer, ByRef mxc As MIXERCONTROL) As Boolean
		Dim mxcd As MIXERCONTROLDETAILS
		Dim vol As MIXERCONTROLDETAILS_UNSIGNED
		Dim lGlobal As Integer

		mxcd = New MIXERCONTROLDETAILS()
		mxcd.item = 0
		mxcd.dwControlID = mxc.dwControlID
		mxcd.cbStruct = Marshal.SizeOf(mxcd)
		vol = New MIXERCONTROLDETAILS_UNSIGNED()
		mxcd.cbDetails = Marshal.SizeOf(vol)
		lGlobal = GlobalAlloc(&H40S, Marshal.SizeOf(vol))
		mxcd.paDetails = GlobalLock(lGlobal)
		mxcd.cChannels = 1
		' The enum value is written as the raw control value, so Off is 0 and On_Renamed is 1.
		vol.dwValue = lValue
		Marshal.StructureToPtr(vol, New System.IntPtr(mxcd.paDetails), True)

		m_MixerState = CType(mixerSetControlDetails(m_hMixer, mxcd, MIXER_SETCONTROLDETAILSF_VALUE), pb_MIXER_RETURN_STATE)
		GlobalFree(lGlobal)
		' Reads the property, which returns m_MixerState as set just above; the function is
		' left at its default of False unless the set call succeeded.
		If MixerState = pb_MIXER_RETURN_STATE.Ready Then
			SetMicControlValue = True
		End If

	End Function

	''' <summary>
	''' Maps a control type to its constant name for display. CUSTOM is 0, so a zero type reads
	''' as CUSTOM, and unlisted types give "UNKNOWN".
	''' </summary>
	Private Function GetControlType(ByRef lType As Integer) As String

		Select Case lType
			Case MIXERCONTROL_CONTROLTYPE_CUSTOM : GetControlType = "MIXERCONTROL_CONTROLTYPE_CUSTOM"
			Case MIXERCONTROL_CONTROLTYPE_BOOLEAN : GetControlType = "MIXERCONTROL_CONTROLTYPE_BOOLEAN"
			Case MIXERCONTROL_CONTROLTYPE_ONOFF : GetControlType = "MIXERCONTROL_CONTROLTYPE_ONOFF"
			Case MIXERCONTROL_CONTROLTYPE_MUTE : GetControlType = "MIXERCONTROL_CONTROLTYPE_MUTE"
			Case MIXERCONTROL_CONTROLTYPE_MONO : GetControlType = "MIXERCONTROL_CONTROLTYPE_MONO"
			Case MIXERCONTROL_CONTROLTYPE_LOUDNESS : GetControlType = "MIXERCONTROL_CONTROLTYPE_LOUDNESS"
			Case MIXERCONTROL_CONTROLTYPE_STEREOENH : GetControlType = "MIXERCONTROL_CONTROLTYPE_STEREOENH"
			Case MIXERCONTROL_CONTROLTYPE_BUTTON : GetControlType = "MIXERCONTROL_CONTROLTYPE_BUTTON"
			Case MIXERCONTROL_CONTROLTYPE_SLIDER : GetControlType = "MIXERCONTROL_CONTROLTYPE_SLIDER"
			Case MIXERCONTROL_CONTROLTYPE_FADER : GetControlType = "MIXERCONTROL_CONTROLTYPE_FADER"
			Case MIXERCONTROL_CONTROLTYPE_VOLUME : GetControlType = "MIXERCONTROL_CONTROLTYPE_VOLUME"
			Case Else : GetControlType = "UNKNOWN"
		End Select

	End Function

	Private Sub Refresh_Renamed()
		Dim i As Integer
		Dim CtrlType As Object
		Dim m As Integer
		Dim g As Integer
		Dim v As Integer

		' Candidate boost control types, tried in this order; the first type the line reports
		' is used as the gain control.
		CtrlType = New Object() {MIXERCONTROL_CONTROLTYPE_LOUDNESS, MIXERCONTROL_CONTROLTYPE_ONOFF, MIXERCONTROL_CONTROLTYPE_BOOLEAN, MIXERCONTROL_CONTROLTYPE_BUTTON}

		' Old values are captured here, before any control is re-read.
		m = CInt(m_MicMute)
		g = CInt(m_MicGain)
		v = m_MicVolume

		' First, adjust the microphone volume level, label and status.
		m_MixerState = GetMicLineControl(m_mxc_volume, m_mxl.dwLineID, MIXERCONTROL_CONTROLTYPE_VOLUME)
		If m_MixerState = pb_MIXER_RETURN_STATE.Ready Then
			' Update to grab the microphone volume level.
			m_MicVolume = GetMicControlValue(m_mxc_volume)
			' The long name is cut at its first null; the short name below keeps its full 16
			' characters, including any nulls.
			m_MicLabel = TrimNulls(m_mxc_volume.szName)
			m_MicLabelShort = New String(m_mxc_volume.szShortName)
		End If

		' Second, adjust the microphone mute label and status.
		m_MixerState = GetMicLineControl(m_mxc_mute, m_mxl.dwLineID, MIXERCONTROL_CONTROLTYPE_MUTE)
		If m_MixerState = pb_MIXER_RETURN_STATE.Ready Then
			' Update to grab the Microphone mute status.
			m_MicMute = CType(GetMicControlValue(m_mxc_mute), pb_MUTE_STATE)
			m_MicMuteLabel = TrimNulls(m_mxc_mute.szName)
			m_MicMuteLabelShort = New String(m_mxc_mute.szShortName)
		Else
			' No mute control on this line; 99 marks it so the host can hide the mute option.
			m_MicMute = pb_MUTE_STATE.No_Mute
		End If

		' Getting a bit trickier now.  Loop through until we find the gain control type.
		' First the first available gain control.
		For i = 0 To UBound(CtrlType)
			m_MixerState = GetMicLineControl(m_mxc_gain, m_mxl.dwLineID, CtrlType(i))
			If m_MixerState = pb_MIXER_RETURN_STATE.Ready Then
				' Finally, update to grab the boost status.
				m_MicGain = CType(GetMicControlValue(m_mxc_gain), pb_GAIN_STATE)
				m_MicGainLabel = TrimNulls(m_mxc_gain.szName)
				m_MicGainLabelShort = New String(m_mxc_gain.szShortName)
				Exit For
			Else
				' Set on each miss and overwritten on the first hit, so it stays No_Gain only
				' when none of the four types exists.
				m_MicGain = pb_GAIN_STATE.No_Gain
			End If
		Next i

		' Compared against the values captured before the refresh, so the typed events fire
		' only on a real change and carry the new value.
		If m <> CInt(m_MicMute) Then
			RaiseEvent MuteChange(Me, New MuteChangeEventArgs(m_MicMute))
		End If
		If g <> CInt(m_MicGain) Then
			RaiseEvent GainChange(Me, New GainChangeEventArgs(m_MicGain))
		End If
		If v <> m_MicVolume Then
			RaiseEvent VolumeChange(Me, New VolumeChangeEventArgs(m_MicVolume))
		End If

	End Sub

	''' <summary>
	''' Returns the text before the first null character.
	''' </summary>
	Public Function TrimNulls(ByRef sString As String) As String
		TrimNulls = Strings.Left(sString, InStr(1, sString, Chr(0)) - 1)
	End Function

	''' <summary>
	''' Fires every 50 ms and re-reads all three controls each time. Refresh_Renamed raises the
	''' typed events, and this handler then raises the parameterless mute and volume events for
	''' the same changes; gain changes get only the typed event here.
	''' </summary>
	Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick

		Dim m As Integer
		Dim v As Integer

		m = CInt(m_MicMute)
		v = m_MicVolume

		' Since Microphone volume and Microphone mute can change without
		' the Microphone Volume's being used, you must periodically
		' check the Microphone volume status using a timer.
		Refresh_Renamed()

		If m <> CInt(m_MicMute) Then
			RaiseEvent MicMuteChange()
		End If
		If v <> m_MicVolume Then
			RaiseEvent MicVolumeChange()
		End If

	End Sub

	Private Sub UserControl_Initialize() Handles Me.ControlAdded

		' Each structure needs its reserved array in place before it is marshalled.
		m_mxc_gain.Initialize()
		m_mxc_mute.Initialize()
		m_mxc_volume.Initialize()

		' Default to mixer zero.
		MixerSelect = pb_MIXER_SELECT.Mixer_0

		' Update mixer controls and don't start timer until a mixer is selected.
		Refresh_Renamed()

	End Sub

	Private Sub pbMicX_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize

	End Sub

	''' <summary>
	''' Runs from Dispose as well, so the mixer handle is closed and polling stops when the
	''' control is disposed.
	''' </summary>
	Private Sub UserControl_Terminate() Handles Me.ControlRemoved

		' Shutdown existing mixer device.
		If m_hMixer <> 0 Then
			mixerClose(m_hMixer)
		End If
		' Halt mic volume change check.
		Timer1.Enabled = False

	End Sub

	''' <summary>
	''' Must be called before the volume, mute and boost setters take effect.
	''' </summary>
	Public Sub UnlockChanges()

		LockChanges = False

	End Sub

End Class
