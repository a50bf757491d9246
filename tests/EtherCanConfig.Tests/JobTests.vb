' One test a job, through the program's own forms against the device stand-in.
Public Class JobTests
    Const Wired As Integer = 0
    Const WiFi As Integer = 1

    <Fact>
    Public Sub StartAndLanguage()
        ' The first dialog is expected to open in Chinese with "zh". Each btnGUI click toggles the
        ' language, so two clicks bring it back to Chinese.
        GUI = "zh"
        Using dlg As New dlgConnect()
            dlg.Show()
            Assert.Equal(3, dlg.cmbDeviceType.Items.Count)
            Assert.Equal("连接", dlg.OK_Button.Text)
            dlg.btnGUI.PerformClick()
            Assert.Equal({"Connect Device", "Device Type:", "Connect", "Cancel", "中文"},
                         {dlg.Text, dlg.labType.Text, dlg.OK_Button.Text, dlg.Cancel_Button.Text, dlg.btnGUI.Text})
            dlg.btnGUI.PerformClick()
            Assert.Equal({"连接设备", "设备类型:", "English"}, {dlg.Text, dlg.labType.Text, dlg.btnGUI.Text})
        End Using
        Using device As New Device("--model", "1"), form As FrmCANet = Connect(WiFi, device.Address)
            Assert.Equal("CANWifi", gDeviceType)
            Assert.Equal("DRADEDOR-211(CANWiFi)", gDeviceName)
            Assert.Equal(device.Address, form.TreeViewDevices.Nodes("1").Text)
            device.WaitFor("connection from")
        End Using
    End Sub

    <Fact>
    Public Sub ConnectInConfigurationMode()
        For Each version As String() In {({"4,0,1,0", "401", ""}), ({"5,0,1,0", "501", "--M"}), ({"6,0,1,0", "601", "--ST"}), ({"35,29,71,1", "302", ""})}
            Using device As New Device("--version", version(0), "--sn", "AB345678901"), form As FrmCANet = Connect(Wired, device.Address)
                Dim root As TreeNode = form.TreeViewDevices.Nodes("1")
                Assert.Equal(device.Address, root.Text)
                Assert.Equal({"IP Address Info", "CAN1 Info", "CAN2 Info"}, {root.Nodes(0).Text, root.Nodes(1).Text, root.Nodes(2).Text})
                Assert.True(form.btnUpLoad.Enabled And form.btnDownLoad.Enabled And form.btnOpen.Enabled And form.btnSaveAs.Enabled)
                Assert.Equal("DRADEDOR-202(CANNet)" & version(2) & vbCrLf & "DeviceSN:AB345678901" & vbCrLf & "Ver:" & version(1), form.labDevice.Text)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub ConnectErrors()
        GUI = "en"
        Using device As New Device("--model", "1"), form As FrmCANet = Connect(Wired, device.Address)
            Assert.Equal({"Device type fault"}, Shown.ToArray())
            Assert.False(form.btnUpLoad.Enabled Or form.btnDownLoad.Enabled Or form.btnOpen.Enabled Or form.btnSaveAs.Enabled)
        End Using
        For Each address As String In {"127.0.2.1", "127.0.2."}
            Using form As FrmCANet = Connect(Wired, address)
                Assert.Equal({"Device Connect Fault"}, Shown.ToArray())
                Assert.True(form.btnConnect.Enabled)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub ReadParametersWired()
        Using device As New Device("--version", "5,0,1,0"), form As FrmCANet = Connect(Wired, device.Address)
            Click(form.btnUpLoad)
            Assert.Equal({"UpLoad Data Success!"}, Shown.ToArray())
            Dim net As String = device.Network
            ' The gateway is the listen address with its last part replaced by 254. Values show
            ' each dotted part with a leading space.
            Assert.Equal({Spaced(device.Address), Spaced(net & "254"), " 255. 255. 255. 0"}, Values(form.ListViewComm))
            Assert.Equal({"4001", "3", "0", "2", "1", Spaced(net & "100"), "8001", Spaced(net & "111"), "8011", Spaced(net & "112"), "8012", Spaced(net & "113"), "8013"}, Values(form.ListViewCan1))
            Assert.Equal({"4002", "12", "0", "2", "1", Spaced(net & "101"), "8002", Spaced(net & "121"), "8021", Spaced(net & "122"), "8022", Spaced(net & "123"), "8023"}, Values(form.ListViewCan2))
            ' Filter(&H100, &H1FF, False) for channel 1 gives the little-endian bytes 00 01 00 00
            ' FF 01 00 00. FilterBytes' second argument is zero-based, so 0 is CAN1.
            Assert.Equal(New Byte() {0, 1, 0, 0, &HFF, 1, 0, 0}, FilterBytes(form, 0, 0))
            ' Channel 2 entry 1 starts at 0x18FF0002, giving bytes 02 00 FF 18. OR-ing 0x40 into
            ' the top byte turns 0x18 into 0x58, and the end ID 0x18FFFF02 becomes 02 FF FF 58.
            Assert.Equal(New Byte() {2, 0, &HFF, &H58, 2, &HFF, &HFF, &H58}, FilterBytes(form, 1, 1))
        End Using
        ' These version bytes must read as "302". CAN2 then keeps only 7 rows, and no filter item
        ' (para 8) is ever requested, which the log confirms.
        Using device As New Device("--version", "35,29,71,1"), form As FrmCANet = Connect(Wired, device.Address)
            Click(form.btnUpLoad)
            Assert.Equal(7, form.ListViewCan2.Items.Count)
            Assert.Equal("12", form.ListViewCan2.Items("Can Baud").SubItems(1).Text)
            Assert.DoesNotContain("para 8", device.Log())
        End Using
    End Sub

    <Fact>
    Public Sub ReadParametersWiFi()
        ' For WiFi, network item 1 is 17 bytes: IP, gateway, mask, DNS (the gateway again) and a
        ' DHCP byte of 0. The form shows these as five rows, followed by the 20-byte text items.
        Using device As New Device("--model", "1"), form As FrmCANet = Connect(WiFi, device.Address)
            Click(form.btnUpLoad)
            Assert.Equal({"Read param success!"}, Shown.ToArray())
            Dim net As String = device.Network
            ' Text items are 20 zero-filled bytes, so the form keeps the trailing Chr(0)
            ' characters and the expected strings must be padded to match.
            Dim pad As Func(Of String, String) = Function(s) s.PadRight(20, Chr(0))
            Assert.Equal({Spaced(device.Address), Spaced(net & "254"), " 255. 255. 255. 0", Spaced(net & "254"), " 0",
                          pad("Workshop"), " 3", pad("12345678"), " 2", pad("Office"), pad("87654321"), " 1"}, Values(form.ListViewComm))
            Assert.Equal({"4001", "3", "0", "2", "1", Spaced(net & "100"), "8001"}, Values(form.ListViewCan1))
            Assert.Equal({"4002", "12", "0", "2", "1", Spaced(net & "101"), "8002"}, Values(form.ListViewCan2))
            ' CAN1 entry 1 is 0x18FF0001 to 0x18FFFF01 with the extended flag, which gives 01 00
            ' FF 58 and 01 FF FF 58.
            Assert.Equal(New Byte() {1, 0, &HFF, &H58, 1, &HFF, &HFF, &H58}, FilterBytes(form, 0, 1))
        End Using
    End Sub

    <Fact>
    Public Sub BrowseAndEdit()
        Using device As New Device(), form As FrmCANet = Connect(Wired, device.Address)
            Click(form.btnUpLoad)
            PickNode(form, "CAN2 Info")
            Assert.Equal("CAN2 Info", form.labItems.Text)
            ' Picking a node shows only its own list, while panelComm stays visible for editing.
            Assert.True(form.ListViewCan2.Visible And Not form.ListViewCan1.Visible And Not form.ListViewComm.Visible And form.panelComm.Visible)
            GUI = "zh"
            PickRow(form.ListViewCan2, "Tcp Port")
            ' Switching GUI to "zh" before picking a row is enough for the caption to come out in
            ' Chinese. The name and value are not translated.
            Assert.Equal({"Tcp Port", "4002", "设置Tcp Server模式的tcp端口号,Can2默认值：4002"},
                         {form.labComName.Text, form.txtComEdit.Text, form.labCaption.Text})
            GUI = "en"
            PickRow(form.ListViewCan2, "Remote Port")
            Assert.Equal("Set remote ip port,Onle can set it at tcp client mode and udp mode,can2 default port is 8002", form.labCaption.Text)
            ' An untouched row is not red. Setting txtComEdit.Text writes the row value at once
            ' and colours the row red.
            Assert.NotEqual(Color.Red, form.ListViewCan2.Items("Remote Port").BackColor)
            form.txtComEdit.Text = "9102"
            Assert.Equal("9102", form.ListViewCan2.Items("Remote Port").SubItems(1).Text)
            Assert.Equal(Color.Red, form.ListViewCan2.Items("Remote Port").BackColor)

            PickNode(form, "IP Address Info")
            PickRow(form.ListViewComm, "GateWay")
            Assert.True(form.panelComm.Visible)
            Assert.Equal({"GateWay", "Set gateway ,default is:192.168.1.1"}, {form.labComName.Text, form.labCaption.Text})
            form.txtComEdit.Text = "127.0.1.1"
            Assert.Equal("127.0.1.1", form.ListViewComm.Items("GateWay").SubItems(1).Text)
            Assert.Equal(Color.Red, form.ListViewComm.Items("GateWay").BackColor)
        End Using
    End Sub

    <Fact>
    Public Sub CanIdFilters()
        Using device As New Device(), form As FrmCANet = Connect(Wired, device.Address)
            Click(form.btnUpLoad)
            PickNode(form, "CAN1 Info")
            PickRow(form.ListViewCan1, "Can Filter")
            Assert.True(form.gpbFilter_V3.Visible)
            ' Filters are listed in hex without the 0x40 flag bits and with the mode as a word.
            Assert.Equal({"Standard 100 1FF", "Extend 18FF0001 18FFFF01"}, FilterRows(form))

            ' Adding Extend 0 to 1FFFFFFF stores 0x1FFFFFFF with 0x40 OR-ed into its top byte, so
            ' 0x1F becomes 0x5F and the start becomes 00 00 00 40. The count rises from 2 to 3 in
            ' both labNum and the list row.
            form.cmbFilterMode_V3.Text = "Extend"
            form.txtStartID_V3.Text = "0"
            form.txtStopID_V3.Text = "1FFFFFFF"
            form.btnAddFilter_V3.PerformClick()
            Assert.Equal({"3", "3"}, {form.labNum.Text, form.ListViewCan1.Items("Can Filter").SubItems(1).Text})
            Assert.Equal(New Byte() {0, 0, 0, &H40, &HFF, &HFF, &HFF, &H5F}, FilterBytes(form, 0, 2))
            form.refresh_Filter_View(0)
            Assert.Equal({"Standard 100 1FF", "Extend 18FF0001 18FFFF01", "Extend 0 1FFFFFFF"}, FilterRows(form))

            ' Deleting entry 0 moves the later entries down one place, so the old entry 1 becomes
            ' 0 and the new filter becomes 1.
            form.lvFilter_V3.Items(0).Selected = True
            form.btnDelFilter_V3.PerformClick()
            Assert.Equal({"2", "2"}, {form.labNum.Text, form.ListViewCan1.Items("Can Filter").SubItems(1).Text})
            Assert.Equal(New Byte() {1, 0, &HFF, &H58, 1, &HFF, &HFF, &H58}, FilterBytes(form, 0, 0))
            Assert.Equal(New Byte() {0, 0, 0, &H40, &HFF, &HFF, &HFF, &H5F}, FilterBytes(form, 0, 1))
        End Using
    End Sub

    <Fact>
    Public Sub WriteParametersWired()
        ' Can Baud 305419896 is 0x12345678, which DownLoadPara sends low byte first as 78 56 34 12
        ' under com 2, para 1, channel 1. UDP Port3 is para &H37 and is sent only for "501".
        Using device As New Device("--version", "5,0,1,0"), form As FrmCANet = Connect(Wired, device.Address)
            Click(form.btnUpLoad)
            Edit(form, "IP Address Info", form.ListViewComm, "Subnet Mask", "255.255.0.0")
            Edit(form, "CAN1 Info", form.ListViewCan1, "Can Baud", "305419896")
            Edit(form, "CAN1 Info", form.ListViewCan1, "UDP Port3", "7012")
            Edit(form, "CAN2 Info", form.ListViewCan2, "Remote IP", "127.0.1.200")
            PickRow(form.ListViewCan2, "Can Filter")
            form.txtStartID_V3.Text = "7F0"
            form.txtStopID_V3.Text = "7FF"
            ' The mode is left unchanged, and the entry is expected back as standard 7F0 to 7FF
            ' with no flag bits: F0 07 00 00 FF 07 00 00.
            form.btnAddFilter_V3.PerformClick()
            Click(form.btnDownLoad)
            Assert.Equal({"Download data Success!"}, Shown.ToArray())
            Assert.Contains("com 2 para 1 ch 1 idx 0 payload 78 56 34 12", device.Log())
            ' com 14 para 1 is the closing all-zero write, sent only after every earlier write has
            ' succeeded.
            Assert.Contains("com 14 para 1", device.Log())

            Click(form.btnUpLoad)
            Assert.Equal(" 255. 255. 0. 0", form.ListViewComm.Items("Subnet Mask").SubItems(1).Text)
            Assert.Equal("305419896", form.ListViewCan1.Items("Can Baud").SubItems(1).Text)
            Assert.Equal("7012", form.ListViewCan1.Items("UDP Port3").SubItems(1).Text)
            Assert.Equal(" 127. 0. 1. 200", form.ListViewCan2.Items("Remote IP").SubItems(1).Text)
            Assert.Equal("3", form.ListViewCan2.Items("Can Filter").SubItems(1).Text)
            Assert.Equal(New Byte() {&HF0, 7, 0, 0, &HFF, 7, 0, 0}, FilterBytes(form, 1, 2))
        End Using
    End Sub

    <Fact>
    Public Sub WriteParametersWiFi()
        Using device As New Device("--model", "1"), form As FrmCANet = Connect(WiFi, device.Address)
            Click(form.btnUpLoad)
            Edit(form, "IP Address Info", form.ListViewComm, "Wifi SSID", "Lab")
            Edit(form, "IP Address Info", form.ListViewComm, "Key Type", "2")
            Edit(form, "IP Address Info", form.ListViewComm, "DNS", "127.0.1.53")
            Edit(form, "CAN1 Info", form.ListViewCan1, "Can Baud", "10")
            Edit(form, "CAN2 Info", form.ListViewCan2, "Tcp Port", "5002")
            Click(form.btnDownLoad)
            Assert.Equal({"Download data Success!"}, Shown.ToArray())

            Click(form.btnUpLoad)
            ' "Lab" is written into a 20-byte item, so it comes back zero-filled to 20 characters.
            Assert.Equal("Lab".PadRight(20, Chr(0)), form.ListViewComm.Items("Wifi SSID").SubItems(1).Text)
            Assert.Equal(" 2", form.ListViewComm.Items("Key Type").SubItems(1).Text)
            Assert.Equal(" 127. 0. 1. 53", form.ListViewComm.Items("DNS").SubItems(1).Text)
            Assert.Equal("12345678".PadRight(20, Chr(0)), form.ListViewComm.Items("Key").SubItems(1).Text)
            Assert.Equal("10", form.ListViewCan1.Items("Can Baud").SubItems(1).Text)
            Assert.Equal("12", form.ListViewCan2.Items("Can Baud").SubItems(1).Text)
            Assert.Equal("5002", form.ListViewCan2.Items("Tcp Port").SubItems(1).Text)
        End Using
    End Sub

    <Fact>
    Public Sub SaveAndOpenParameterFile()
        ' Each setup is a model and its version bytes: wired "501" and WiFi "401".
        For Each setup As String() In {({"0", "5,0,1,0"}), ({"1", "4,0,1,0"})}
            Using device As New Device("--model", setup(0), "--version", setup(1)), form As FrmCANet = Connect(CInt(setup(0)), device.Address)
                Click(form.btnUpLoad)
                Dim lists() As ListView = {form.ListViewComm, form.ListViewCan1, form.ListViewCan2}
                Dim saved As New List(Of String())
                For Each list As ListView In lists
                    saved.Add(Values(list))
                Next
                ' The clone keeps CAN2 entry 0 as it was before the delete below, so the
                ' comparison after Open checks the file and not the edited state.
                Dim filter As Byte() = CType(FilterBytes(form, 1, 0).Clone(), Byte())
                Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".cfg")
                Click(form.btnSaveAs, file)
                Assert.Equal({"Save As Success!"}, Shown.ToArray())

                Edit(form, "IP Address Info", form.ListViewComm, "IP Address", "1.2.3.4")
                Edit(form, "CAN1 Info", form.ListViewCan1, "Tcp Port", "1")
                PickNode(form, "CAN2 Info")
                PickRow(form.ListViewCan2, "Can Filter")
                form.lvFilter_V3.Items(0).Selected = True
                form.btnDelFilter_V3.PerformClick()
                ' Open must undo the IP edit, the port edit and the filter delete, restoring all
                ' three lists and the filter.
                Click(form.btnOpen, file)
                Assert.Equal({"Read CFG ok"}, Shown.ToArray())
                For i As Integer = 0 To lists.Length - 1
                    Assert.Equal(saved(i), Values(lists(i)))
                Next
                Assert.Equal(filter, FilterBytes(form, 1, 0))
                Assert.Equal(Spaced(device.Address), form.TreeViewDevices.Nodes("1").Text)
                IO.File.Delete(file)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub FirmwareUpdate()
        ' The image is 600 bytes for model 0 and 1000 for model 1. Random is seeded with the
        ' model, so each run sends the same bytes.
        For model As Integer = 0 To 1
            Dim sent As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".bin")
            Dim received As String = sent & ".received"
            Dim image(599 + 400 * model) As Byte
            Call New Random(model).NextBytes(image)
            IO.File.WriteAllBytes(sent, image)
            Using device As New Device("--model", model.ToString(), "--mode", "1", "--sn", "FW345678901", "--image", received), form As FrmCANet = Connect(model, device.Address)
                ' In update mode only btnDownApp is expected to be enabled, not the parameter
                ' jobs.
                Assert.True(form.btnDownApp.Enabled)
                Assert.False(form.btnUpLoad.Enabled)
                Click(form.btnDownApp)
                Assert.Equal("DeviceSN:FW345678901", form.labSn.Text)
                Click(form.btnOpenFile, sent)
                Assert.Equal({"down app success"}, Shown.ToArray())
                Assert.Equal({100, "100%"}, {form.ProgressBar1.Value, form.labProcess.Text})
                device.WaitFor("image written")
                Assert.Equal(image, IO.File.ReadAllBytes(received))
            End Using
            IO.File.Delete(sent)
            IO.File.Delete(received)
        Next
    End Sub

    <Fact>
    Public Sub KeepAlive()
        Using device As New Device(), form As FrmCANet = Connect(Wired, device.Address)
            ' The log is checked first, so the later com 13 read must arrive by itself without any
            ' click, within WaitFor's 10 seconds.
            Assert.DoesNotContain("com 13", device.Log())
            device.WaitFor("com 13 para 1 ch 0 idx 0")
        End Using
    End Sub

    <Fact>
    Public Sub DeviceGoneDuringAJob()
        Using device As New Device(), form As FrmCANet = Connect(Wired, device.Address)
            Click(form.btnUpLoad)
            device.Dispose()
            Click(form.btnDownLoad)
            Assert.Equal("down Device Param Fault!", Shown(Shown.Count - 1))
            Assert.True(form.btnConnect.Enabled)
            Click(form.btnUpLoad)
            ' After the fault, the upload click is expected to show no message at all.
            Assert.Empty(Shown)
        End Using
    End Sub
End Class
