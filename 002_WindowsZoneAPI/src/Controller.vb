''' <summary>
''' Keeps two independent sets of seven button flags and renders them as a fixed-width text line.
''' </summary>
Public Class Controller
    Public Class Button
        Public Up As Boolean
        Public Down As Boolean
        Public Left As Boolean
        Public Right As Boolean
        Public Jump As Boolean
        Public Debug As Boolean
        Public Debugnext As Boolean
        Public Sub Clear()
            Me.Up = False
            Me.Down = False
            Me.Left = False
            Me.Right = False
            Me.Jump = False
            Me.Debug = False
            Me.Debugnext = False
        End Sub
        ''' <summary>
        ''' Always seven characters, one slot per flag in the order U D L R, then A for Debugnext, B
        ''' for Debug and C for Jump, with a space for each unset flag; Up plus Jump gives "U
        ''' C".
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim s As String = ""
            If Me.Up Then
                s += "U"
            Else
                s += " "
            End If
            If Me.Down Then
                s += "D"
            Else
                s += " "
            End If
            If Me.Left Then
                s += "L"
            Else
                s += " "
            End If
            If Me.Right Then
                s += "R"
            Else
                s += " "
            End If
            If Me.Debugnext Then
                s += "A"
            Else
                s += " "
            End If
            If Me.Debug Then
                s += "B"
            Else
                s += " "
            End If
            If Me.Jump Then
                s += "C"
            Else
                s += " "
            End If
            Return s
        End Function
    End Class
    Public ButtonsPressed As New Button
    Public ButtonsHeld As New Button
    ''' <summary>
    ''' The held flags, a space, then the pressed flags, fifteen characters in all.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return ButtonsHeld.ToString + " " + ButtonsPressed.ToString
    End Function
End Class
