Imports System.Configuration
Imports System.IO
Imports System.Net

Public Class Form3
    ''' <summary>
    ''' The local record of installed build numbers (updated.ini), one value per part name.
    ''' </summary>
    Public myini As Rat234.IniFile
    ''' <summary>
    ''' The parts of update.ini that are newer than myini, in the order of CheckedListBox1.
    ''' </summary>
    Public groups As New List(Of Rat234.IniGroup)

    ''' <summary>
    ''' Fetches the update list and shows the dialog only when a part is newer; otherwise it closes
    ''' with Cancel at once. The check runs before the dialog is shown, because Mono raises Load only
    ''' after the window is on screen.
    ''' </summary>
    Public Shadows Function ShowDialog() As DialogResult
        Dim updateini As Rat234.IniFile
        ' A list that cannot be fetched counts as nothing newer, and the game starts.
        Try
            Using client As New WebClient
                client.DownloadFile(ConfigurationManager.AppSettings("UpdateList"), "update.ini")
            End Using
            updateini = Rat234.IniFile.FromFile("update.ini")
        Catch ex As Exception
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Return Me.DialogResult
        End Try
        If File.Exists("updated.ini") Then
            myini = Rat234.IniFile.FromFile("updated.ini")
        Else
            myini = New Rat234.IniFile
        End If
        groups.Clear()
        CheckedListBox1.Items.Clear()
        For Each group As Rat234.IniGroup In updateini.Groups
            ' A part missing from the record counts as newer.
            If Not myini.ValueExists(group.Name) OrElse CLng(group.GetValue("buildnum").Value) > CLng(myini.GetValue(group.Name).Value) Then
                groups.Add(group)
                CheckedListBox1.Items.Add(group.Name, True)
            End If
        Next
        If groups.Count = 0 Then
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Return Me.DialogResult
        End If
        Return MyBase.ShowDialog()
    End Function

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
