' Stand-in for Managed DirectX's DirectSound (Microsoft.DirectX.DirectSound), the sound device.
' Only the members that PRISAREN calls. A buffer reads its RIFF/WAVE file and its play cursor moves
' with the clock at the file's byte rate; it makes no sound.
Imports System
Imports System.Diagnostics
Imports System.IO

Namespace Microsoft.DirectX.DirectSound

    Public Enum CooperativeLevel
        Normal = 1
        Priority = 2
        WritePrimary = 3
    End Enum

    <Flags()> Public Enum BufferPlayFlags
        [Default] = 0
        Looping = 1
    End Enum

    Public Structure BufferCaps
        Public BufferBytes As Integer
    End Structure

    Public Structure BufferStatus
        Public Playing As Boolean
        Public Looping As Boolean
    End Structure

    Public Class DeviceInformation
        Public Description As String
        Public DriverGuid As Guid
    End Class

    ''' <summary>Entry 0 is the primary sound driver; entry 1 the one (stand-in) card.</summary>
    Public Class DevicesCollection
        Public Const CardName As String = "Stand-in Sound Card"
        Private ReadOnly Entries As DeviceInformation() = {
            New DeviceInformation With {.Description = "Primary Sound Driver", .DriverGuid = Guid.Empty},
            New DeviceInformation With {.Description = CardName, .DriverGuid = New Guid("5f1c2a3e-0000-4000-8000-000000000001")}}

        Public ReadOnly Property Count As Integer
            Get
                Return Entries.Length
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As DeviceInformation
            Get
                Return Entries(index)
            End Get
        End Property
    End Class

    Public Class Device
        Implements IDisposable
        ''' <summary>
        ''' Does nothing here and ignores the owner handle; DirectSound sets how the device shares
        ''' the sound hardware with other applications.
        ''' </summary>
        Public Sub SetCooperativeLevel(ByVal owner As IntPtr, ByVal level As CooperativeLevel)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class BufferDescription
        Implements IDisposable
        Public ControlPositionNotify As Boolean
        Public ControlVolume As Boolean
        Public CanGetCurrentPosition As Boolean

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class SecondaryBuffer
        Implements IDisposable
        Private ReadOnly DataBytes As Integer
        Private ReadOnly BytesPerSecond As Integer
        Private ReadOnly Clock As New Stopwatch()
        Private StartPosition As Long
        Private LoopPlay As Boolean
        Private VolumeValue As Integer

        ''' <summary>Reads a 16- or 24-bit PCM RIFF/WAVE file; a missing or unreadable file throws.</summary>
        Public Sub New(ByVal fileName As String, ByVal description As BufferDescription, ByVal parent As Device)
            ' The description's flags and the parent device are ignored, and only 16- or 24-bit
            ' PCM passes, where DirectSound also loads 8-bit PCM into a playable buffer.
            Using reader As New BinaryReader(File.OpenRead(fileName.Replace("\"c, Path.DirectorySeparatorChar)))
                If New String(reader.ReadChars(4)) <> "RIFF" Then Throw New InvalidDataException("Not a RIFF file: " & fileName)
                reader.ReadInt32()
                If New String(reader.ReadChars(4)) <> "WAVE" Then Throw New InvalidDataException("Not a WAVE file: " & fileName)
                Dim bits As Integer = 0
                Do
                    Dim id As New String(reader.ReadChars(4))
                    Dim size As Integer = reader.ReadInt32()
                    If id = "fmt " Then
                        Dim format As Integer = reader.ReadInt16()
                        reader.ReadInt16()
                        reader.ReadInt32()
                        BytesPerSecond = reader.ReadInt32()
                        reader.ReadInt16()
                        bits = reader.ReadInt16()
                        If format <> 1 Or (bits <> 16 And bits <> 24) Then Throw New InvalidDataException("Unsupported format: " & fileName)
                        reader.BaseStream.Seek(size - 16, SeekOrigin.Current)
                    ElseIf id = "data" Then
                        If bits = 0 Then Throw New InvalidDataException("No fmt chunk: " & fileName)
                        DataBytes = CInt(Math.Min(size, reader.BaseStream.Length - reader.BaseStream.Position))
                        Exit Do
                    Else
                        reader.BaseStream.Seek(size + (size And 1), SeekOrigin.Current)
                    End If
                Loop
            End Using
        End Sub

        Private Function Position() As Long
            Dim p As Long = StartPosition + CLng(Clock.Elapsed.TotalSeconds * BytesPerSecond)
            If LoopPlay Then Return p Mod Math.Max(DataBytes, 1)
            If p >= DataBytes Then
                Clock.Reset()
                StartPosition = DataBytes
                Return DataBytes
            End If
            Return p
        End Function

        Public Property Volume As Integer
            Get
                Return VolumeValue
            End Get
            Set(ByVal value As Integer)
                ' Any value is kept and the level heard does not change; DirectSound accepts only
                ' -10000 to 0, in hundredths of a decibel.
                VolumeValue = value
            End Set
        End Property

        ''' <summary>The size of the buffer: the file's sound data, in bytes.</summary>
        Public ReadOnly Property Caps As BufferCaps
            Get
                Return New BufferCaps With {.BufferBytes = DataBytes}
            End Get
        End Property

        Public ReadOnly Property Status As BufferStatus
            Get
                Position()
                Return New BufferStatus With {.Playing = Clock.IsRunning, .Looping = LoopPlay And Clock.IsRunning}
            End Get
        End Property

        Public Sub Play(ByVal priority As Integer, ByVal flags As BufferPlayFlags)
            If Clock.IsRunning Then Return
            If StartPosition >= DataBytes Then StartPosition = 0
            LoopPlay = (flags And BufferPlayFlags.Looping) <> 0
            Clock.Restart()
        End Sub

        Public Sub [Stop]()
            StartPosition = Position()
            Clock.Reset()
        End Sub

        Public Sub GetCurrentPosition(ByRef currentPlayPosition As Integer, ByRef currentWritePosition As Integer)
            currentPlayPosition = CInt(Position())
            ' The write cursor equals the play cursor here, while in DirectSound it runs ahead of
            ' it.
            currentWritePosition = currentPlayPosition
        End Sub

        Public Sub SetCurrentPosition(ByVal newPosition As Integer)
            StartPosition = newPosition
            If Clock.IsRunning Then Clock.Restart()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Clock.Reset()
        End Sub
    End Class

End Namespace
