Imports System.Windows.Forms
Imports Microsoft.DirectX.DirectInput

Public Class Dialog1
    ''' <summary>
    ''' The instance GUIDs of the controllers in ComboBox3, in the same order.
    ''' </summary>
    Public GUIDs As New List(Of Guid)

    Public Sub New()
        InitializeComponent()
        ' Module1's defaults: wrap around, keyboard, POV hat.
        ComboBox1.SelectedIndex = 0
        ControllerMode.SelectedIndex = 0
        ComboBox2.SelectedIndex = 0
    End Sub

    Private Sub Dialog1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' No controller is chosen, so OK keeps the current ctldev until one is.
        ComboBox3.Items.Clear()
        GUIDs.Clear()
        For Each dev As DeviceInstance In Manager.GetDevices(DeviceClass.GameControl, EnumDevicesFlags.AttachedOnly)
            ComboBox3.Items.Add(dev.InstanceName)
            GUIDs.Add(dev.InstanceGuid)
        Next
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
