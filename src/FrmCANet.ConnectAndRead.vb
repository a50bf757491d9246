' Connects the form to a device over TCP, identifies it and reads its parameters with a
' request-and-poll protocol. Connect opens the socket and starts an asynchronous read chain in
' DoRead. DoRead stores each reply in the shared readBuffer and raises flags such as RecOK. Each
' query here builds a 13-byte frame, clears RecOK and sends it through SendData, then spins the UI
' thread with Sleep and DoEvents until RecOK appears or 4 seconds pass. After a connection,
' ConnectDevice runs getMode, getSnMode1 and getVer in that order, and the upload routines chain
' many SendUploadPara calls, each followed by doWithUpload or doWithUploadWifi.
Imports System.Threading
Imports System.Net
Imports System.Net.Sockets

Partial Public Class FrmCANet
    Inherits System.Windows.Forms.Form

	''' <summary>
	''' Sets button, column and label captions for the language in EtherCanConfig.GUI; only "zh" and
	''' "en" are handled, and any other value leaves the designer captions as they are.
	''' </summary>
	Sub mInit()
        Select Case EtherCanConfig.GUI
            Case "zh"
                btnDownApp.Text = "升级固件"
                btnSaveAs.Text = "保存参数文件"
                btnOpen.Text = "打开参数文件"
                btnDownLoad.Text = "下载参数"
                btnUpLoad.Text = "读参数"
                btnConnect.Text = "连接设备"
                btnDelFilter_V3.Text = "删除"
                btnAddFilter_V3.Text = "添加"
                ColumnHeader5.Text = "模式"
                ColumnHeader6.Text = "起始帧ID(HEX)"
                ColumnHeader7.Text = "结束帧ID(HEX)"
                Label45.Text = "结束ID:   0x"
                Label46.Text = "起始ID: 0x"
                Label47.Text = "模式:"
                ToolStripStatusLabel1.Text = "示例科技有限公司   www.devices.example"
            Case "en"
                btnDownApp.Text = "UpDate App"
                btnSaveAs.Text = "SaveAs"
                btnOpen.Text = "Open"
                btnDownLoad.Text = "DownLoad"
                btnUpLoad.Text = "UpLoad"
                btnConnect.Text = "Connect"
                btnDelFilter_V3.Text = "Del"
                btnAddFilter_V3.Text = "Add"
                ColumnHeader5.Text = "mode"
                ColumnHeader6.Text = "Start ID(HEX)"
                ColumnHeader7.Text = "End ID(HEX)"
                Label45.Text = "End ID:   0x"
                Label46.Text = "Start ID: 0x"
                Label47.Text = "Mode:"
                ToolStripStatusLabel1.Text = "Example Technology Co.,Ltd   www.devices.example"
        End Select
	End Sub
	''' <summary>
	''' Returns True only when the socket reports Connected; a parse failure, a refused connection
	''' or any other exception ends in False. The address is also kept in mIPAddress.
	''' </summary>
	Function Connect(ByVal mip As String) As Boolean
		mIPAddress = mip
		Try
			' The address must be a literal IP. A malformed string throws into the Catch, which
			' returns False.
			Dim ipAd As IPAddress = IPAddress.Parse(mIPAddress)
			' The client of an earlier connection is closed first, which ends its read.
			mTcp.Client.Close()
			' The host-and-port constructor connects before returning and throws if it cannot, so
			' the wait below normally ends on its first pass.
			mTcp = New TcpClient(mIPAddress, mPort)

			' Waits at most about 1000 ms for Connected, sleeping 1 ms and pumping messages so the
			' form stays responsive.
			Dim t1 As DateTime = Now
			Do

				If ((Now - t1).TotalMilliseconds > 1000 Or mTcp.Client.Connected) Then Exit Do
				Thread.Sleep(1)
				Application.DoEvents()
			Loop
			If mTcp.Client.Connected Then
				' Starts the read chain; passing mTcp as the state lets DoRead end the read on
				' this exact client even after mTcp is replaced.
				mTcp.GetStream().BeginRead(readBuffer, 0, READ_BUFFER_SIZE, AddressOf DoRead, mTcp)
				Return True
			Else
				Return False
			End If
		Catch ex As Exception
			Return False
		End Try
	End Function

	''' <summary>
	''' Writes mLen bytes from mStart under a lock on the stream, the same object DoRead locks
	''' around EndRead. A write error shows the exception text, closes the socket and returns False;
	''' with no connection it only marks the form disconnected and re-enables the Connect button.
	''' </summary>
	Private Function SendData(ByVal sendBytes As Byte(), ByVal mStart As Integer, ByVal mLen As Integer) As Boolean
		If mTcp.Client.Connected Then
			Try
				SyncLock mTcp.GetStream()
					' Reset on every send here and on every non-empty read in DoRead.
					ConnetIntervalTimer = 0
					mTcp.GetStream().Write(sendBytes, mStart, mLen)
				End SyncLock
				Return True
			Catch ex As Exception
				MsgBox(ex.ToString)
                mTcp.Client.Close()
                Return False
			End Try
		Else
			isConnect = False
            btnConnect.Enabled = True
		End If
	End Function

    ''' <summary>
    ''' Completes one asynchronous read on a callback thread rather than the UI thread, and sets the
    ''' flags that the polling loops on the UI thread check.
    ''' </summary>
    Private Sub DoRead(ByVal ar As IAsyncResult)
        Dim readLen As Integer, i As Integer
        ' The read belongs to the client that started it, which mTcp may no longer be.
        Dim tcp As TcpClient = ar.AsyncState
        Try
            SyncLock tcp.GetStream()
                readLen = tcp.GetStream().EndRead(ar)
            End SyncLock
            ' A read of 0 bytes means the peer closed the stream; no new read is started, so the
            ' chain stops.
            recLen = readLen

            If (readLen > 0) Then
                ConnetIntervalTimer = 0
                ' A reply counts as an answer to a query only if it echoes the request header
                ' (byte 0 = 0x10, byte 3 = 8) and is at least 13 bytes, the size of every request
                ' sent here.
                If (readBuffer(0) = &H10 And readBuffer(3) = &H8 And readLen >= 13) Then RecOK = True    '收到数据
                If (readBuffer(0) = &HAA) Then
                    RecCanopen = True
                    For i = 0 To readLen - 1
                        ' Hex gives no leading zero, so bytes 0x0A 0x01 append "A 1 "; the text
                        ' keeps growing across replies because nothing here clears it.
                        recCOStr = recCOStr + Hex(readBuffer(i)) + " "
                    Next
                End If
                If (readBuffer(0) = &HA Or readBuffer(0) = &H8A) Then
                    appRecOK = True
                End If
                ' Re-arms the read into the same readBuffer, so each reply replaces the bytes of
                ' the previous one.
                tcp.GetStream().BeginRead(readBuffer, 0, READ_BUFFER_SIZE, AddressOf DoRead, tcp)
            End If
        Catch e As Exception
            ' Any failure, such as the client having been closed by Connect or SendData, closes
            ' this read's client and ends the chain.
            tcp.Client.Close()
        End Try
    End Sub

    Private Sub FrmCANet_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        mInit()
        PanelFirst.Dock = DockStyle.Fill
        TreeViewDevices.Dock = DockStyle.Fill
        ' Created here, before ConnectDevice, because Connect closes mTcp.Client before opening a
        ' new client. With mTcp unset, that call would throw into Connect's Catch and report
        ' failure.
        mTcp = New TcpClient()
        Panel12.Dock = DockStyle.Fill
        Panel7.Dock = DockStyle.Fill
        ConnectDevice(gDeviceIP)
        gpbFilter_V3.Dock = DockStyle.Fill
        panelComm.Dock = DockStyle.Fill
        ' ReDim takes an upper bound, so each channel gets FILTER_NUM + 1 filter entries. The loop
        ' gives entries 0 to FILTER_NUM - 1 an 8-byte mBuf (bounds 0 to 7).
        ReDim gCANSet(0).CanFilter(CInt(FILTER_NUM))
        ReDim gCANSet(1).CanFilter(CInt(FILTER_NUM))
        For i As Integer = 0 To FILTER_NUM - 1
            ReDim gCANSet(0).CanFilter(i).mBuf(7)
            ReDim gCANSet(1).CanFilter(i).mBuf(7)
        Next
    End Sub
    ''' <summary>
    ''' Builds the version text from reply bytes 9 to 12, each written as a decimal number, then
    ''' joined. For example, 4, 0, 1, 0 gives "4010" and 6, 0, 1, 0 gives "6010". After 4000 ms with
    ''' no reply it drops the connection and shows a message.
    ''' </summary>
    Function getVer() As String
        Dim sendBuf(100) As Byte
        Dim StartTime As DateTime

        ' Same 13-byte frame layout as SendUploadPara, with command 4 in byte 5 and all parameter
        ' bytes zero.
        sendBuf(0) = &H10
        sendBuf(1) = 0
        sendBuf(2) = 0
        sendBuf(3) = 8
        sendBuf(4) = 0
        sendBuf(5) = 4
        sendBuf(6) = 0
        sendBuf(7) = 0
        sendBuf(8) = 0
        sendBuf(9) = 0
        sendBuf(10) = 0
        sendBuf(11) = 0
        sendBuf(12) = 0

        RecOK = False
        SendData(sendBuf, 0, 13)
        StartTime = Now
        While True
            ' Polls every 9 ms; DoEvents keeps the form painting while DoRead sets RecOK on its
            ' own thread.
            Thread.Sleep(9)
            Application.DoEvents()
            Dim Use As TimeSpan = Now - StartTime

            If (RecOK) Then
                Return readBuffer(9).ToString + readBuffer(10).ToString + readBuffer(11).ToString + readBuffer(12).ToString
            Else
                If (Use.TotalMilliseconds > 4000) Then
                    mTcp.Client.Close()
                    isConnect = False
                    btnConnect.Enabled = True
                    MsgBox("get device fault!")
                    Return False
                Else
                End If
            End If
        End While
    End Function

    ''' <summary>
    ''' Sends command 20 and returns reply byte 6, which ConnectDevice splits into a mode (low four
    ''' bits) and a device type (high four bits). On timeout it returns 0, a mode that neither
    ''' branch in ConnectDevice matches.
    ''' </summary>
    Function getMode() As Byte
        Dim sendBuf(100) As Byte
        Dim StartTime As DateTime

        sendBuf(0) = &H10
        sendBuf(1) = 0
        sendBuf(2) = 0
        sendBuf(3) = 8
        sendBuf(4) = 0
        sendBuf(5) = 20
        sendBuf(6) = 0
        sendBuf(7) = 0
        sendBuf(8) = 0
        sendBuf(9) = 0
        sendBuf(10) = 0
        sendBuf(11) = 0
        sendBuf(12) = 0

        RecOK = False
        SendData(sendBuf, 0, 13)
        StartTime = Now
        While True
            Thread.Sleep(9)
            Application.DoEvents()
            Dim Use As TimeSpan = Now - StartTime

            If (RecOK) Then
                Return readBuffer(6)
            Else
                If (Use.TotalMilliseconds > 4000) Then
                    mTcp.Client.Close()
                    isConnect = False
                    btnConnect.Enabled = True
                    MsgBox("get device fault!")
                    Return 0
                Else
                End If
            End If
        End While
    End Function

    ''' <summary>
    ''' Runs getMode right after connecting and acts on the mode nibble. Mode 1 only shows the name
    ''' and enables firmware upgrade. Mode 2 checks the device type against gDeviceType. On a match
    ''' it enables the parameter buttons, shows PanelModbus, starts TimerStatus and reads serial and
    ''' version.
    ''' </summary>
    Sub ConnectDevice(ByVal mIp As String)
        If (Connect(mIp)) Then
            Dim d As Byte = getMode()
            If ((d And 15) = 1) Then
                labDevice.Text = gDeviceName
                ' Example: d = &H12 gives mode 2 and type 1; d = &H21 gives mode 1 and type 2.
                deviceType = (d >> 4) And 15
                btnDownApp.Enabled = True
            End If
            If (d And 15) = 2 Then
                deviceType = (d >> 4) And 15
                ' Type 1 is accepted only for "CANWifi" and type 0 only for "CANNet"; anything
                ' else shows an error and leaves the parameter buttons disabled.
                If gDeviceType = "CANWifi" And deviceType = 1 Then
                ElseIf gDeviceType = "CANNet" And deviceType = 0 Then
                Else
                    Select Case EtherCanConfig.GUI
                        Case "zh"
                            MsgBox("设备类型选择错误!")
                        Case "en"
                            MsgBox("Device type fault")
                    End Select
                    Exit Sub
                End If
                btnUpLoad.Enabled = True
                btnDownLoad.Enabled = True
                btnOpen.Enabled = True
                btnSaveAs.Enabled = True
                PanelFirst.Visible = False
                PanelModbus.Visible = True
                PanelModbus.Dock = DockStyle.Fill
                isConnect = True
                TimerStatus.Enabled = True
                btnConnect.Enabled = False
                ' Node key "1" is used on the next lines to add the three child nodes;
                ' btnConnect_Click clears the tree before a new connection, so the key is not
                ' already present.
                TreeViewDevices.Nodes.Add("1", mIp, 1, 1)
                TreeViewDevices.Nodes("1").Nodes.Add(mTVDevice1)
                TreeViewDevices.Nodes("1").Nodes.Add(mTVDevice2)
                TreeViewDevices.Nodes("1").Nodes.Add(mTVDevice3)
                TreeViewDevices.Nodes("1").ExpandAll()
                getSnMode1()
                ' The raw version text is normalised: "4010", "6010" and "5010" become "401",
                ' "601" and "501", and the last two also tag the name with "--ST" or "--M". Any
                ' other value except "302" falls back to "401". The upload code below branches on
                ' "302" and "501".
                gVER = getVer()
                If gVER = "3529711" Then
                    gVER = "302"
                End If

                If gVER = "4010" Then
                    gVER = "401"
                End If

                If gVER = "6010" Then
                    gVER = "601"
                    gDeviceName = gDeviceName & "--ST"
                ElseIf gVER = "5010" Then
                    gVER = "501"
                    gDeviceName = gDeviceName & "--M"
                ElseIf gVER <> "302" Then
                    gVER = "401"
                End If
                labDevice.Text = gDeviceName & vbCrLf & "DeviceSN:" & deviceSn & vbCrLf & "Ver:" & gVER
            End If
        Else
            isConnect = False
            btnConnect.Enabled = True
            MsgBox("Device Connect Fault")
        End If
    End Sub

    ' 用TCP连接设备
    Private Sub btnConnect_Click(sender As Object, e As EventArgs) Handles btnConnect.Click
        ' Disables every action button and clears the tree so nothing from the previous device
        ' stays usable; ConnectDevice re-enables what the new device supports.
        btnUpLoad.Enabled = False
        btnDownLoad.Enabled = False
        btnOpen.Enabled = False
        btnSaveAs.Enabled = False
        btnDownApp.Enabled = False
        TreeViewDevices.Nodes.Clear()
        ' Resets the dialog's device type list to its first entry each time it opens.
        dlgConnect.cmbDeviceType.SelectedIndex = 0
        If (dlgConnect.ShowDialog() = DialogResult.OK) Then
            ConnectDevice(dlgConnect.ipAddress)
        End If
    End Sub

    ''' <summary>
    ''' Chooses the upload routine from gDeviceType; both routines stop quietly when a request times
    ''' out.
    ''' </summary>
    Private Sub btnUpLoad_Click(sender As Object, e As EventArgs) Handles btnUpLoad.Click
        If gDeviceType = "CANNet" Then
            uploadData()
        ElseIf gDeviceType = "CANWifi" Then
            uploadDataWifi()
        Else
            MsgBox("Device type fault!")
        End If
    End Sub

    ' 读取终端参数  Wifi
    Sub uploadDataWifi()
        ' Reads the Wifi communication settings (command 13, parameters 1 to 8), then the settings
        ' for CAN channels 1 and 2 (command 10, parameters 1 to 7, channel number in byte 7). Each
        ' handler runs only after its request got a reply, and any timeout exits without the
        ' success message.
        Dim i As Integer
        If isConnect = False Then
            btnConnect.Enabled = True
            Exit Sub
        End If

        newListViewCommWifi() '命令行
        If (Not SendUploadPara(13, 1, 0, 0)) Then Exit Sub
        doWithUploadWifi()

        If (Not SendUploadPara(13, 2, 0, 0)) Then Exit Sub
        doWithUploadWifi()

        If (Not SendUploadPara(13, 3, 0, 0)) Then Exit Sub
        doWithUploadWifi()

        If (Not SendUploadPara(13, 4, 0, 0)) Then Exit Sub
        doWithUploadWifi()

        If (Not SendUploadPara(13, 5, 0, 0)) Then Exit Sub
        doWithUploadWifi()

        If (Not SendUploadPara(13, 6, 0, 0)) Then Exit Sub
        doWithUploadWifi()

        If (Not SendUploadPara(13, 7, 0, 0)) Then Exit Sub
        doWithUploadWifi()

        If (Not SendUploadPara(13, 8, 0, 0)) Then Exit Sub
        doWithUploadWifi()

        newListViewCan1()
        If (Not SendUploadPara(10, 1, 1, 0)) Then Exit Sub
        doWithUploadWifi()

        If (Not SendUploadPara(10, 2, 1, 0)) Then Exit Sub
        doWithUploadWifi()

        If (Not SendUploadPara(10, 3, 1, 0)) Then Exit Sub
        doWithUploadWifi()

        If (Not SendUploadPara(10, 4, 1, 0)) Then Exit Sub
        doWithUploadWifi()

        If (Not SendUploadPara(10, 5, 1, 0)) Then Exit Sub
        doWithUploadWifi()

        If (Not SendUploadPara(10, 6, 1, 0)) Then Exit Sub
        doWithUploadWifi()

        If (Not SendUploadPara(10, 7, 1, 0)) Then Exit Sub
        doWithUploadWifi()
        If (gVER = "302") Then
        Else

            ' The filter count is taken from gCANSet(0) as it stands after this channel's earlier
            ' replies were handled. Filter i is requested with parameter 8 and index i in byte 8.
            ' Version "302" skips the filters.
            If (gCANSet(0).CanFilterNum > 0) Then
                For i = 0 To CInt(gCANSet(0).CanFilterNum) - 1
                    If (Not SendUploadPara(10, 8, 1, CByte(i))) Then Exit Sub
                    doWithUploadWifi()
                Next
            End If
        End If

        ' Channel 2 repeats the channel 1 sequence with 2 in byte 7.
        newListViewCan2()
        If (Not SendUploadPara(10, 1, 2, 0)) Then Exit Sub
        doWithUploadWifi()

        If (Not SendUploadPara(10, 2, 2, 0)) Then Exit Sub
        doWithUploadWifi()

        If (Not SendUploadPara(10, 3, 2, 0)) Then Exit Sub
        doWithUploadWifi()

        If (Not SendUploadPara(10, 4, 2, 0)) Then Exit Sub
        doWithUploadWifi()

        If (Not SendUploadPara(10, 5, 2, 0)) Then Exit Sub
        doWithUploadWifi()

        If (Not SendUploadPara(10, 6, 2, 0)) Then Exit Sub
        doWithUploadWifi()

        If (Not SendUploadPara(10, 7, 2, 0)) Then Exit Sub
        doWithUploadWifi()

        If (gVER = "302") Then
        Else

            If (gCANSet(1).CanFilterNum > 0) Then
                For i = 0 To CInt(gCANSet(1).CanFilterNum) - 1
                    If (Not SendUploadPara(10, 8, 2, CByte(i))) Then Exit Sub
                    doWithUploadWifi()
                Next
            End If
        End If

        MsgBox("Read param success!")
    End Sub

    ' 读取终端参数  CANNet
    Sub uploadData()
        ' CANNet variant: it reads only three communication parameters. For version "501" it also
        ' requests parameters 22, 23, 38, 39, 54 and 55 for each channel before the filters.
        Dim i As Integer
        If isConnect = False Then
            btnConnect.Enabled = True
            Exit Sub
        End If

        newListViewComm()
        If (Not SendUploadPara(13, 1, 0, 0)) Then Exit Sub
        doWithUpload()

        If (Not SendUploadPara(13, 2, 0, 0)) Then Exit Sub
        doWithUpload()

        If (Not SendUploadPara(13, 3, 0, 0)) Then Exit Sub
        doWithUpload()

        newListViewCan1()
        If (Not SendUploadPara(10, 1, 1, 0)) Then Exit Sub
        doWithUpload()

        If (Not SendUploadPara(10, 2, 1, 0)) Then Exit Sub
        doWithUpload()

        If (Not SendUploadPara(10, 3, 1, 0)) Then Exit Sub
        doWithUpload()

        If (Not SendUploadPara(10, 4, 1, 0)) Then Exit Sub
        doWithUpload()

        If (Not SendUploadPara(10, 5, 1, 0)) Then Exit Sub
        doWithUpload()

        If (Not SendUploadPara(10, 6, 1, 0)) Then Exit Sub
        doWithUpload()

        If (Not SendUploadPara(10, 7, 1, 0)) Then Exit Sub
        doWithUpload()

        If gVER = "501" Then
            If (Not SendUploadPara(10, 22, 1, 0)) Then Exit Sub
            doWithUpload()
            If (Not SendUploadPara(10, 23, 1, 0)) Then Exit Sub
            doWithUpload()
            If (Not SendUploadPara(10, 38, 1, 0)) Then Exit Sub
            doWithUpload()
            If (Not SendUploadPara(10, 39, 1, 0)) Then Exit Sub
            doWithUpload()
            If (Not SendUploadPara(10, 54, 1, 0)) Then Exit Sub
            doWithUpload()
            If (Not SendUploadPara(10, 55, 1, 0)) Then Exit Sub
            doWithUpload()
        End If

        If (gVER = "302") Then
        Else

            If (gCANSet(0).CanFilterNum > 0) Then
                ' Example: CanFilterNum = 3 sends index bytes 0, 1 and 2; with 0 the guard skips
                ' the loop.
                For i = 0 To CInt(gCANSet(0).CanFilterNum) - 1
                    If (Not SendUploadPara(10, 8, 1, CByte(i))) Then Exit Sub
                    doWithUpload()
                Next
            End If
        End If

        newListViewCan2()
        If (Not SendUploadPara(10, 1, 2, 0)) Then Exit Sub
        doWithUpload()

        If (Not SendUploadPara(10, 2, 2, 0)) Then Exit Sub
        doWithUpload()

        If (Not SendUploadPara(10, 3, 2, 0)) Then Exit Sub
        doWithUpload()

        If (Not SendUploadPara(10, 4, 2, 0)) Then Exit Sub
        doWithUpload()

        If (Not SendUploadPara(10, 5, 2, 0)) Then Exit Sub
        doWithUpload()

        If (Not SendUploadPara(10, 6, 2, 0)) Then Exit Sub
        doWithUpload()

        If (Not SendUploadPara(10, 7, 2, 0)) Then Exit Sub
        doWithUpload()

        If gVER = "501" Then
            If (Not SendUploadPara(10, 22, 2, 0)) Then Exit Sub
            doWithUpload()
            If (Not SendUploadPara(10, 23, 2, 0)) Then Exit Sub
            doWithUpload()
            If (Not SendUploadPara(10, 38, 2, 0)) Then Exit Sub
            doWithUpload()
            If (Not SendUploadPara(10, 39, 2, 0)) Then Exit Sub
            doWithUpload()
            If (Not SendUploadPara(10, 54, 2, 0)) Then Exit Sub
            doWithUpload()
            If (Not SendUploadPara(10, 55, 2, 0)) Then Exit Sub
            doWithUpload()
        End If

        If (gVER = "302") Then
        Else
            If (gCANSet(1).CanFilterNum > 0) Then
                For i = 0 To CInt(gCANSet(1).CanFilterNum) - 1
                    If (Not SendUploadPara(10, 8, 2, CByte(i))) Then Exit Sub
                    doWithUpload()
                Next
            End If
        End If

        MsgBox("UpLoad Data Success!")
    End Sub

    ''' <summary>
    ''' Sends one read request and waits for a reply that sets RecOK. The 13-byte frame holds 0x10
    ''' in byte 0, 8 in byte 3, com, para, p2 and p3 in bytes 5 to 8, and zero elsewhere.
    ''' SendUploadPara(10, 8, 2, 3) is the request the upload loops send for filter index 3 on
    ''' channel 2.
    ''' </summary>
    Function SendUploadPara(ByVal com As Byte, ByVal para As Byte, ByVal p2 As Byte, ByVal p3 As Byte) As Boolean
        Dim sendBuf(100) As Byte
        Dim StartTime As DateTime

        sendBuf(0) = &H10
        sendBuf(1) = 0
        sendBuf(2) = 0
        sendBuf(3) = 8
        sendBuf(4) = 0
        sendBuf(5) = com
        sendBuf(6) = para
        sendBuf(7) = p2
        sendBuf(8) = p3
        sendBuf(9) = 0
        sendBuf(10) = 0
        sendBuf(11) = 0
        sendBuf(12) = 0

        ' RecOK is cleared before sending so a flag left from an earlier reply cannot end this
        ' wait.
        RecOK = False
        SendData(sendBuf, 0, 13)
        StartTime = Now
        While (True)
            Thread.Sleep(9)
            Application.DoEvents()
            Dim Use As TimeSpan = Now - StartTime

            If (RecOK) Then
                Return True
            Else
                ' A 4000 ms timeout closes the socket and marks the form disconnected, and unlike
                ' getVer and getMode it shows no message.
                If (Use.TotalMilliseconds > 4000) Then
                    mTcp.Client.Close()
                    isConnect = False
                    btnConnect.Enabled = True
                    Return False
                Else
                End If
            End If
        End While
    End Function

    ' 显示参数  CANNet
    Sub newListViewComm()
        ' Each row uses its caption as key, so other code can reach it with Items("IP Address");
        ' the blank subitem holds the value column.
        ListViewComm.Items.Clear()
        ListViewComm.Items.Add("IP Address", "IP Address", 0)
        ListViewComm.Items("IP Address").SubItems.Add(" ")

        ListViewComm.Items.Add("GateWay", "GateWay", 0)
        ListViewComm.Items("GateWay").SubItems.Add(" ")

        ListViewComm.Items.Add("Subnet Mask", "Subnet Mask", 0)
        ListViewComm.Items("Subnet Mask").SubItems.Add(" ")
    End Sub


    ' 显示参数  Wifi
    Sub newListViewCommWifi()
        ' Same first three rows as newListViewComm plus nine more, twelve in all, each keyed by
        ' its caption with a blank value column.
        ListViewComm.Items.Clear()
        ListViewComm.Items.Add("IP Address", "IP Address", 0)
        ListViewComm.Items("IP Address").SubItems.Add(" ")

        ListViewComm.Items.Add("GateWay", "GateWay", 0)
        ListViewComm.Items("GateWay").SubItems.Add(" ")

        ListViewComm.Items.Add("Subnet Mask", "Subnet Mask", 0)
        ListViewComm.Items("Subnet Mask").SubItems.Add(" ")

        ListViewComm.Items.Add("DNS", "DNS", 0)
        ListViewComm.Items("DNS").SubItems.Add(" ")

        ListViewComm.Items.Add("Enable DHCP", "Enable DHCP", 0)
        ListViewComm.Items("Enable DHCP").SubItems.Add(" ")

        ListViewComm.Items.Add("Wifi SSID", "Wifi SSID", 0)
        ListViewComm.Items("Wifi SSID").SubItems.Add(" ")

        ListViewComm.Items.Add("Key Type", "Key Type", 0)
        ListViewComm.Items("Key Type").SubItems.Add(" ")

        ListViewComm.Items.Add("Key", "Key", 0)
        ListViewComm.Items("Key").SubItems.Add(" ")

        ListViewComm.Items.Add("Wifi Mode", "Wifi Mode", 0)
        ListViewComm.Items("Wifi Mode").SubItems.Add(" ")

        ListViewComm.Items.Add("Connect AP SSID", "Connect AP SSID", 0)
        ListViewComm.Items("Connect AP SSID").SubItems.Add(" ")

        ListViewComm.Items.Add("Connect AP Key", "Connect AP Key", 0)
        ListViewComm.Items("Connect AP Key").SubItems.Add(" ")

        ListViewComm.Items.Add("Data Mode", "Data Mode", 0)
        ListViewComm.Items("Data Mode").SubItems.Add(" ")
    End Sub

End Class
