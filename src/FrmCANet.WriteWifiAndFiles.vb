' Moves a device's settings between this form's list views, a .cfg text file and the device over
' the TCP link. DownLoadParaWifi reads each list-view row, packs it into a small byte payload and
' passes it to SendDownPara. SendDownPara frames the payload, sends it and blocks, while pumping
' UI messages, until RecOK is raised or three seconds pass; the first failure ends the whole
' download. btnSaveAs_Click and btnOpen_Click write and read the same INI-style layout through the
' list views and gCANSet, so a loaded file can then be downloaded. TimerStatus_Tick sends a
' periodic upload request while connected, and Button2_Click sends a fixed series of test frames
' and shows the reply.
Imports System.Text
Imports System.Net.Sockets
Imports System.Threading

Partial Public Class FrmCANet
    Inherits System.Windows.Forms.Form

#Region "变量定义"

#End Region

#Region "数据处理"


#Region "下载设备的配置参数到设备"
    ''' <summary>
    ''' 下载设备的所有配置参数到设备  ok
    ''' </summary>
    Public Function DownLoadParaWifi() As Boolean
        ' mBuf is reused for every frame; each step overwrites only the bytes it sends, so
        ' leftover bytes past the sent length do no harm.
        Dim mBuf(200) As Byte
        ' i doubles as the filter index passed to SendDownPara's Byte argument p4.
        Dim i As Byte
        Dim strTemp(100) As String
        Dim tempLong As UInt32
        ' pstart is the offset of each 4-byte address block (0, 4, 8, 12), so the first payload is
        ' four addresses followed by the mode byte at 16.
        Dim pstart As Integer = 0

        '---------------------设备参数-------
        strTemp = ListViewComm.Items(0).SubItems(1).Text.Split(".")    '本地ip
        For i = 0 To 3
            mBuf(i) = Val(strTemp(i))
        Next
        strTemp = ListViewComm.Items(1).SubItems(1).Text.Split(".")    '子网掩码
        pstart = 4
        For i = 0 To 3
            mBuf(i + pstart) = Val(strTemp(i))
        Next
        strTemp = ListViewComm.Items(2).SubItems(1).Text.Split(".")    '网关地址
        pstart = 8
        For i = 0 To 3
            mBuf(i + pstart) = Val(strTemp(i))
        Next

        strTemp = ListViewComm.Items(3).SubItems(1).Text.Split(".")    'win服务的ip
        pstart = 12
        For i = 0 To 3
            mBuf(i + pstart) = Val(strTemp(i))
        Next

        ' Byte 16 completes the 17-byte payload sent next as command 12, parameter 1.
        mBuf(16) = Val(ListViewComm.Items(4).SubItems(1).Text) '工作方式


        ' A False result means SendDownPara has already timed out and dropped the connection, so
        ' the method stops at the first unacknowledged frame and later frames are never sent.
        If SendDownPara(12, 1, 0, 0, mBuf, 17) = False Then Return False
        ' Every acknowledged frame is followed by a 100 ms pause before the next one is built.
        Thread.Sleep(100)

        'ssid
        For i = 0 To 19
            ' Zeroing 20 bytes pads short text with zeros; text of 20 or more characters leaves no
            ' zero in the sent bytes, and characters past 20 are written into mBuf but never sent.
            mBuf(i) = &H0
        Next
        For i = 0 To ListViewComm.Items(5).SubItems(1).Text.Length - 1
            ' Mid is 1-based, hence i + 1; Asc gives each character's code, so "ab" becomes 61 62
            ' 00 ... 00.
            mBuf(i) = Asc(Mid(ListViewComm.Items(5).SubItems(1).Text, i + 1, 1))
        Next

        If SendDownPara(12, 2, 0, 0, mBuf, 20) = False Then Return False
        Thread.Sleep(100)

        '加密方式 '长度无用
        mBuf(0) = Val(ListViewComm.Items(6).SubItems(1).Text)
        ' Only byte 0 carries the row 6 value; the three zero bytes fill out the fixed 4-byte
        ' payload.
        mBuf(1) = &H0
        mBuf(2) = &H0
        mBuf(3) = &H0
        If SendDownPara(12, 3, 0, 0, mBuf, 4) = False Then Return False
        Thread.Sleep(100)

        'password
        For i = 0 To 19
            mBuf(i) = &H0
        Next
        For i = 0 To ListViewComm.Items(7).SubItems(1).Text.Length - 1
            mBuf(i) = Asc(Mid(ListViewComm.Items(7).SubItems(1).Text, i + 1, 1))
        Next

        ' Rows 5, 7, 9 and 10 all use this zero-padded 20-byte text layout, as parameters 2, 4, 6
        ' and 7.
        If SendDownPara(12, 4, 0, 0, mBuf, 20) = False Then Return False
        Thread.Sleep(100)

        '信道 '长度无用
        mBuf(0) = Val(ListViewComm.Items(8).SubItems(1).Text)
        ' Rows 6, 8 and 11 each go as a single byte, so only values 0–255 fit.
        mBuf(1) = &H0
        mBuf(2) = &H0
        mBuf(3) = &H0
        If SendDownPara(12, 5, 0, 0, mBuf, 4) = False Then Return False
        Thread.Sleep(100)

        '连接名前缀
        For i = 0 To 19
            mBuf(i) = &H0
        Next
        For i = 0 To ListViewComm.Items(9).SubItems(1).Text.Length - 1
            mBuf(i) = Asc(Mid(ListViewComm.Items(9).SubItems(1).Text, i + 1, 1))
        Next
        If SendDownPara(12, 6, 0, 0, mBuf, 20) = False Then Return False
        Thread.Sleep(100)

        '目标ip
        For i = 0 To 19
            mBuf(i) = &H0
        Next
        For i = 0 To ListViewComm.Items(10).SubItems(1).Text.Length - 1
            mBuf(i) = Asc(Mid(ListViewComm.Items(10).SubItems(1).Text, i + 1, 1))
        Next
        If SendDownPara(12, 7, 0, 0, mBuf, 20) = False Then Return False
        Thread.Sleep(100)

        '目标端口 '长度无用
        mBuf(0) = Val(ListViewComm.Items(11).SubItems(1).Text)
        ' Row 11 goes as parameter 8, the last command-12 frame.
        mBuf(1) = &H0
        mBuf(2) = &H0
        mBuf(3) = &H0
        If SendDownPara(12, 8, 0, 0, mBuf, 4) = False Then Return False
        Thread.Sleep(100)

        '---------------------can通道-------
        For i = 0 To 19
            ' Command-2 frames carry CAN channel settings: p2 selects the channel (1 for
            ' ListViewCan1, 2 for ListViewCan2), and p4 is 0 except for filter entries.
            mBuf(i) = &H0
        Next
        '波特率
        tempLong = Val(ListViewCan1.Items(0).SubItems(1).Text)
        ' Row 0, the Tcp Port, is sent little-endian in two bytes: 1000 gives E8 03 00 00.
        mBuf(0) = tempLong Mod 256
        ' Integer division then Mod 256 picks the second byte; bytes 2 and 3 stay zero, so 70000
        ' (0x11170) would send 70 11 00 00 and lose its high bits.
        mBuf(1) = (tempLong \ 256 Mod 256)
        mBuf(2) = 0
        mBuf(3) = 0
        ' Para codes do not follow the row order here: the port (row 0) uses para 2 and the baud
        ' (row 1) para 1.
        If SendDownPara(2, 2, 1, 0, mBuf, 4) = False Then Return False
        Thread.Sleep(100)
        'canid1
        tempLong = Val(ListViewCan1.Items(1).SubItems(1).Text)
        ' The baud is sent as four bytes, little-endian. For example, 0x12345678 gives 78 56 34 12.
        mBuf(0) = tempLong Mod 256
        mBuf(1) = (tempLong \ 256 Mod 256)
        mBuf(2) = (tempLong \ 65536 Mod 256)
        mBuf(3) = (tempLong \ 16777216 Mod 256)
        If SendDownPara(2, 1, 1, 0, mBuf, 4) = False Then Return False
        Thread.Sleep(100)
        'canid2
        tempLong = Val(ListViewCan1.Items(2).SubItems(1).Text)
        ' Rows 2, 3 and 4 keep only their low byte: 300 sends 2C 00 00 00, since 300 Mod 256 = 44.
        mBuf(0) = tempLong Mod 256
        mBuf(1) = 0
        mBuf(2) = 0
        mBuf(3) = 0
        ' Rows 2–4 map to parameters 3–5 in order.
        If SendDownPara(2, 3, 1, 0, mBuf, 4) = False Then Return False
        Thread.Sleep(100)
        'canid3
        tempLong = Val(ListViewCan1.Items(3).SubItems(1).Text)
        mBuf(0) = tempLong Mod 256
        mBuf(1) = 0
        mBuf(2) = 0
        mBuf(3) = 0
        If SendDownPara(2, 4, 1, 0, mBuf, 4) = False Then Return False
        Thread.Sleep(100)
        'canid4
        tempLong = Val(ListViewCan1.Items(4).SubItems(1).Text)
        mBuf(0) = tempLong Mod 256
        mBuf(1) = 0
        mBuf(2) = 0
        mBuf(3) = 0
        If SendDownPara(2, 5, 1, 0, mBuf, 4) = False Then Return False
        Thread.Sleep(100)
        'ip
        strTemp = ListViewCan1.Items(5).SubItems(1).Text.Split(".")    '本地ip
        For i = 0 To 3
            ' Row 5 is parsed like the addresses above and also needs four parts.
            mBuf(i) = Val(strTemp(i))
        Next
        If SendDownPara(2, 6, 1, 0, mBuf, 4) = False Then Return False
        Thread.Sleep(100)
        'PORT
        tempLong = Val(ListViewCan1.Items(6).SubItems(1).Text)
        ' Row 6 is sent as two little-endian bytes: 4001 (0x0FA1) gives A1 0F 00 00.
        mBuf(0) = tempLong Mod 256
        mBuf(1) = (tempLong \ 256 Mod 256)
        mBuf(2) = 0
        mBuf(3) = 0
        If SendDownPara(2, 7, 1, 0, mBuf, 4) = False Then Return False
        Thread.Sleep(100)
        '滤波


        If Gloable.gVER = "302" Then
        Else
            ' Filters are skipped when gVER is "302"; otherwise each of the CanFilterNum filters
            ' sends its 8 stored bytes as parameter 8, with its index in p4, in index order.
            If gCANSet(0).CanFilterNum > 0 Then
                For i = 0 To gCANSet(0).CanFilterNum - 1
                    Dim ftemp As Byte
                    For ftemp = 0 To 7
                        ' The filter bytes come from gCANSet rather than the list view, so they
                        ' hold whatever btnOpen_Click or other code last stored there.
                        mBuf(ftemp) = gCANSet(0).CanFilter(i).mBuf(ftemp)
                    Next
                    If SendDownPara(2, 8, 1, i, mBuf, 8) = False Then Return False
                    Thread.Sleep(100)
                Next
            End If
        End If


        '---------------------can通道-------
        '波特率
        tempLong = Val(ListViewCan2.Items(0).SubItems(1).Text)
        ' Channel 2 repeats the channel 1 sequence with p2 = 2 and the same byte layout for each
        ' row.
        mBuf(0) = tempLong Mod 256
        mBuf(1) = (tempLong \ 256 Mod 256)
        mBuf(2) = 0
        mBuf(3) = 0
        If SendDownPara(2, 2, 2, 0, mBuf, 4) = False Then Return False
        Thread.Sleep(100)
        'canid1
        tempLong = Val(ListViewCan2.Items(1).SubItems(1).Text)
        mBuf(0) = tempLong Mod 256
        mBuf(1) = (tempLong \ 256 Mod 256)
        mBuf(2) = (tempLong \ 65536 Mod 256)
        mBuf(3) = (tempLong \ 16777216 Mod 256)
        If SendDownPara(2, 1, 2, 0, mBuf, 4) = False Then Return False
        Thread.Sleep(100)
        'canid2
        tempLong = Val(ListViewCan2.Items(2).SubItems(1).Text)
        mBuf(0) = tempLong Mod 256
        mBuf(1) = 0
        mBuf(2) = 0
        mBuf(3) = 0
        If SendDownPara(2, 3, 2, 0, mBuf, 4) = False Then Return False
        Thread.Sleep(100)
        'canid3
        tempLong = Val(ListViewCan2.Items(3).SubItems(1).Text)
        mBuf(0) = tempLong Mod 256
        mBuf(1) = 0
        mBuf(2) = 0
        mBuf(3) = 0
        If SendDownPara(2, 4, 2, 0, mBuf, 4) = False Then Return False
        Thread.Sleep(100)
        'canid4
        tempLong = Val(ListViewCan2.Items(4).SubItems(1).Text)
        mBuf(0) = tempLong Mod 256
        mBuf(1) = 0
        mBuf(2) = 0
        mBuf(3) = 0
        If SendDownPara(2, 5, 2, 0, mBuf, 4) = False Then Return False
        Thread.Sleep(100)
        'ip
        strTemp = ListViewCan2.Items(5).SubItems(1).Text.Split(".")    '本地ip
        For i = 0 To 3
            mBuf(i) = Val(strTemp(i))
        Next
        If SendDownPara(2, 6, 2, 0, mBuf, 4) = False Then Return False
        Thread.Sleep(100)
        'PORT
        tempLong = Val(ListViewCan2.Items(6).SubItems(1).Text)
        mBuf(0) = tempLong Mod 256
        mBuf(1) = (tempLong \ 256 Mod 256)
        mBuf(2) = 0
        mBuf(3) = 0

        If SendDownPara(2, 7, 2, 0, mBuf, 4) = False Then Return False
        Thread.Sleep(100)
        '滤波

        If Gloable.gVER = "302" Then
        Else
            ' Channel 2 filters come from gCANSet(1), the entry paired with ListViewCan2.
            If gCANSet(1).CanFilterNum > 0 Then
                For i = 0 To gCANSet(1).CanFilterNum - 1
                    Dim ftemp As Byte
                    For ftemp = 0 To 7
                        mBuf(ftemp) = gCANSet(1).CanFilter(i).mBuf(ftemp)
                    Next
                    If SendDownPara(2, 8, 2, i, mBuf, 8) = False Then Return False
                    Thread.Sleep(100)
                Next
            End If
        End If

        '使设置参数生效
        mBuf(0) = 0
        ' This command-14 frame is reached only after every earlier frame was acknowledged, so a
        ' failed download never sends it.
        mBuf(1) = 0
        mBuf(2) = 0
        mBuf(3) = 0
        If SendDownPara(14, 1, 0, 0, mBuf, 4) = False Then Return False

        ' True means every frame, the final one included, was acknowledged in time.
        Return True

    End Function

    ''' <summary>
    ''' 发送下载参数命令 的处理函数
    ''' </summary>
    Public Function SendDownPara(ByVal com As Byte, ByVal para As Byte, ByVal p2 As Byte, ByVal p4 As Byte, ByVal p3() As Byte, ByVal len As Byte) As Boolean
        ' mData has 101 bytes, so len must not exceed 92 to fit after the 9-byte header, and p3
        ' must hold at least len bytes.
        Dim mData(100) As Byte
        Dim recCount As Byte
        Dim myDate As Date
        Dim myTime1 As TimeSpan
        ' Header bytes 0–4 are the same for every frame; bytes 5–8 carry com, para, p2 and p4 in
        ' that order, so SendDownPara(12, 1, 0, 0, buf, 17) sends 26 bytes starting 10 00 00 08 00
        ' 0C 01 00 00.
        mData(0) = &H10
        mData(1) = &H0
        mData(2) = &H0
        mData(3) = &H8
        mData(4) = &H0
        mData(5) = com
        mData(6) = para
        mData(7) = p2
        mData(8) = p4

        ' The payload follows the header, which is why SendData is given len + 9 bytes.
        For recCount = 0 To (len - 1)
            mData(9 + recCount) = p3(0 + recCount)
        Next

        ' RecOK is cleared before sending so that only a flag raised after this send ends the
        ' wait.
        RecOK = False
        SendData(mData, 0, len + 9)
        myDate = Now
        Do While True
            System.Threading.Thread.Sleep(10)
            ' DoEvents processes queued form messages during the wait, so other handlers on this
            ' form can run while the call blocks.
            Application.DoEvents()
            myTime1 = Now - myDate
            If RecOK = True Then Return True
            ' After 3000 ms without RecOK, the TCP client is closed, isConnect is cleared and
            ' btnConnect is re-enabled, so the user must reconnect before sending again; the
            ' caller receives False.
            If myTime1.TotalMilliseconds > 3000 Then
                mTcp.Client.Close()
                isConnect = False
                btnConnect.Enabled = True
                MsgBox("down Device Param Fault!")
                Return False
            End If
        Loop
    End Function
#End Region

#End Region

#Region "计时器函数"
    Private Sub TimerStatus_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerStatus.Tick
        ' ConnetIntervalTimer counts ticks so the work below runs only on every tenth tick; ticks
        ' 1–9 return early.
        ConnetIntervalTimer += 1
        If ConnetIntervalTimer < 10 Then Exit Sub
        ConnetIntervalTimer = 0

        If isConnect Then
            ' While connected, command 13 parameter 1 is requested through SendUploadPara; its
            ' result is ignored.
            If SendUploadPara(13, 1, 0, 0) Then
            End If
        End If
    End Sub
#End Region

#Region "另存为"
    ' 另存为配置文件
    Private Sub btnSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveAs.Click
        Dim str As String
        Dim i As Integer
        str = ""
        ' The text is INI-style, and each line's name is the row caption in column 0, which
        ' btnOpen_Click later uses as the lookup key.
        str = "[Setting]" & vbCrLf

        ' CANNet saves rows 0–2 and CANWifi rows 0–11 of ListViewComm; any other gDeviceType stops
        ' before a dialog opens.
        If Gloable.gDeviceType = "CANNet" Then
            For i = 0 To 2
                str = str & ListViewComm.Items(i).SubItems(0).Text & "=" & ListViewComm.Items(i).SubItems(1).Text & vbCrLf
            Next
        ElseIf Gloable.gDeviceType = "CANWifi" Then
            For i = 0 To 11
                str = str & ListViewComm.Items(i).SubItems(0).Text & "=" & ListViewComm.Items(i).SubItems(1).Text & vbCrLf
            Next
        Else
            MsgBox("Device type fault!")
            Exit Sub
        End If

        str = str & "[CAN1]" & vbCrLf
        ' When gVER is "501", 13 rows are saved per CAN list; for other versions, 7. btnOpen_Click
        ' reads back the same counts.
        If Gloable.gVER = "501" Then
            For i = 0 To 12
                str = str & ListViewCan1.Items(i).SubItems(0).Text & "=" & ListViewCan1.Items(i).SubItems(1).Text & vbCrLf
            Next
        Else
            For i = 0 To 6
                str = str & ListViewCan1.Items(i).SubItems(0).Text & "=" & ListViewCan1.Items(i).SubItems(1).Text & vbCrLf
            Next
        End If

        If Gloable.gVER = "302" Then
        Else
            ' Each filter becomes a line F<index>= holding its 8 bytes as decimal numbers, each
            ' followed by a comma, e.g. F0=1,2,3,4,5,6,7,8, with a trailing comma.
            If gCANSet(0).CanFilterNum > 0 Then
                For i = 0 To gCANSet(0).CanFilterNum - 1
                    Dim tempStr As String
                    Dim ftempl As Integer
                    tempStr = ""
                    For ftempl = 0 To 7
                        tempStr = tempStr & gCANSet(0).CanFilter(i).mBuf(ftempl).ToString & ","
                    Next
                    str = str & "F" & i.ToString & "=" & tempStr & vbCrLf
                Next
            End If
        End If

        '保存CAN2配置

        str = str & "[CAN2]" & vbCrLf
        If Gloable.gVER = "501" Then
            For i = 0 To 12
                str = str & ListViewCan2.Items(i).SubItems(0).Text & "=" & ListViewCan2.Items(i).SubItems(1).Text & vbCrLf
            Next
        Else
            For i = 0 To 6
                str = str & ListViewCan2.Items(i).SubItems(0).Text & "=" & ListViewCan2.Items(i).SubItems(1).Text & vbCrLf
            Next
        End If

        If Gloable.gVER = "302" Then
        Else
            If gCANSet(1).CanFilterNum > 0 Then
                For i = 0 To gCANSet(1).CanFilterNum - 1
                    Dim tempStr As String
                    Dim ftempl As Integer
                    tempStr = ""
                    For ftempl = 0 To 7
                        tempStr = tempStr & gCANSet(1).CanFilter(i).mBuf(ftempl).ToString & ","
                    Next
                    str = str & "F" & i.ToString & "=" & tempStr & vbCrLf
                Next
            End If
        End If


        SaveFileDialog1.InitialDirectory = Application.StartupPath
        SaveFileDialog1.Filter = "All files (*.cfg)|*.cfg"
        SaveFileDialog1.FilterIndex = 2
        SaveFileDialog1.RestoreDirectory = True
        SaveFileDialog1.FileName = ""
        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
            ' The chosen file is overwritten (append is False) and encoded as GB2312.
            Dim srr As New IO.StreamWriter(SaveFileDialog1.FileName, False, System.Text.Encoding.GetEncoding("gb2312"))
            srr.Write(str)
            srr.Close()
            MsgBox("Save As Success!")
        End If
    End Sub
#End Region

#Region "打开的配置文件"
    '打开的配置文件
    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        Dim filename As String
        Dim i As Integer
        Dim ip As String

        OpenFileDialog1.InitialDirectory = Application.StartupPath
        OpenFileDialog1.Filter = "All files (*.cfg)|*.cfg"
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.RestoreDirectory = True
        OpenFileDialog1.FileName = ""
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            filename = OpenFileDialog1.FileName
            ' The IP Address value in [Setting] becomes the text of tree node key "1".
            ip = Gloable.ReadINI(filename, "Setting", "IP Address")
            ' The tree is cleared and rebuilt, with root key "1" and the child nodes mTVDevice1–3,
            ' before the device type is checked.
            TreeViewDevices.Nodes.Clear()
            TreeViewDevices.Nodes.Add("1", ip, 1, 1)
            TreeViewDevices.Nodes("1").Nodes.Add(mTVDevice1)
            TreeViewDevices.Nodes("1").Nodes.Add(mTVDevice2)
            TreeViewDevices.Nodes("1").Nodes.Add(mTVDevice3)
            TreeViewDevices.Nodes("1").ExpandAll()

            If Gloable.gDeviceType = "CANNet" Then
                ' The list is rebuilt first because each read uses the row caption in column 0 as
                ' its key; the loop expects the rebuilt list to have the row count that
                ' btnSaveAs_Click saved.
                newListViewComm()
                '读取comm
                For i = 0 To 2
                    ListViewComm.Items(i).SubItems(1).Text = Gloable.ReadINI(filename, "Setting", ListViewComm.Items(i).SubItems(0).Text)
                Next
            ElseIf Gloable.gDeviceType = "CANWifi" Then
                newListViewCommWifi()
                For i = 0 To 11
                    ListViewComm.Items(i).SubItems(1).Text = Gloable.ReadINI(filename, "Setting", ListViewComm.Items(i).SubItems(0).Text)
                Next
            Else
                MsgBox("Device type fault!")
                Exit Sub
            End If

            '读取CAN配置
            newListViewCan1()
            ' The row counts mirror btnSaveAs_Click: 13 rows for gVER "501", 7 otherwise.
            If Gloable.gVER = "501" Then
                For i = 0 To 12
                    ListViewCan1.Items(i).SubItems(1).Text = Gloable.ReadINI(filename, "CAN1", ListViewCan1.Items(i).SubItems(0).Text)
                Next
            Else
                For i = 0 To 6
                    ListViewCan1.Items(i).SubItems(1).Text = Gloable.ReadINI(filename, "CAN1", ListViewCan1.Items(i).SubItems(0).Text)
                Next
            End If

            If Gloable.gVER = "302" Then
            Else
                ' The filter count comes from row 3's loaded value, not from counting F lines, so
                ' F lines beyond that count are ignored.
                gCANSet(0).CanFilterNum = Val(ListViewCan1.Items(3).SubItems(1).Text)
                If gCANSet(0).CanFilterNum > 0 Then
                    For i = 0 To gCANSet(0).CanFilterNum - 1
                        Dim tempStr As String
                        Dim tempStrList() As String
                        Dim ftempl As Integer
                        tempStr = Gloable.ReadINI(filename, "CAN1", "F" & i.ToString)
                        ' A saved line ends in a comma, so Split gives nine parts and only the
                        ' first eight are used; a line with fewer than eight parts raises an
                        ' exception.
                        tempStrList = tempStr.Split(",")
                        For ftempl = 0 To 7
                            gCANSet(0).CanFilter(i).mBuf(ftempl) = Val(tempStrList(ftempl))
                        Next
                    Next
                End If
            End If


            newListViewCan2()
            If Gloable.gVER = "501" Then
                For i = 0 To 12
                    ListViewCan2.Items(i).SubItems(1).Text = Gloable.ReadINI(filename, "CAN2", ListViewCan2.Items(i).SubItems(0).Text)
                Next
            Else
                For i = 0 To 6
                    ListViewCan2.Items(i).SubItems(1).Text = Gloable.ReadINI(filename, "CAN2", ListViewCan2.Items(i).SubItems(0).Text)
                Next
            End If

            If Gloable.gVER = "302" Then
            Else
                ' CAN2 takes its filter count the same way, from row 3 of ListViewCan2.
                gCANSet(1).CanFilterNum = Val(ListViewCan2.Items(3).SubItems(1).Text)
                If gCANSet(1).CanFilterNum > 0 Then
                    For i = 0 To gCANSet(1).CanFilterNum - 1
                        Dim tempStr As String
                        Dim tempStrList() As String
                        Dim ftempl As Integer
                        tempStr = Gloable.ReadINI(filename, "CAN2", "F" & i.ToString)
                        tempStrList = tempStr.Split(",")
                        For ftempl = 0 To 7
                            gCANSet(1).CanFilter(i).mBuf(ftempl) = Val(tempStrList(ftempl))
                        Next
                    Next
                End If
            End If


            ' isHaveData is set only after both CAN sections load; the unknown-device-type exit
            ' leaves it unchanged.
            isHaveData = True
            MsgBox("Read CFG ok")
        End If
    End Sub
#End Region

    '测试用
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        '测试新协议
        '代码70-下载模式-读取远程设备参数（enable）
        'data 0-7: 0x01 序号 0x40 0x00 0x60 0x00  下载模式
        Dim mBuf(340) As Byte
        ' Each test frame starts with AA followed by the byte count of the records after it, so
        ' the frame length is count + 2: 30 + 2 = 32 here.
        mBuf(0) = &HAA
        mBuf(1) = 30  '6*5=30

        For i As Short = 0 To 4 Step 1
            ' Five 6-byte records sit at offsets 2, 8, 14, 20 and 26. Their first byte is 1 in
            ' this frame and 2, 3 and 4 in the next three frames. Their second byte is the record
            ' number, 1–5.
            mBuf(2 + 6 * i) = &H1
            mBuf(3 + 6 * i) = i + 1
            mBuf(4 + 6 * i) = &H40
            mBuf(5 + 6 * i) = &H0
            mBuf(6 + 6 * i) = &H0
            mBuf(7 + 6 * i) = &H0
        Next

        ' RecCanopen and recCOStr are reset before every send, so only the state following the
        ' last frame is awaited below.
        RecCanopen = False
        recCOStr = ""
        ' The four 32-byte frames go out back to back, with no wait for a reply in between.
        SendData(mBuf, 0, 32)

        mBuf(0) = &HAA
        mBuf(1) = 30  '6*5=30

        For i As Short = 0 To 4 Step 1
            mBuf(2 + 6 * i) = &H2
            mBuf(3 + 6 * i) = i + 1
            mBuf(4 + 6 * i) = &H0
            mBuf(5 + 6 * i) = &H0
            mBuf(6 + 6 * i) = &H0
            mBuf(7 + 6 * i) = &H0
        Next

        RecCanopen = False
        recCOStr = ""
        SendData(mBuf, 0, 32)
        '----
        mBuf(0) = &HAA
        mBuf(1) = 30  '6*5=30

        For i As Short = 0 To 4 Step 1
            mBuf(2 + 6 * i) = &H3
            mBuf(3 + 6 * i) = i + 1
            mBuf(4 + 6 * i) = &H0
            mBuf(5 + 6 * i) = &H0
            mBuf(6 + 6 * i) = &H0
            mBuf(7 + 6 * i) = &H0
        Next

        RecCanopen = False
        recCOStr = ""
        SendData(mBuf, 0, 32)

        '----
        mBuf(0) = &HAA
        mBuf(1) = 30  '6*5=30

        For i As Short = 0 To 4 Step 1
            mBuf(2 + 6 * i) = &H4
            mBuf(3 + 6 * i) = i + 1
            mBuf(4 + 6 * i) = &H0
            mBuf(5 + 6 * i) = &H0
            mBuf(6 + 6 * i) = &H0
            mBuf(7 + 6 * i) = &H0
        Next

        RecCanopen = False
        recCOStr = ""
        SendData(mBuf, 0, 32)


        '7a07为0x4000处写 can波特率 1M, can发送超时1
        mBuf(0) = &HAA
        ' The fifth frame holds three 12-byte records (36 bytes, 38 with the two leading bytes),
        ' and the loop counter i (0–2) is stored at two positions in each record.
        mBuf(1) = 36
        For i As Short = 0 To 2 Step 1
            mBuf(2 + 12 * i) = &H5
            mBuf(3 + 12 * i) = i + 1
            mBuf(4 + 12 * i) = &H40
            mBuf(5 + 12 * i) = &H60
            mBuf(6 + 12 * i) = i
            mBuf(7 + 12 * i) = &H2
            mBuf(8 + 12 * i) = &H0
            mBuf(9 + 12 * i) = &H0
            mBuf(10 + 12 * i) = &H0
            mBuf(11 + 12 * i) = i
            mBuf(12 + 12 * i) = &H1
            mBuf(13 + 12 * i) = &H0
        Next
        RecCanopen = False
        recCOStr = ""
        SendData(mBuf, 0, 38)

        Dim myDate As Date
        Dim myTime1 As TimeSpan

        myDate = Now
        ' The loop polls every 9 ms for up to 4000 ms. If RecCanopen is set, recCOStr is shown in
        ' labTest; otherwise a message reports that no reply came.
        Do While True
            '----
            System.Threading.Thread.Sleep(9)
            Application.DoEvents()
            myTime1 = Now - myDate
            If RecCanopen = True Then
                Me.labTest.Text = recCOStr
                Exit Do
            End If
            If myTime1.TotalMilliseconds > 4000 Then
                MsgBox("tcp send no recevie!")
                Exit Do
            End If
        Loop

    End Sub
End Class
