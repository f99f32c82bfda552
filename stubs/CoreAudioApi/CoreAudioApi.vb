' Stand-in for the Windows Core Audio endpoint wrapper (namespace CoreAudioApi) that Win7Mixer imports:
' the list of audio endpoints. One active endpoint, named as the DirectSound stand-in's card, and one
' that is not active; their volumes are held in memory.
Imports System
Imports System.Collections.Generic

Namespace CoreAudioApi

    Public Enum EDataFlow
        eRender = 0
        eCapture = 1
        eAll = 2
    End Enum

    <Flags()> Public Enum EDeviceState
        DEVICE_STATE_ACTIVE = 1
        DEVICE_STATE_DISABLED = 2
        DEVICE_STATE_NOTPRESENT = 4
        DEVICE_STATE_UNPLUGGED = 8
        DEVICE_STATEMASK_ALL = 15
    End Enum

    ''' <summary>
    ''' Setting these only stores the value; no device volume or mute changes.
    ''' </summary>
    Public Class AudioEndpointVolume
        Public Property MasterVolumeLevel As Single
        Public Property Mute As Boolean
    End Class

    Public Class MMDevice
        Public Property FriendlyName As String
        Public Property State As EDeviceState
        Public Property DataFlow As EDataFlow
        Public ReadOnly Property AudioEndpointVolume As New AudioEndpointVolume
    End Class

    Public Class MMDeviceCollection
        Private ReadOnly Devices As List(Of MMDevice)

        Friend Sub New(ByVal devices As List(Of MMDevice))
            Me.Devices = devices
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Devices.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As MMDevice
            Get
                Return Devices(index)
            End Get
        End Property
    End Class

    Public Class MMDeviceEnumerator
        ''' <summary>
        ''' One fixed list is shared by every enumerator, where the real wrapper asks Windows for
        ''' the system's endpoints on each call.
        ''' </summary>
        Private Shared ReadOnly Endpoints As New List(Of MMDevice) From {
            New MMDevice With {.FriendlyName = "Stand-in Sound Card", .State = EDeviceState.DEVICE_STATE_ACTIVE, .DataFlow = EDataFlow.eRender},
            New MMDevice With {.FriendlyName = "Stand-in Line In", .State = EDeviceState.DEVICE_STATE_UNPLUGGED, .DataFlow = EDataFlow.eCapture}}

        Public Function EnumerateAudioEndPoints(ByVal dataFlow As EDataFlow, ByVal stateMask As EDeviceState) As MMDeviceCollection
            Return New MMDeviceCollection(Endpoints.FindAll(Function(d) (dataFlow = EDataFlow.eAll Or d.DataFlow = dataFlow) And (d.State And stateMask) <> 0))
        End Function
    End Class

End Namespace
