Imports System.Windows.Forms

Public Class Dialog2

    ''' <summary>
    ''' ItemCheck fires before the box changes, so CheckedIndices still counts the item being
    ''' unchecked. A count of 1 therefore means it is the last checked one, and setting NewValue
    ''' back to Checked cancels the change.
    ''' </summary>
    Private Sub CheckedListBox1_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles CheckedListBox1.ItemCheck
        ' Form1 picks among the checked types, so the last checked one stays checked.
        If e.NewValue = CheckState.Unchecked AndAlso CheckedListBox1.CheckedIndices.Count = 1 Then e.NewValue = CheckState.Checked
    End Sub

    ''' <summary>
    ''' OK and Cancel only set DialogResult and close; the choice is left in CheckedListBox1's
    ''' checked items.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
