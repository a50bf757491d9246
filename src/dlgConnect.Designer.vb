<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgConnect
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.txtIPAddr1 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbDeviceType = New System.Windows.Forms.ComboBox()
        Me.labType = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtIPAddr2 = New System.Windows.Forms.TextBox()
        Me.txtIPAddr3 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtIPAddr4 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.PanelTcp = New System.Windows.Forms.Panel()
        Me.btnGUI = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.PanelTcp.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(199, 118)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 27)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 21)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "Connect"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 21)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'txtIPAddr1
        '
        Me.txtIPAddr1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtIPAddr1.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtIPAddr1.Location = New System.Drawing.Point(42, 11)
        Me.txtIPAddr1.MaxLength = 3
        Me.txtIPAddr1.Name = "txtIPAddr1"
        Me.txtIPAddr1.Size = New System.Drawing.Size(30, 23)
        Me.txtIPAddr1.TabIndex = 1
        Me.txtIPAddr1.Text = "192"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(23, 12)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "IP:"
        '
        'cmbDeviceType
        '
        Me.cmbDeviceType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDeviceType.FormattingEnabled = True
        Me.cmbDeviceType.Items.AddRange(New Object() {"DRADEDOR-202(CANNet)", "DRADEDOR-211(CANWiFi)", "DRADEDOR-212(CANNet)"})
        Me.cmbDeviceType.Location = New System.Drawing.Point(95, 33)
        Me.cmbDeviceType.Name = "cmbDeviceType"
        Me.cmbDeviceType.Size = New System.Drawing.Size(151, 20)
        Me.cmbDeviceType.TabIndex = 3
        '
        'labType
        '
        Me.labType.AutoSize = True
        Me.labType.Location = New System.Drawing.Point(12, 36)
        Me.labType.Name = "labType"
        Me.labType.Size = New System.Drawing.Size(77, 12)
        Me.labType.TabIndex = 4
        Me.labType.Text = "Device Type:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label3.Location = New System.Drawing.Point(70, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(16, 16)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "."
        '
        'txtIPAddr2
        '
        Me.txtIPAddr2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtIPAddr2.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtIPAddr2.Location = New System.Drawing.Point(78, 11)
        Me.txtIPAddr2.MaxLength = 3
        Me.txtIPAddr2.Multiline = True
        Me.txtIPAddr2.Name = "txtIPAddr2"
        Me.txtIPAddr2.Size = New System.Drawing.Size(30, 21)
        Me.txtIPAddr2.TabIndex = 5
        Me.txtIPAddr2.Text = "168"
        '
        'txtIPAddr3
        '
        Me.txtIPAddr3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtIPAddr3.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtIPAddr3.Location = New System.Drawing.Point(114, 11)
        Me.txtIPAddr3.MaxLength = 3
        Me.txtIPAddr3.Name = "txtIPAddr3"
        Me.txtIPAddr3.Size = New System.Drawing.Size(30, 23)
        Me.txtIPAddr3.TabIndex = 7
        Me.txtIPAddr3.Text = "1"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label4.Location = New System.Drawing.Point(106, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(16, 16)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "."
        '
        'txtIPAddr4
        '
        Me.txtIPAddr4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtIPAddr4.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtIPAddr4.Location = New System.Drawing.Point(150, 11)
        Me.txtIPAddr4.MaxLength = 3
        Me.txtIPAddr4.Name = "txtIPAddr4"
        Me.txtIPAddr4.Size = New System.Drawing.Size(30, 23)
        Me.txtIPAddr4.TabIndex = 9
        Me.txtIPAddr4.Text = "10"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label5.Location = New System.Drawing.Point(142, 9)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(16, 16)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "."
        '
        'PanelTcp
        '
        Me.PanelTcp.Controls.Add(Me.txtIPAddr4)
        Me.PanelTcp.Controls.Add(Me.txtIPAddr3)
        Me.PanelTcp.Controls.Add(Me.txtIPAddr2)
        Me.PanelTcp.Controls.Add(Me.txtIPAddr1)
        Me.PanelTcp.Controls.Add(Me.Label1)
        Me.PanelTcp.Controls.Add(Me.Label3)
        Me.PanelTcp.Controls.Add(Me.Label4)
        Me.PanelTcp.Controls.Add(Me.Label5)
        Me.PanelTcp.Location = New System.Drawing.Point(53, 62)
        Me.PanelTcp.Name = "PanelTcp"
        Me.PanelTcp.Size = New System.Drawing.Size(193, 47)
        Me.PanelTcp.TabIndex = 12
        '
        'btnGUI
        '
        Me.btnGUI.Location = New System.Drawing.Point(284, 3)
        Me.btnGUI.Name = "btnGUI"
        Me.btnGUI.Size = New System.Drawing.Size(70, 26)
        Me.btnGUI.TabIndex = 13
        Me.btnGUI.Text = "英文"
        Me.btnGUI.UseVisualStyleBackColor = True
        '
        'dlgConnect
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(357, 156)
        Me.Controls.Add(Me.btnGUI)
        Me.Controls.Add(Me.PanelTcp)
        Me.Controls.Add(Me.labType)
        Me.Controls.Add(Me.cmbDeviceType)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgConnect"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Connect Device"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.PanelTcp.ResumeLayout(False)
        Me.PanelTcp.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents txtIPAddr1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbDeviceType As System.Windows.Forms.ComboBox
    Friend WithEvents labType As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtIPAddr2 As System.Windows.Forms.TextBox
    Friend WithEvents txtIPAddr3 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtIPAddr4 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents PanelTcp As System.Windows.Forms.Panel
    Friend WithEvents btnGUI As System.Windows.Forms.Button

End Class
