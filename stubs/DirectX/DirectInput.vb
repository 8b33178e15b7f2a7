' Stand-in for Managed DirectX's DirectInput (Microsoft.DirectX.DirectInput), which no registry
' serves and which reads the game controllers of a Windows machine. It keeps only the members the
' program calls and lists one attached stand-in controller, whose state stays centred (no
' direction, no button down) unless a test's own call changes Manager.StandInState.
Namespace Global.Microsoft.DirectX.DirectInput
    Public Enum DeviceClass
        All = 0
        Other = 1
        Pointer = 2
        Keyboard = 3
        GameControl = 4
    End Enum

    Public Enum EnumDevicesFlags
        AllDevices = 0
        AttachedOnly = 1
    End Enum

    Public Class InputLostException
        Inherits Exception
    End Class

    ''' <summary>
    ''' Axes run from 0 to 65535, so 32767 is the middle; a point of view of -1 is centred, and a
    ''' button is down when its byte has the &amp;H80 bit set.
    ''' </summary>
    Public Class JoystickState
        Public X As Integer = 32767
        Public Y As Integer = 32767
        Public PointOfView As Integer() = {-1, -1, -1, -1}
        Public Buttons As Byte() = New Byte(127) {}

        Public Function GetPointOfView() As Integer()
            Return PointOfView
        End Function

        Public Function GetButtons() As Byte()
            Return Buttons
        End Function
    End Class

    Public Class DeviceInstance
        Public ReadOnly InstanceName As String
        Public ReadOnly InstanceGuid As Guid

        Public Sub New(ByVal name As String, ByVal guid As Guid)
            InstanceName = name
            InstanceGuid = guid
        End Sub
    End Class

    Public Class Manager
        Public Shared ReadOnly StandInController As New DeviceInstance("Stand-in controller", New Guid("6f1d2b61-d5a0-11cf-bfc7-444553540000"))
        Public Shared StandInState As New JoystickState

        Public Shared Function GetDevices(ByVal deviceClass As DeviceClass, ByVal flags As EnumDevicesFlags) As List(Of DeviceInstance)
            Dim list As New List(Of DeviceInstance)
            If deviceClass = DeviceClass.GameControl OrElse deviceClass = DeviceClass.All Then list.Add(StandInController)
            Return list
        End Function
    End Class

    Public Class Device
        Public ReadOnly InstanceGuid As Guid

        Public Sub New(ByVal instanceGuid As Guid)
            Me.InstanceGuid = instanceGuid
        End Sub

        Public Sub Acquire()
        End Sub

        Public Sub Poll()
        End Sub

        Public Sub Unacquire()
        End Sub

        Public ReadOnly Property CurrentJoystickState() As JoystickState
            Get
                Return Manager.StandInState
            End Get
        End Property
    End Class
End Namespace
