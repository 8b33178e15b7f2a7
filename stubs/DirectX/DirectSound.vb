' Stand-in for Managed DirectX's DirectSound (Microsoft.DirectX.DirectSound), which no registry
' serves and which drives a Windows sound device. It keeps only the members the program calls:
' a buffer opens and reads its .wav file as the real one does, and playing it plays nothing.
Imports System.IO

Namespace Global.Microsoft.DirectX.DirectSound
    Public Enum CooperativeLevel
        Normal = 1
        Priority = 2
        WritePrimary = 3
    End Enum

    Public Enum BufferPlayFlags
        [Default] = 0
        Looping = 1
    End Enum

    Public Class Device
        Public Sub SetCooperativeLevel(ByVal owner As IntPtr, ByVal level As CooperativeLevel)
        End Sub
    End Class

    Public Class BufferDescription
        Public Property ControlFrequency As Boolean
        Public Property ControlEffects As Boolean
        Public Property ControlPan As Boolean
        Public Property ControlPositionNotify As Boolean
        Public Property ControlVolume As Boolean
        Public Property GlobalFocus As Boolean
    End Class

    Public Class SecondaryBuffer
        Private data As Byte()

        ''' <summary>
        ''' Reads the whole file through a stream (so MONO_IOMAP maps backslashes). A missing file
        ''' throws, and so does one that is not a RIFF WAVE file.
        ''' </summary>
        Public Sub New(ByVal fileName As String, ByVal description As BufferDescription, ByVal parent As Device)
            Using stream As New FileStream(fileName, FileMode.Open, FileAccess.Read)
                Dim reader As New BinaryReader(stream)
                data = reader.ReadBytes(CInt(stream.Length))
            End Using
            If data.Length < 12 OrElse Text.Encoding.ASCII.GetString(data, 0, 4) <> "RIFF" OrElse Text.Encoding.ASCII.GetString(data, 8, 4) <> "WAVE" Then
                Throw New InvalidDataException(fileName & " is not a wave file.")
            End If
        End Sub

        Public Sub Play(ByVal priority As Integer, ByVal flags As BufferPlayFlags)
        End Sub
    End Class
End Namespace
