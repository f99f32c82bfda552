' Reads and changes Windows mixer line controls, such as a line's volume or mute switch, through
' the winmm mixer functions declared here. GetVolumeControl does the lookups in a chain: from a
' line's component type to its line ID, then to one control of a requested type, then to that
' control's current value. SetVolumeControl and SetControlValue write a new value to a control
' found that way. The line-level helpers each open mixer device 0, run the lookup and an optional
' write, and close the handle again. The Out* helpers keep that handle in
' PRISAREN_MAIN.MixerNumber, while the two mute checks use a local one. The buffers the driver
' fills or reads are unmanaged memory allocated and freed within the same call.
Option Explicit On

Imports System.Runtime.InteropServices

Public Class MixerControl
#Region "Constants"

    ''' <summary>
    ''' Every mixer call in the class counts as successful only when it returns this value, so any
    ''' nonzero code, whatever it means, is handled as a failure.
    ''' </summary>
    Public Const MMSYSERR_NOERROR As Integer = 0
    Public Const MAXPNAMELEN As Integer = 32
    Public Const MMSYSERR_BASE As Integer = 0
    Public Const MIXER_LONG_NAME_CHARS As Integer = 64
    Public Const MIXER_SHORT_NAME_CHARS As Integer = 16
    Public Const MIXER_GETCONTROLDETAILSF_LISTTEXT As Integer = 1
    Public Const MIXER_GETCONTROLDETAILSF_QUERYMASK As Integer = 15
    Public Const MIXER_GETCONTROLDETAILSF_VALUE As Long = 0
    ''' <summary>
    ''' GetVolumeControl passes this flag so mixerGetLineInfoA finds the first line whose
    ''' dwComponentType matches, instead of looking a line up by destination index, source index or
    ''' line ID.
    ''' </summary>
    Public Const MIXER_GETLINEINFOF_COMPONENTTYPE As Long = 3
    Public Const MIXER_GETLINEINFOF_DESTINATION As Integer = 0
    Public Const MIXER_GETLINEINFOF_LINEID As Integer = 2
    Public Const MIXER_GETLINEINFOF_QUERYMASK As Integer = 15
    Public Const MIXER_GETLINEINFOF_SOURCE As Integer = 1
    Public Const MIXER_GETLINEINFOF_TARGETTYPE As Integer = 4
    Public Const MIXER_GETLINECONTROLSF_QUERYMASK As Integer = 15
    ''' <summary>
    ''' With this flag mixerGetLineControlsA returns the first control of the type placed in
    ''' MIXERLINECONTROLS.dwControl, so the receiving buffer only needs room for one MIXERCONTROL.
    ''' </summary>
    Public Const MIXER_GETLINECONTROLSF_ONEBYTYPE As Integer = 2
    Public Const MIXER_GETLINECONTROLSF_ONEBYID As Integer = 1
    Public Const MIXER_GETLINECONTROLSF_ALL As Integer = 0
    Public Const MIXER_OBJECTF_WAVEOUT As Integer = 268435456
    Public Const MIXER_OBJECTF_WAVEIN As Integer = 536870912
    ''' <summary>
    ''' Every mixerOpen call here passes this zero flag, so the device argument is read as a mixer
    ''' index, and each of them passes index 0.
    ''' </summary>
    Public Const MIXER_OBJECTF_MIXER As Integer = 0
    Public Const MIXER_OBJECTF_MIDIOUT As Integer = 805306368
    Public Const MIXER_OBJECTF_MIDIIN As Integer = 1073741824
    Public Const MIXER_OBJECTF_HANDLE As Integer = &H80000000
    Public Const MIXER_OBJECTF_AUX As Integer = 1342177280
    ''' <summary>
    ''' The handle variants are the device-kind bits ORed with MIXER_OBJECTF_HANDLE: &amp;H80000000
    ''' OR &amp;H10000000 (268435456, MIXER_OBJECTF_WAVEOUT) gives &amp;H90000000.
    ''' </summary>
    Public Const MIXER_OBJECTF_HWAVEOUT As Integer = &H90000000
    Public Const MIXER_OBJECTF_HWAVEIN As Integer = &HA0000000
    Public Const MIXER_OBJECTF_HMIXER As Integer = &H80000000
    Public Const MIXER_OBJECTF_HMIDIOUT As Integer = &HB0000000
    Public Const MIXER_OBJECTF_HMIDIIN As Integer = &HC0000000
    Public Const MIXER_SETCONTROLDETAILSF_VALUE As Integer = 0
    Public Const MIXERCONTROL_CONTROLF_UNIFORM As Integer = 1
    Public Const MIXERCONTROL_CONTROLF_MULTIPLE As Integer = 2
    Public Const MIXERCONTROL_CONTROLF_DISABLED As Integer = &H80000000
    ''' <summary>
    ''' A control type packs bit fields: the class in the top four bits (this mask), the subclass in
    ''' the next four (251658240 is &amp;H0F000000), the units in the next eight (16711680 is
    ''' &amp;H00FF0000), and a small index in the low bits.
    ''' </summary>
    Public Const MIXERCONTROL_CT_CLASS_MASK As Integer = &HF0000000
    Public Const MIXERCONTROL_CT_CLASS_CUSTOM As Integer = 0
    Public Const MIXERCONTROL_CT_CLASS_METER As Integer = 268435456
    Public Const MIXERCONTROL_CT_CLASS_SWITCH As Integer = 536870912
    Public Const MIXERCONTROL_CT_CLASS_NUMBER As Integer = 805306368
    Public Const MIXERCONTROL_CT_CLASS_SLIDER As Integer = 1073741824
    Public Const MIXERCONTROL_CT_CLASS_FADER As Integer = 1342177280
    Public Const MIXERCONTROL_CT_CLASS_TIME As Integer = 1610612736
    Public Const MIXERCONTROL_CT_CLASS_LIST As Integer = 1879048192
    Public Const MIXERCONTROL_CT_SUBCLASS_MASK As Integer = 251658240
    Public Const MIXERCONTROL_CT_SC_SWITCH_BOOLEAN As Integer = 0
    Public Const MIXERCONTROL_CT_SC_SWITCH_BUTTON As Integer = 16777216
    Public Const MIXERCONTROL_CT_SC_METER_POLLED As Integer = 0
    Public Const MIXERCONTROL_CT_SC_TIME_MICROSECS As Integer = 0
    Public Const MIXERCONTROL_CT_SC_TIME_MILLISECS As Integer = 16777216
    Public Const MIXERCONTROL_CT_SC_LIST_SINGLE As Integer = 0
    Public Const MIXERCONTROL_CT_SC_LIST_MULTIPLE As Integer = 16777216
    Public Const MIXERCONTROL_CT_UNITS_MASK As Integer = 16711680
    Public Const MIXERCONTROL_CT_UNITS_CUSTOM As Integer = 0
    Public Const MIXERCONTROL_CT_UNITS_BOOLEAN As Integer = 65536
    Public Const MIXERCONTROL_CT_UNITS_SIGNED As Integer = 131072
    Public Const MIXERCONTROL_CT_UNITS_UNSIGNED As Integer = 196608
    Public Const MIXERCONTROL_CT_UNITS_DECIBELS As Integer = 262144
    Public Const MIXERCONTROL_CT_UNITS_PERCENT As Integer = 327680
    Public Const MIXERCONTROL_CONTROLTYPE_CUSTOM As Integer = 0
    Public Const MIXERCONTROL_CONTROLTYPE_BOOLEANMETER As Integer = 268500992
    Public Const MIXERCONTROL_CONTROLTYPE_SIGNEDMETER As Integer = 268566528
    Public Const MIXERCONTROL_CONTROLTYPE_PEAKMETER As Integer = 268566529
    Public Const MIXERCONTROL_CONTROLTYPE_UNSIGNEDMETER As Integer = 268632064
    Public Const MIXERCONTROL_CONTROLTYPE_BOOLEAN As Integer = 536936448
    Public Const MIXERCONTROL_CONTROLTYPE_ONOFF As Integer = 536936449
    ''' <summary>
    ''' Built from those fields: MIXERCONTROL_CT_CLASS_SWITCH 536870912 plus
    ''' MIXERCONTROL_CT_UNITS_BOOLEAN 65536 gives MIXERCONTROL_CONTROLTYPE_BOOLEAN 536936448, and
    ''' index 2 makes 536936450.
    ''' </summary>
    Public Const MIXERCONTROL_CONTROLTYPE_MUTE As Integer = 536936450
    Public Const MIXERCONTROL_CONTROLTYPE_MONO As Integer = 536936451
    Public Const MIXERCONTROL_CONTROLTYPE_LOUDNESS As Integer = 536936452
    Public Const MIXERCONTROL_CONTROLTYPE_STEREOENH As Integer = 536936453
    Public Const MIXERCONTROL_CONTROLTYPE_BUTTON As Integer = 553713664
    Public Const MIXERCONTROL_CONTROLTYPE_DECIBELS As Integer = 805568512
    Public Const MIXERCONTROL_CONTROLTYPE_SIGNED As Integer = 805437440
    Public Const MIXERCONTROL_CONTROLTYPE_UNSIGNED As Integer = 805502976
    Public Const MIXERCONTROL_CONTROLTYPE_PERCENT As Integer = 805634048
    Public Const MIXERCONTROL_CONTROLTYPE_SLIDER As Integer = 1073872896
    Public Const MIXERCONTROL_CONTROLTYPE_PAN As Integer = 1073872897
    Public Const MIXERCONTROL_CONTROLTYPE_QSOUNDPAN As Integer = 1073872898
    Public Const MIXERCONTROL_CONTROLTYPE_FADER As Integer = 1342373888
    ''' <summary>
    ''' Likewise MIXERCONTROL_CT_CLASS_FADER 1342177280 plus MIXERCONTROL_CT_UNITS_UNSIGNED 196608
    ''' gives the fader base 1342373888, and index 1 makes 1342373889. This is the type GetOutVolume
    ''' and SetOutVolume look for.
    ''' </summary>
    Public Const MIXERCONTROL_CONTROLTYPE_VOLUME As Integer = 1342373889
    Public Const MIXERCONTROL_CONTROLTYPE_BASS As Integer = 1342373890
    Public Const MIXERCONTROL_CONTROLTYPE_TREBLE As Integer = 1342373891
    Public Const MIXERCONTROL_CONTROLTYPE_EQUALIZER As Integer = 1342373892
    Public Const MIXERCONTROL_CONTROLTYPE_SINGLESELECT As Integer = 1879113728
    Public Const MIXERCONTROL_CONTROLTYPE_MUX As Integer = 1879113729
    Public Const MIXERCONTROL_CONTROLTYPE_MULTIPLESELECT As Integer = 1895890944
    Public Const MIXERCONTROL_CONTROLTYPE_MIXER As Integer = 1895890945
    Public Const MIXERCONTROL_CONTROLTYPE_MICROTIME As Integer = 1610809344
    Public Const MIXERCONTROL_CONTROLTYPE_MILLITIME As Integer = 1627586560
    ''' <summary>
    ''' Destination types run from 0 to 8 and source types start at 4096, so the two ranges do not
    ''' overlap and GetVolumeControl can take either kind in componentType. IsMasterMuteFunction
    ''' uses MIXERLINE_COMPONENTTYPE_DST_SPEAKERS, which is 4.
    ''' </summary>
    Public Const MIXERLINE_COMPONENTTYPE_DST_FIRST As Integer = 0
    Public Const MIXERLINE_COMPONENTTYPE_DST_UNDEFINED As Integer = 0
    Public Const MIXERLINE_COMPONENTTYPE_DST_DIGITAL As Integer = 1
    Public Const MIXERLINE_COMPONENTTYPE_DST_LINE As Integer = 2
    Public Const MIXERLINE_COMPONENTTYPE_DST_MONITOR As Integer = 3
    Public Const MIXERLINE_COMPONENTTYPE_DST_SPEAKERS As Integer = 4
    Public Const MIXERLINE_COMPONENTTYPE_DST_HEADPHONES As Integer = 5
    Public Const MIXERLINE_COMPONENTTYPE_DST_TELEPHONE As Integer = 6
    Public Const MIXERLINE_COMPONENTTYPE_DST_WAVEIN As Integer = 7
    Public Const MIXERLINE_COMPONENTTYPE_DST_VOICEIN As Integer = 8
    Public Const MIXERLINE_COMPONENTTYPE_DST_LAST As Integer = 8
    Public Const MIXERLINE_COMPONENTTYPE_SRC_FIRST As Integer = 4096
    Public Const MIXERLINE_COMPONENTTYPE_SRC_UNDEFINED As Integer = 4096
    Public Const MIXERLINE_COMPONENTTYPE_SRC_DIGITAL As Integer = 4097
    Public Const MIXERLINE_COMPONENTTYPE_SRC_LINE As Integer = 4098
    Public Const MIXERLINE_COMPONENTTYPE_SRC_MICROPHONE As Integer = 4099
    Public Const MIXERLINE_COMPONENTTYPE_SRC_SYNTHESIZER As Integer = 4100
    Public Const MIXERLINE_COMPONENTTYPE_SRC_COMPACTDISC As Integer = 4101
    Public Const MIXERLINE_COMPONENTTYPE_SRC_TELEPHONE As Integer = 4102
    Public Const MIXERLINE_COMPONENTTYPE_SRC_PCSPEAKER As Integer = 4103
    Public Const MIXERLINE_COMPONENTTYPE_SRC_WAVEOUT As Integer = 4104
    Public Const MIXERLINE_COMPONENTTYPE_SRC_AUXILIARY As Integer = 4105
    Public Const MIXERLINE_COMPONENTTYPE_SRC_ANALOG As Integer = 4106
    Public Const MIXERLINE_COMPONENTTYPE_SRC_LAST As Integer = 4106
    Public Const MIXERLINE_LINEF_ACTIVE As Integer = 1
    Public Const MIXERLINE_LINEF_DISCONNECTED As Integer = 32768
    ''' <summary>
    ''' The source flag is the sign bit, so an Integer fdwLine with this flag set reads as negative.
    ''' </summary>
    Public Const MIXERLINE_LINEF_SOURCE As Integer = &H80000000
    Public Const MIXERLINE_TARGETTYPE_AUX As Integer = 5
    Public Const MIXERLINE_TARGETTYPE_MIDIIN As Integer = 4
    Public Const MIXERLINE_TARGETTYPE_MIDIOUT As Integer = 3
    Public Const MIXERLINE_TARGETTYPE_UNDEFINED As Integer = 0
    Public Const MIXERLINE_TARGETTYPE_WAVEIN As Integer = 2
    Public Const MIXERLINE_TARGETTYPE_WAVEOUT As Integer = 1
#End Region

#Region "Enumerations"

    ''' <summary>
    ''' Members after the first count up by one from 0, so MMSYSERR_NODRIVERCB is 20, the same value
    ''' as MMSYSERR_LASTERROR. The methods below compare their return codes with the Integer
    ''' constant MMSYSERR_NOERROR, not with this enum.
    ''' </summary>
    Public Enum MMRESULT As Integer
        MMSYSERR_NOERROR = 0
        MMSYSERR_ERROR
        MMSYSERR_BADDEVICEID
        MMSYSERR_NOTENABLED
        MMSYSERR_ALLOCATED
        MMSYSERR_INVALHANDLE
        MMSYSERR_NODRIVER
        MMSYSERR_NOMEM
        MMSYSERR_NOTSUPPORTED
        MMSYSERR_BADERRNUM
        MMSYSERR_INVALFLAG
        MMSYSERR_INVALPARAM
        MMSYSERR_HANDLEBUSY
        MMSYSERR_INVALIDALIAS
        MMSYSERR_BADDB
        MMSYSERR_KEYNOTFOUND
        MMSYSERR_READERROR
        MMSYSERR_WRITEERROR
        MMSYSERR_DELETEERROR
        MMSYSERR_VALNOTFOUND
        MMSYSERR_NODRIVERCB
        MMSYSERR_LASTERROR = 20
    End Enum

    Public Enum MUTE_CONTROL
        SPEAKER_MUTE = 7
        LINEIN_MUTE = 8
        MICROPHONE_MUTE = 9
        SYNTHESIZER_MUTE = 10
        COMPACTDISC_MUTE = 11
        WAVEOUT_MUTE = 12
        AUXILIARY_MUTE = 13
    End Enum
#End Region

#Region "Structures"

    '''<summary>
    '''MIXERCAPS structure
    '''</summary>
    Public Structure MIXERCAPS

        Public wMid As Integer

        Public wPid As Integer

        Public vDriverVersion As Integer

        ''' <summary>
        ''' ByValTStr stores the name inline as a fixed 32-character field rather than as a pointer.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=MAXPNAMELEN)> _
        Public szPname As String

        Public fdwSupport As Integer

        Public cDestinations As Integer
    End Structure

    '''<summary>
    '''MIXERCONTROL structure
    '''</summary>
    Public Structure MIXERCONTROL
        <FieldOffset(0)> Public cbStruct As Integer
        <FieldOffset(4)> Public dwControlID As Integer
        <FieldOffset(8)> Public dwControlType As Integer
        <FieldOffset(12)> Public fdwControl As Integer
        <FieldOffset(16)> Public cMultipleItems As Integer
        ''' <summary>
        ''' The names are inline character arrays sized in bytes for the ANSI mixer functions. The
        ''' short name fills offsets 20 to 35 and the long name fills 36 to 99, so lMinimum starts
        ''' at 100.
        ''' </summary>
        <FieldOffset(20), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=MIXER_SHORT_NAME_CHARS)> Public szShortName As String
        <FieldOffset(36), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=MIXER_LONG_NAME_CHARS)> Public szName As String
        ''' <summary>
        ''' These two fields give the range of the control's value. SetControlValue scales and
        ''' clamps its input against them.
        ''' </summary>
        <FieldOffset(100)> Public lMinimum As Integer
        <FieldOffset(104)> Public lMaximum As Integer
        ''' <summary>
        ''' SizeConst 10 + 1 gives 11 Integers, which fill bytes 108 through 151.
        ''' </summary>
        <FieldOffset(108), MarshalAs(UnmanagedType.ByValArray, SizeConst:=10 + 1, ArraySubType:=UnmanagedType.AsAny)> Public reserved As Integer()
    End Structure

    ' The MIXERLINE members dwLineID, dwSource,
    ' and fdwLine are returned by the mixer device driver.
    ' They should not be altered by an application. If a
    ' control does not apply to one of the source line
    ' components, the corresponding member is zero.
    Private Structure MIXERLINE
        ''' <summary>
        ''' GetVolumeControl fills cbStruct and dwComponentType as inputs before the call. dwLineID
        ''' is the output it reads back to ask for that line's controls.
        ''' </summary>
        <FieldOffset(0)> Public cbStruct As Integer
        <FieldOffset(4)> Public dwDestination As Integer
        <FieldOffset(8)> Public dwSource As Integer
        <FieldOffset(12)> Public dwLineID As Integer
        <FieldOffset(16)> Public fdwLine As Integer
        <FieldOffset(20)> Public dwUser As Integer
        <FieldOffset(24)> Public dwComponentType As Integer
        <FieldOffset(28)> Public cChannels As Integer
        <FieldOffset(32)> Public cConnections As Integer
        <FieldOffset(36)> Public cControls As Integer
        <FieldOffset(40), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=MIXER_SHORT_NAME_CHARS)> Public szShortName As String
        <FieldOffset(56), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=MIXER_LONG_NAME_CHARS)> Public szName As String
        <FieldOffset(120)> Public dwType As Integer
        <FieldOffset(124)> Public dwDeviceID As Integer
        <FieldOffset(128)> Public wMid As Integer
        <FieldOffset(132)> Public wPid As Integer
        <FieldOffset(136)> Public vDriverVersion As Integer
        <FieldOffset(168), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=MAXPNAMELEN)> Public szPname As String
    End Structure

    '''<summary>
    '''MIXERCONTROLDETAILS structure
    '''</summary>
    Private Structure MIXERCONTROLDETAILS

        <FieldOffset(0)> Public cbStruct As Integer

        <FieldOffset(4)> Public dwControlID As Integer

        <FieldOffset(8)> Public cChannels As Integer

        <FieldOffset(12)> Public item As Integer

        <FieldOffset(16)> Public cbDetails As Integer

        ''' <summary>
        ''' This points to unmanaged memory the caller allocates. The driver reads or writes the
        ''' control value there during the call, so the block must stay allocated until the call
        ''' returns and be freed afterwards.
        ''' </summary>
        <FieldOffset(20)> Public paDetails As IntPtr
    End Structure

    Private Structure MIXERCONTROLDETAILS_1
        <FieldOffset(0)> Public cbStruct As Long
        <FieldOffset(4)> Public dwControlID As Long
        <FieldOffset(8)> Public cChannels As Long
        <FieldOffset(12)> Public item As Long
        <FieldOffset(16)> Public cbDetails As Long
        <FieldOffset(20)> Public paDetails As Long
    End Structure

    '''<summary>
    '''MIXERCONTROLDETAILS_UNSIGNED structure
    '''</summary>
    Private Structure MIXERCONTROLDETAILS_UNSIGNED
        ''' <summary>
        ''' One 4-byte value serves both volume levels and the 0/1 state of a mute switch.
        ''' </summary>
        <FieldOffset(0)> Public dwValue As Integer
    End Structure

    '''<summary>
    '''MIXERLINECONTROLS structure
    '''</summary>
    Private Structure MIXERLINECONTROLS
        ''' <summary>
        ''' GetVolumeControl fills this with the line ID from MIXERLINE, the wanted control type in
        ''' dwControl, a count of 1, and a buffer of cbmxctrl bytes at pamxctrl that receives the
        ''' control.
        ''' </summary>
        <FieldOffset(0)> Public cbStruct As Integer
        <FieldOffset(4)> Public dwLineID As Integer
        <FieldOffset(8)> Public dwControl As Integer
        <FieldOffset(12)> Public cControls As Integer
        <FieldOffset(16)> Public cbmxctrl As Integer
        <FieldOffset(20)> Public pamxctrl As IntPtr
    End Structure

    '''<summary>
    '''WAVEOUTCAPS structure
    '''</summary>
    Public Structure WAVEOUTCAPS
        Public wMid As Short
        Public wPid As Short
        Public vDriverVersion As Integer
        <VBFixedStringAttribute(MAXPNAMELEN)> _
        Public szPname As String
        Public dwFormats As Integer
        Public wChannels As Short
        Public dwSupport As Integer
    End Structure

    '''<summary>
    '''WAVEINCAPS structure
    '''</summary>
    Public Structure WAVEINCAPS
        Public wMid As Short
        Public wPid As Short
        Public vDriverVersion As Integer
        <VBFixedStringAttribute(MAXPNAMELEN)> _
        Public szPname As String
        Public dwFormats As Integer
        Public wChannels As Short
        Public wReserved1 As Short
    End Structure

#End Region

#Region "Win32 Declarations"
    ''' <summary>
    ''' The ByRef UInt32 receives both channel levels in one value: the left channel in the low word
    ''' and the right channel in the high word.
    ''' </summary>
    <DllImport("winmm.dll")> _
    Public Shared Function waveOutGetVolume(ByVal hwo As IntPtr, ByRef dwVolume As UInt32) As Integer
    End Function
    <DllImport("winmm.dll")> _
    Public Shared Function waveOutSetVolume(ByVal hwo As IntPtr, ByVal dwVolume As UInt32) As Integer
    End Function
    ''' <summary>
    ''' The Alias binds to the ANSI entry point, which matches the byte-sized name fields of the
    ''' structures. ByRef passes the structure's address, so the driver's output lands back in it.
    ''' </summary>
    Private Declare Function mixerGetLineInfo Lib "winmm.dll" Alias "mixerGetLineInfoA" (<MarshalAs(UnmanagedType.I4)> ByVal hmxobj As Integer, ByRef pmxl As MIXERLINE, ByVal fdwInfo As Integer) As Integer
    Private Declare Function mixerGetLineControls Lib "winmm.dll" Alias "mixerGetLineControlsA" (<MarshalAs(UnmanagedType.I4)> ByVal hmxobj As Integer, ByRef pmxlc As MIXERLINECONTROLS, ByVal fdwControls As Integer) As Integer
    Private Declare Function mixerGetControlDetails Lib "winmm.dll" Alias "mixerGetControlDetailsA" (ByVal hmxobj As Long, ByVal pmxcd As MIXERCONTROLDETAILS, ByVal fdwDetails As Long) As Long
    ''' <summary>
    ''' GlobalAlloc, GlobalLock and GlobalFree back the value buffer in SetControlValue. The handle
    ''' from GlobalAlloc is locked to get the address stored in paDetails, and it is freed after the
    ''' call.
    ''' </summary>
    Declare Function GlobalAlloc Lib "kernel32" (ByVal wFlags As Long, ByVal dwBytes As Long) As Long
    Declare Function GlobalLock Lib "kernel32" (ByVal hMem As Long) As Long
    Declare Function GlobalFree Lib "kernel32" (ByVal hMem As Long) As Long
    Private Declare Sub CopyStructFromPtr Lib "kernel32" Alias "RtlMoveMemory" (ByVal [struct] As MIXERCONTROLDETAILS_UNSIGNED, ByVal ptr As Long, ByVal cb As Long)
    Private Declare Sub CopyStructFromPtr_MU Lib "kernel32" Alias "RtlMoveMemory" (ByVal [struct] As MIXERCONTROLDETAILS_UNSIGNED, ByVal ptr As Long, ByVal cb As Long)
    Private Declare Function mixerGetControlDetails_MU Lib "winmm.dll" Alias "mixerGetControlDetailsA" (ByVal hmxobj As Int32, ByRef pmxcd As MIXERCONTROLDETAILS_1, ByVal fdwDetails As Int32) As Int32
    Declare Function mixerClose Lib "winmm.dll" (ByVal hmx As Int32) As Int32
    ''' <summary>
    ''' The value this call reads is written to the buffer at pmxcd.paDetails, not into the
    ''' structure itself.
    ''' </summary>
    Private Declare Function mixerGetControlDetailsA Lib "winmm.dll" (ByVal hmxobj As Integer, ByRef pmxcd As MIXERCONTROLDETAILS, ByVal fdwDetails As Integer) As Integer

    '''<summary>
    '''Mixer functions
    '''</summary>
    Public Declare Function mixerGetDevCapsA Lib "winmm.dll" (ByVal uMxId As Integer, ByVal pmxcaps As MIXERCAPS, ByVal cbmxcaps As Integer) As Integer

    '''<summary>
    '''Mixer functions
    '''</summary>
    Public Declare Function mixerGetID Lib "winmm.dll" (ByVal hmxobj As Integer, ByVal pumxID As Integer, ByVal fdwId As Integer) As Integer

    '''<summary>
    '''Mixer functions
    '''</summary>
    Private Declare Function mixerGetLineControlsA Lib "winmm.dll" (ByVal hmxobj As Integer, ByRef pmxlc As MIXERLINECONTROLS, ByVal fdwControls As Integer) As Integer

    '''<summary>
    '''Mixer functions
    '''</summary>
    Private Declare Function mixerGetLineInfoA Lib "winmm.dll" (ByVal hmxobj As Integer, ByRef pmxl As MIXERLINE, ByVal fdwInfo As Integer) As Integer

    '''<summary>
    '''Mixer functions
    '''</summary>
    Public Declare Function mixerGetNumDevs Lib "winmm.dll" () As Integer

    '''<summary>
    '''Mixer functions
    '''</summary>
    Public Declare Function mixerMessage Lib "winmm.dll" (ByVal hmx As Integer, ByVal uMsg As Integer, ByVal dwParam1 As Integer, ByVal dwParam2 As Integer) As Integer

    '''<summary>
    '''Mixer functions
    '''</summary>
    Public Declare Function mixerOpen Lib "winmm.dll" (ByRef phmx As Integer, ByVal uMxId As Integer, ByVal dwCallback As Integer, ByVal dwInstance As Integer, ByVal fdwOpen As Integer) As Integer

    '''<summary>
    '''Mixer functions
    '''</summary>
    Private Declare Function mixerSetControlDetails Lib "winmm.dll" (ByVal hmxobj As Integer, ByRef pmxcd As MIXERCONTROLDETAILS, ByVal fdwDetails As Integer) As Integer

    ''' <summary>
    ''' RtlMoveMemory copies cb bytes from its second argument to its first, so this overload copies
    ''' the structure into the memory at ptr.
    ''' </summary>
    Private Declare Sub CopyPtrFromStruct Lib "kernel32" Alias "RtlMoveMemory" (ByVal ptr As Long, ByRef [struct] As MIXERCONTROLDETAILS_UNSIGNED, ByVal cb As Long)

    ''' <summary>
    ''' New MIXERCONTROL(20) declares indexes 0 through 20, which makes 21 elements.
    ''' </summary>
    Private uMixerControls As MIXERCONTROL() = New MIXERCONTROL(20) {}
    Private hMixerHandle As Long
#End Region

    Public SndVol32Path As String = ("C:\WINDOWS\system32\sndvol32.exe")

    ''' <summary>
    ''' Finds a control in three steps, each using the previous step's output: the line ID from the
    ''' component type, the control's description from the line ID and control type, then the
    ''' current value from the control ID. The function returns True once the line and control are
    ''' found, even if the value query then fails, so callers can still write to the control. mxc
    ''' receives the description and vCurrentVol the value.
    ''' </summary>
    Public Shared Function GetVolumeControl(ByVal hmixer As Integer, ByVal componentType As Integer, ByVal ctrlType As Integer, ByRef mxc As MIXERCONTROL, ByRef vCurrentVol As Integer) As Boolean

        Dim rc As Integer
        Dim mxlc As MIXERLINECONTROLS = New MIXERLINECONTROLS
        Dim mxl As MIXERLINE = New MIXERLINE
        Dim mxcd As MIXERCONTROLDETAILS = New MIXERCONTROLDETAILS
        Dim mxcdU As MIXERCONTROLDETAILS_UNSIGNED = New MIXERCONTROLDETAILS_UNSIGNED
        mxc = New MIXERCONTROL()
        ' -1 stays in vCurrentVol when the line lookup, the control lookup or the value query
        ' below fails. IsMuteFunction counts -1 as muted, while IsMasterMuteFunction and
        ' IsOutLineMute count it as not muted.
        vCurrentVol = -1
        ' Get dwLineID
        mxl.cbStruct = System.Runtime.InteropServices.Marshal.SizeOf(mxl)
        mxl.dwComponentType = componentType

        ' On success the driver fills mxl, including dwLineID, for the first line of that type. If
        ' no such line exists, rc is nonzero and the function returns False without touching mxc
        ' beyond the empty structure.
        rc = mixerGetLineInfoA(hmixer, mxl, MIXER_GETLINEINFOF_COMPONENTTYPE)

        ' No error?
        If rc = MMSYSERR_NOERROR Then
            ' Obtain a line control.
            Dim cbmxctrlX As Integer = 152
            Dim cbmxctrl As Integer = System.Runtime.InteropServices.Marshal.SizeOf(GetType(MIXERCONTROL))

            ' Both the buffer and mxlc.cbmxctrl use 152 bytes, which is where the MIXERCONTROL
            ' layout ends: reserved starts at offset 108 and holds 11 four-byte Integers.
            mxlc.pamxctrl = System.Runtime.InteropServices.Marshal.AllocCoTaskMem(cbmxctrlX)
            mxlc.cbStruct = System.Runtime.InteropServices.Marshal.SizeOf(mxlc)
            mxlc.dwLineID = mxl.dwLineID
            mxlc.dwControl = ctrlType
            mxlc.cControls = 1
            mxlc.cbmxctrl = cbmxctrlX

            ' Allocate a buffer to receive the control struct from the API
            mxc.cbStruct = cbmxctrlX

            rc = mixerGetLineControlsA(hmixer, mxlc, MIXER_GETLINECONTROLSF_ONEBYTYPE)
            If rc = MMSYSERR_NOERROR Then
                GetVolumeControl = True
                ' PtrToStructure must run before the buffer is freed below. It replaces all of
                ' mxc, including the cbStruct set above.
                mxc = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(mxlc.pamxctrl, GetType(MIXERCONTROL)), MIXERCONTROL)
            Else
                GetVolumeControl = False
            End If
            ' The buffer is freed once on both outcomes. After this point mxlc.pamxctrl no longer
            ' points to valid memory.
            System.Runtime.InteropServices.Marshal.FreeCoTaskMem(mxlc.pamxctrl)

            ' Get the control value
            Dim cbDetailsX As Integer = System.Runtime.InteropServices.Marshal.SizeOf(GetType(MIXERCONTROLDETAILS))
            Dim cbDetails As Integer = System.Runtime.InteropServices.Marshal.SizeOf(GetType(MIXERCONTROLDETAILS_UNSIGNED))
            mxcd.cbStruct = cbDetailsX
            ' If the control lookup failed, mxc is still the empty structure from the start, so
            ' this ID is 0, and the value query below is skipped.
            mxcd.dwControlID = mxc.dwControlID
            mxcd.paDetails = System.Runtime.InteropServices.Marshal.AllocCoTaskMem(cbDetails)
            ' One channel and a buffer holding one 4-byte value ask the driver for a single value
            ' for the control. item stays 0.
            mxcd.cChannels = 1
            mxcd.item = 0
            mxcd.cbDetails = cbDetails
            ' The value is queried only for a control that was found, and reported only when the
            ' query succeeds.
            If rc = MMSYSERR_NOERROR Then rc = mixerGetControlDetailsA(hmixer, mxcd, MIXER_GETCONTROLDETAILSF_VALUE)
            If rc = MMSYSERR_NOERROR Then
                mxcdU = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(mxcd.paDetails, GetType(MIXERCONTROLDETAILS_UNSIGNED)), MIXERCONTROLDETAILS_UNSIGNED)
                ' The value is raw, in the control's own units, with no scaling.
                vCurrentVol = mxcdU.dwValue
            End If
            ' The value buffer is allocated and freed even when the query was skipped.
            System.Runtime.InteropServices.Marshal.FreeCoTaskMem(mxcd.paDetails)
        Else
            GetVolumeControl = False
        End If

        ' Every path assigns the function name before this line, so the result is never left at
        ' its default.
        Return GetVolumeControl

    End Function

    ''' <summary>
    ''' Writes volume to the control as one value with cChannels 1, exactly as given. Unlike
    ''' SetControlValue, it neither scales the value nor clamps it to mxc.lMinimum and mxc.lMaximum.
    ''' Only mxc.dwControlID is read, so mxc normally comes from GetVolumeControl. The function
    ''' returns True when the driver accepts the value.
    ''' </summary>
    Public Shared Function SetVolumeControl(ByVal hmixer As Integer, ByVal mxc As MIXERCONTROL, ByVal volume As Integer) As Boolean
        Dim rc As Integer
        Dim mxcd As MIXERCONTROLDETAILS = New MIXERCONTROLDETAILS
        Dim mxcd_u As MIXERCONTROLDETAILS_UNSIGNED = New MIXERCONTROLDETAILS_UNSIGNED
        mxcd.item = 0
        mxcd.dwControlID = mxc.dwControlID
        mxcd.cbStruct = System.Runtime.InteropServices.Marshal.SizeOf(mxcd)
        mxcd.cbDetails = System.Runtime.InteropServices.Marshal.SizeOf(mxcd_u)
        mxcd.cChannels = 1
        mxcd_u.dwValue = volume
        mxcd.paDetails = System.Runtime.InteropServices.Marshal.AllocCoTaskMem(System.Runtime.InteropServices.Marshal.SizeOf(GetType(MIXERCONTROLDETAILS_UNSIGNED)))

        ' fDeleteOld is False because the block is fresh from AllocCoTaskMem and holds no earlier
        ' structure to release.
        System.Runtime.InteropServices.Marshal.StructureToPtr(mxcd_u, mxcd.paDetails, False)

        rc = mixerSetControlDetails(hmixer, mxcd, MIXER_SETCONTROLDETAILSF_VALUE)
        ' The driver has read the value by the time the call returns, so the block is freed before
        ' rc is checked.
        System.Runtime.InteropServices.Marshal.FreeCoTaskMem(mxcd.paDetails)
        If rc = MMSYSERR_NOERROR Then
            SetVolumeControl = True
        Else
            SetVolumeControl = False
        End If
        Return SetVolumeControl
    End Function


    ''' <summary>
    ''' Scales NewVolume to the control's range, clamps it to lMinimum..lMaximum, and writes it
    ''' through a GlobalAlloc buffer. With lMaximum 65535, 65535 \ 100 is 655, so 50 gives 32750 and
    ''' 100 gives 65500. With lMaximum 100, an input of 150 is used as is and then clamped to 100.
    ''' </summary>
    Public Function SetControlValue(ByVal hMixer As Long, ByVal mxc As MIXERCONTROL, ByVal NewVolume As Long) As Boolean


        ' The structures that are going to be used
        Dim mxcd As MIXERCONTROLDETAILS


        Dim mxcd_u As MIXERCONTROLDETAILS_UNSIGNED  'Note the U !!!

        Dim lSize As Long
        Dim hMem As Long
        Dim ret As Long

        ' Initialise the data

        mxcd.item = 0
        mxcd.dwControlID = mxc.dwControlID
        mxcd.cbStruct = Len(mxcd)
        mxcd.cbDetails = Len(mxcd_u)

        ' Allocate some memory to send to the API
        hMem = GlobalAlloc(&H40, Len(mxcd_u))

        mxcd.paDetails = CType(GlobalLock(hMem), IntPtr)

        ' Shows the buffer address in a message box on every call, and the call waits until the
        ' box is closed.
        MsgBox(mxcd.paDetails.ToString)

        mxcd.cChannels = 1


        ' Enforce Control Maximum Value
        ' If the control maximum is over 100
        ' then it's presumably list based
        ' therefore it's range would be
        ' 0 -> Maximum control value

        ' Therefore we need to normalise to acomodate these list based controls

        ' But if the control is actually a percentage
        ' then the value of 32768 is just out of range


        If mxc.lMaximum > 100 Then
            ' The integer division happens before the multiply. CInt throws OverflowException when
            ' the product falls outside the Integer range.
            mxcd_u.dwValue = CInt(NewVolume * (mxc.lMaximum \ 100))
        Else

            mxcd_u.dwValue = CInt(NewVolume)
        End If

        ' The clamps run after scaling, so they limit the final stored value whichever branch ran.
        If mxcd_u.dwValue > mxc.lMaximum Then mxcd_u.dwValue = mxc.lMaximum

        If mxcd_u.dwValue < mxc.lMinimum Then mxcd_u.dwValue = mxc.lMinimum

        ' Copies the 4-byte value into the locked block whose address is in paDetails. This must
        ' happen before the API call, which reads the value from there.
        CopyPtrFromStruct(mxcd.paDetails.ToInt64, mxcd_u, Len(mxcd_u))

        ' Make the API call
        ret = mixerSetControlDetails( _
        CInt(hMixer), mxcd, _
        MIXER_SETCONTROLDETAILSF_VALUE)

        ' Release the memory associated with the locked buffer
        ' and free the allocated memory.
        GlobalFree(hMem)

        ' Nothing is assigned on failure, so the function returns the Boolean default, False.
        If ret = MMSYSERR_NOERROR Then
            SetControlValue = True
        End If


    End Function

    ''' <summary>
    ''' Reads the volume control of the first line whose type is OutputLineName, a
    ''' MIXERLINE_COMPONENTTYPE_* value. The result is in the control's own units, or -1 when no
    ''' such line or control exists. The handle used throughout is PRISAREN_MAIN.MixerNumber.
    ''' </summary>
    Public Function GetOutVolume(ByVal MixerNumber As Integer, ByVal OutputLineName As Integer) As Integer
        Dim vCurrentVolume As Integer
        Dim mxc As MIXERCONTROL = New MIXERCONTROL()
        ' Opens mixer device 0 for this call only. The handle is closed again before returning, so
        ' none is held between calls.
        mixerOpen(PRISAREN_MAIN.MixerNumber, 0, 0, 0, MIXER_OBJECTF_MIXER)
        GetVolumeControl(PRISAREN_MAIN.MixerNumber, OutputLineName, MIXERCONTROL_CONTROLTYPE_VOLUME, mxc, vCurrentVolume)
        mixerClose(PRISAREN_MAIN.MixerNumber)
        Return vCurrentVolume
    End Function

    ''' <summary>
    ''' Runs the same open, read and close sequence as GetOutVolume, but for any control type; for
    ''' example, MIXERCONTROL_CONTROLTYPE_BASS reads a bass control. The result is -1 when the line,
    ''' control or value is not found.
    ''' </summary>
    Public Function GetOutAnyVolume(ByVal MixerNumber As Integer, ByVal OutputLineName As Integer, ByVal ControlType As Integer) As Integer
        Dim vCurrentVolume As Integer
        Dim mxc As MIXERCONTROL = New MIXERCONTROL()
        mixerOpen(PRISAREN_MAIN.MixerNumber, 0, 0, 0, MIXER_OBJECTF_MIXER)
        GetVolumeControl(PRISAREN_MAIN.MixerNumber, OutputLineName, ControlType, mxc, vCurrentVolume)
        mixerClose(PRISAREN_MAIN.MixerNumber)
        Return vCurrentVolume
    End Function
    ''' <summary>
    ''' Writes NewVolume to the volume control of the first line of type OutputLineName. The value
    ''' passes unscaled through SetVolumeControl, so it is taken in the control's own units.
    ''' </summary>
    Public Shared Sub SetOutVolume(ByVal MixerNumber As Integer, ByVal OutputLineName As Integer, ByVal NewVolume As Integer)
        Dim vCurrentVolume As Integer
        Dim mxc As MIXERCONTROL = New MIXERCONTROL()
        mixerOpen(PRISAREN_MAIN.MixerNumber, 0, 0, 0, MIXER_OBJECTF_MIXER)
        ' The write depends on GetVolumeControl returning True, which means the line and control
        ' were found, even if reading the current value failed.
        If GetVolumeControl(PRISAREN_MAIN.MixerNumber, OutputLineName, MIXERCONTROL_CONTROLTYPE_VOLUME, mxc, vCurrentVolume) Then SetVolumeControl(PRISAREN_MAIN.MixerNumber, mxc, NewVolume)
        mixerClose(PRISAREN_MAIN.MixerNumber)

    End Sub

    ''' <summary>
    ''' Does what SetOutVolume does, but for the control type given in ControlType.
    ''' </summary>
    Public Shared Sub SetOutAnyVolume(ByVal MixerNumber As Integer, ByVal OutputLineName As Integer, ByVal ControlType As Integer, ByVal NewVolume As Integer)
        Dim vCurrentVolume As Integer
        Dim mxc As MIXERCONTROL = New MIXERCONTROL()
        mixerOpen(PRISAREN_MAIN.MixerNumber, 0, 0, 0, MIXER_OBJECTF_MIXER)
        If GetVolumeControl(PRISAREN_MAIN.MixerNumber, OutputLineName, ControlType, mxc, vCurrentVolume) Then SetVolumeControl(PRISAREN_MAIN.MixerNumber, mxc, NewVolume)
        mixerClose(PRISAREN_MAIN.MixerNumber)
    End Sub
    ''' <summary>
    ''' Reads the line's mute switch. Only a value of exactly 1 yields True; the second test just
    ''' restates the default False.
    ''' </summary>
    Public Function IsOutLineMute(ByVal MixerNumber As Integer, ByVal OutputLineName As Integer) As Boolean

        Dim vCurrentVolume As Integer
        Dim mxc As MIXERCONTROL = New MIXERCONTROL()
        mixerOpen(PRISAREN_MAIN.MixerNumber, 0, 0, 0, MIXER_OBJECTF_MIXER)
        GetVolumeControl(PRISAREN_MAIN.MixerNumber, OutputLineName, MIXERCONTROL_CONTROLTYPE_MUTE, mxc, vCurrentVolume)
        mixerClose(PRISAREN_MAIN.MixerNumber)
        If vCurrentVolume = 1 Then
            IsOutLineMute = True
        End If
        If vCurrentVolume = 0 Then
            IsOutLineMute = False
        End If
    End Function

    ''' <summary>
    ''' Sets the line's mute switch to 1 when the line has one. A line without a mute control is
    ''' left as it is.
    ''' </summary>
    Public Shared Sub SetOutLineMute(ByVal MixerNumber As Integer, ByVal OutputLineName As Integer)

        Dim vCurrentVolume As Integer
        Dim mxc As MIXERCONTROL = New MIXERCONTROL()
        mixerOpen(PRISAREN_MAIN.MixerNumber, 0, 0, 0, MIXER_OBJECTF_MIXER)
        If GetVolumeControl(PRISAREN_MAIN.MixerNumber, OutputLineName, MIXERCONTROL_CONTROLTYPE_MUTE, mxc, vCurrentVolume) Then SetVolumeControl(PRISAREN_MAIN.MixerNumber, mxc, 1)
        mixerClose(PRISAREN_MAIN.MixerNumber)

    End Sub

    ''' <summary>
    ''' Writes 0 to the line's mute switch, found the same way as in SetOutLineMute.
    ''' </summary>
    Public Shared Sub SetOutLineUnMute(ByVal MixerNumber As Integer, ByVal OutputLineName As Integer)
        Dim vCurrentVolume As Integer
        Dim mxc As MIXERCONTROL = New MIXERCONTROL()
        mixerOpen(PRISAREN_MAIN.MixerNumber, 0, 0, 0, MIXER_OBJECTF_MIXER)
        If GetVolumeControl(PRISAREN_MAIN.MixerNumber, OutputLineName, MIXERCONTROL_CONTROLTYPE_MUTE, mxc, vCurrentVolume) Then SetVolumeControl(PRISAREN_MAIN.MixerNumber, mxc, 0)
        mixerClose(PRISAREN_MAIN.MixerNumber)
    End Sub

    ''' <summary>
    ''' Reads the mute switch of the speakers destination line on mixer device 0, using a local
    ''' handle. A failed mixerOpen leaves through Exit Function with the default False, and any
    ''' value other than 1 also gives False.
    ''' </summary>
    Public Function IsMasterMuteFunction() As Boolean

        Dim rc As Integer
        Dim mxc As MIXERCONTROL = New MIXERCONTROL()
        Dim vcurrentvol As Integer
        Dim hMixer As Integer
        Dim IsMuted As Boolean

        IsMuted = False

        ' hMixer is passed ByRef, so mixerOpen writes the new handle into it. The handle is closed
        ' right after the lookup, before the value is examined.
        rc = mixerOpen(hMixer, 0, 0, 0, MIXER_OBJECTF_MIXER)
        If rc <> MMSYSERR_NOERROR Then
            Exit Function
        Else

            GetVolumeControl(hMixer, MIXERLINE_COMPONENTTYPE_DST_SPEAKERS, MIXERCONTROL_CONTROLTYPE_MUTE, mxc, vcurrentvol)
            mixerClose(hMixer)

            If vcurrentvol = 1 Then
                IsMuted = True
            End If

            If vcurrentvol = 0 Then
                IsMuted = False
            End If

        End If
        Return IsMuted
    End Function

    ''' <summary>
    ''' ComponentType has no As clause, so it is an Object that is converted to Integer when passed
    ''' to GetVolumeControl, and a value that cannot convert throws. A failed mixerOpen returns
    ''' False through Exit Function, which differs from how an unreadable mute control is treated
    ''' below.
    ''' </summary>
    Public Function IsMuteFunction(ByVal ComponentType) As Boolean

        Dim rc As Integer
        Dim mxc As MIXERCONTROL = New MIXERCONTROL()
        Dim vcurrentvol As Integer
        Dim hMixer As Integer
        Dim IsMuted As Boolean

        IsMuted = False

        rc = mixerOpen(hMixer, 0, 0, 0, MIXER_OBJECTF_MIXER)
        If rc <> MMSYSERR_NOERROR Then
            Exit Function
        Else

            GetVolumeControl(hMixer, ComponentType, MIXERCONTROL_CONTROLTYPE_MUTE, mxc, vcurrentvol)
            mixerClose(hMixer)

            If vcurrentvol = 1 Or vcurrentvol = -1 Then
                IsMuted = True
            End If

            If vcurrentvol = 0 Then
                IsMuted = False
            End If

        End If
        Return IsMuted
    End Function

End Class
