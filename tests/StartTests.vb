''' <summary>
''' Checks what starting the program sets up: all 22 placeable types registered and checked in the
''' create dialog, the player first in objects, its restart point and the running frame timer.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub StartRegistersEveryPlaceableTypeAndDropsThePlayerFromTheTopCentre()
        Dim form As ProgramForm = Program()
        Dim names As New List(Of String)
        For Each t As Type In placeableobjects
            names.Add(t.Name)
        Next
        For Each name As String In {"Ring", "RingMonitor", "ShieldMonitor", "LifeMonitor", "SpikesD", "SpikesH", "SpikesP", "SpikesU", "Spike", "Motobug", "MegaMoto", "MetalSonic",
                                    "GHZRock", "SpringUR", "SpringUY", "SpringDR", "SpringDY", "SpringLR", "SpringLY", "SpringRR", "SpringRY", "Crabmeat"}
            Assert.Contains(name, names)
        Next
        Assert.Equal(22, placeableobjects.Count)
        Assert.Equal(22, WindowsZone.My.MyProject.Forms.Dialog2.CheckedListBox1.CheckedItems.Count)
        Assert.IsType(Of Player)(objects(0))
        ' The restart point is the screen's horizontal centre, 10 pixels above its top: on a
        ' 1024-wide screen at 0, that is (512, -10).
        Assert.Equal(playerrestart, New Point(screenbounds.Left + screenbounds.Width \ 2, screenbounds.Top - 10))
        Assert.True(form.Timer1.Enabled)
    End Sub
End Class
