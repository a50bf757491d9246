''' <summary>
''' Collects a device type and a four-part address, with labels in Chinese or English. On load it
''' picks the first device type, which sets the shared device globals, then applies the current
''' language. The language button flips the shared GUI setting and relabels. Connect joins the
''' address boxes into ipAddress and closes with OK.
''' </summary>
Public Class dlgConnect
    ''' <summary>
    ''' Stays empty until Connect is pressed; Cancel leaves it unchanged.
    ''' </summary>
    Public ipAddress As String = ""

    Sub mInit()
        ' GUI values other than "zh" or "en" keep the designer text.
        Select Case GUI
            Case "zh"   'Chinese GUI
                Me.Text = "连接设备"
                labType.Text = "设备类型:"
                OK_Button.Text = "连接"
                Cancel_Button.Text = "取消"
                btnGUI.Text = "English"
            Case "en"   'English GUI
                Me.Text = "Connect Device"
                labType.Text = "Device Type:"
                OK_Button.Text = "Connect"
                Cancel_Button.Text = "Cancel"
                btnGUI.Text = "中文"
        End Select
    End Sub
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ipAddress = txtIPAddr1.Text & "." & txtIPAddr2.Text & "." & txtIPAddr3.Text & "." & txtIPAddr4.Text
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Dialog1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cmbDeviceType.SelectedIndex = 0
        mInit()
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub cmbDeviceType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDeviceType.SelectedIndexChanged
        ' Indexes 0 and 2 both give "CANNet"; only gDeviceName tells them apart.
        If (cmbDeviceType.SelectedIndex = 0) Then
            gDeviceType = "CANNet"
        ElseIf (cmbDeviceType.SelectedIndex = 1) Then
            gDeviceType = "CANWifi"
        ElseIf (cmbDeviceType.SelectedIndex = 2) Then
            gDeviceType = "CANNet"
        End If
        gDeviceName = cmbDeviceType.Text
    End Sub

    Private Sub btnGUI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGUI.Click
        ' The button shows the target language, so "English" means Chinese is current.
        If (btnGUI.Text = "English") Then
            GUI = "en"
        Else
            GUI = "zh"
        End If
        mInit()
    End Sub
End Class
