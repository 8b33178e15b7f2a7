' Stand-in for the updater program (WindowsZoneUpdater.exe), which installs the parts that the
' update check at start chose and which cannot be had. It prints each part name it was given, one a
' line, and exits.
Module Updater
    Sub Main(ByVal args() As String)
        For Each part As String In args
            Console.WriteLine(part)
        Next
    End Sub
End Module
