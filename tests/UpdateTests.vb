Imports System.Net

''' <summary>
''' The update check at start, against a list the test serves on this machine.
''' </summary>
Public Class UpdateTests
    ''' <summary>
    ''' Serves the list once, as ASCII, on a local port, and shows the update form modally with OK
    ''' pressed on its showing; only one request is answered, and the server closes once the dialog
    ''' returns.
    ''' </summary>
    Private Shared Function Check(ByVal list As String) As WindowsZone.Form3
        Dim server As New HttpListener
        server.Prefixes.Add("http://127.0.0.1:8765/")
        server.Start()
        server.BeginGetContext(Sub(result)
                                   Dim context As HttpListenerContext = server.EndGetContext(result)
                                   Dim body As Byte() = Text.Encoding.ASCII.GetBytes(list)
                                   context.Response.OutputStream.Write(body, 0, body.Length)
                                   context.Response.Close()
                               End Sub, Nothing)
        Dim form As New WindowsZone.Form3
        AddHandler form.VisibleChanged, AddressOf ClickOK
        Try
            form.ShowDialog()
        Finally
            server.Close()
        End Try
        Return form
    End Function

    <Fact>
    Public Sub ListsOnlyThePartsNewerThanTheRecordAndCancelsWhenNoneIs()
        InProgramDir()
        IO.File.WriteAllText("updated.ini", "A=5" & vbLf & "B=10" & vbLf)
        Try
            ' With A at 5 and B at 10 recorded, A's 5 is not newer, B's 12 is, and C has no
            ' record, so B and C are listed and both checked.
            Dim form As WindowsZone.Form3 = Check("[A]" & vbLf & "buildnum=5" & vbLf & "[B]" & vbLf & "buildnum=12" & vbLf & "[C]" & vbLf & "buildnum=1" & vbLf)
            Assert.Equal(DialogResult.OK, form.DialogResult)
            Assert.Equal({"B", "C"}, form.groups.Select(Function(g) g.Name))
            Assert.Equal(2, form.CheckedListBox1.CheckedItems.Count)

            ' Neither 4 nor 9 is newer than the record, so the form cancels, lists nothing and
            ' stays hidden.
            form = Check("[A]" & vbLf & "buildnum=4" & vbLf & "[B]" & vbLf & "buildnum=9" & vbLf)
            Assert.Equal(DialogResult.Cancel, form.DialogResult)
            Assert.Empty(form.groups)
            Assert.False(form.Visible)
        Finally
            IO.File.Delete("updated.ini")
            ' update.ini is removed too, in case the check left one.
            IO.File.Delete("update.ini")
        End Try
    End Sub
End Class
