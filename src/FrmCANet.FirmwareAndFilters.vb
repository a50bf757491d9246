' Drives a CAN-over-Ethernet device from the form: each action builds a byte frame, clears a reply
' flag (RecCanopen, appRecOK or RecOK), sends the frame with SendData and then polls that flag in
' a sleep-and-DoEvents loop for up to 4000 ms, reading the reply from readBuffer. A firmware
' download reads a .bin file and runs three phases in a fixed order: start command, numbered
' address/length data chunks, and an end command carrying the final address. The device variant is
' chosen by deviceType. Per-channel CAN filter rules live twice, as text rows in lvFilter_V3 and
' as packed 8-byte buffers in gCANSet(ch).CanFilter, and refresh_Filter and refresh_Filter_View
' convert between the two.
Imports System.Net.Sockets



Partial Public Class FrmCANet
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Per-channel settings; the filter routines below use CanFilterNum as the count of valid
    ''' entries at the front of CanFilter.
    ''' </summary>
    Private Structure CanSet
        Dim TcpPort As UInt32
        Dim CanBaud As UInt32
        Dim CanMode As Byte
        Dim CanFilterNum As Byte
        ''' <summary>
        ''' refresh_Filter writes CanFilter(i).mBuf(0..7) for every i below CanFilterNum, so the
        ''' array and each mBuf must already be allocated that large.
        ''' </summary>
        Dim CanFilter() As Filter
        Dim TcpMode As Byte              'Tcp client or tcp server--only for ethercancase,tcp server mode must fix port 0x892d  0x81 server 0x00 client
        Dim RemoteIp As String
        Dim remotePort As UInt16
    End Structure
    ''' <summary>
    ''' mBuf packs one rule: start ID little-endian in bytes 0-3 and end ID in bytes 4-7, with bit
    ''' &amp;H40 of bytes 3 and 7 set for an extended-ID rule.
    ''' </summary>
    Public Structure Filter
        Dim StartID As UInt32
        Dim EndID As UInt32
        Dim mBuf() As Byte
    End Structure

    ''' <summary>
    ''' Sends a frame with header &amp;HAA, count byte 30 and six 6-byte records from index 2 (type
    ''' &amp;H2, record number 1 to 6, four zero bytes), then shows recCOStr in labTest or a timeout
    ''' message.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim mBuf(340) As Byte
        Dim i As Int16

        mBuf(0) = &HAA
        mBuf(1) = 30

        For i = 0 To 5
            mBuf(2 + 6 * i) = &H2
            mBuf(3 + 6 * i) = CByte(i + 1)
            mBuf(4 + 6 * i) = &H0
            mBuf(5 + 6 * i) = &H0
            mBuf(6 + 6 * i) = &H0
            mBuf(7 + 6 * i) = &H0
        Next
        ' Cleared before sending so that a reply left over from an earlier request is not taken as
        ' the answer to this one.
        RecCanopen = False
        recCOStr = ""
        SendData(mBuf, 0, 32)
        Dim ts As New TimeSpan
        Dim dtstart As Date
        dtstart = System.DateTime.Now
        While True
            ' The 9 ms sleep stops the loop from spinning, and DoEvents keeps the form responsive
            ' while it waits.
            System.Threading.Thread.Sleep(9)
            System.Windows.Forms.Application.DoEvents()
            ts = System.DateTime.Now - dtstart
            If RecCanopen Then
                labTest.Text = recCOStr
                Exit While

            ElseIf ts.TotalMilliseconds > 4000 Then
                MsgBox("tcp send no recevie!")
                Exit While
            End If
        End While
    End Sub

    ''' <summary>
    ''' Same as Button3_Click except each record's type byte is &amp;H3.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim mBuf(340) As Byte
        Dim i As Int16

        mBuf(0) = &HAA
        mBuf(1) = 30

        For i = 0 To 5
            mBuf(2 + 6 * i) = &H3
            mBuf(3 + 6 * i) = CByte(i + 1)
            mBuf(4 + 6 * i) = &H0
            mBuf(5 + 6 * i) = &H0
            mBuf(6 + 6 * i) = &H0
            mBuf(7 + 6 * i) = &H0
        Next
        RecCanopen = False
        recCOStr = ""
        SendData(mBuf, 0, 32)
        Dim ts As New TimeSpan
        Dim dtstart As Date
        dtstart = System.DateTime.Now
        While True
            System.Threading.Thread.Sleep(9)
            System.Windows.Forms.Application.DoEvents()
            ts = System.DateTime.Now - dtstart
            If RecCanopen Then
                labTest.Text = recCOStr
                Exit While

            ElseIf ts.TotalMilliseconds > 4000 Then
                MsgBox("tcp send no recevie!")
                Exit While
            End If
        End While
    End Sub

    ''' <summary>
    ''' Same as Button3_Click except each record's type byte is &amp;H4.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim mBuf(340) As Byte
        Dim i As Int16

        mBuf(0) = &HAA
        mBuf(1) = 30

        For i = 0 To 5
            mBuf(2 + 6 * i) = &H4
            mBuf(3 + 6 * i) = CByte(i + 1)
            mBuf(4 + 6 * i) = &H0
            mBuf(5 + 6 * i) = &H0
            mBuf(6 + 6 * i) = &H0
            mBuf(7 + 6 * i) = &H0
        Next
        RecCanopen = False
        recCOStr = ""
        SendData(mBuf, 0, 32)
        Dim ts As New TimeSpan
        Dim dtstart As Date
        dtstart = System.DateTime.Now
        While True
            System.Threading.Thread.Sleep(9)
            System.Windows.Forms.Application.DoEvents()
            ts = System.DateTime.Now - dtstart
            If RecCanopen Then
                labTest.Text = recCOStr
                Exit While

            ElseIf ts.TotalMilliseconds > 4000 Then
                MsgBox("tcp send no recevie!")
                Exit While
            End If
        End While

    End Sub

    ''' <summary>
    ''' Sends three 12-byte records after the &amp;HAA header, so the count byte is 36 (3 x 12) and
    ''' 38 bytes go out, the 2 header bytes plus 36.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim mBuf(340) As Byte
        Dim i As Int16

        mBuf(0) = &HAA
        mBuf(1) = 36

        For i = 0 To 2
            mBuf(2 + 12 * i) = &H5
            mBuf(3 + 12 * i) = CByte(i + 1)
            mBuf(4 + 12 * i) = &H40
            mBuf(5 + 12 * i) = &H60
            ' Bytes 6 and 11 of each record carry the zero-based loop index, while byte 3 carries
            ' the one-based record number.
            mBuf(6 + 12 * i) = CByte(i)
            mBuf(7 + 12 * i) = &H2
            mBuf(8 + 12 * i) = &H0
            mBuf(9 + 12 * i) = &H0
            mBuf(10 + 12 * i) = &H0
            mBuf(11 + 12 * i) = CByte(i)
            mBuf(12 + 12 * i) = &H1
            mBuf(13 + 12 * i) = &H0
        Next
        RecCanopen = False
        recCOStr = ""
        SendData(mBuf, 0, 38)
        Dim ts As New TimeSpan
        Dim dtstart As Date
        dtstart = System.DateTime.Now
        While True
            System.Threading.Thread.Sleep(9)
            System.Windows.Forms.Application.DoEvents()
            ts = System.DateTime.Now - dtstart
            If RecCanopen Then
                labTest.Text = recCOStr
                Exit While

            ElseIf ts.TotalMilliseconds > 4000 Then
                MsgBox("tcp send no recevie!")
                Exit While
            End If
        End While


    End Sub
    ''' <summary>
    ''' Downloads a firmware image in 128-byte chunks with a 16-bit address, confirming only the
    ''' start and the end command; returns False on cancel, read error, wrong reply or timeout.
    ''' </summary>
    Function downApp() As Boolean
        ' The buffer holds 1048577 bytes; a larger file makes Read throw, and the Catch turns that
        ' into a False result.
        Dim mBuf(1048576) As Byte
        Dim rLens, tLens As Int32
        Dim i As Int32
        Dim p As Int32
        Dim dataBuf(300) As Byte

        OpenFileDialog1.InitialDirectory = Application.StartupPath
        OpenFileDialog1.Filter = "All files (*.bin)|*.bin"
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.RestoreDirectory = True
        OpenFileDialog1.FileName = ""

        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim myStream As System.IO.FileStream

            Dim FileName As String  '所选择文件所在的目录
            FileName = OpenFileDialog1.FileName
            myStream = System.IO.File.OpenRead(FileName)
            Try
                tLens = CType(myStream.Length, Int32)  '文件的长度基本上不会超出65535
                rLens = myStream.Read(mBuf, 0, tLens)
            Catch ex As Exception
                Return False
            Finally
                myStream.Close()
            End Try
        Else
            Return False
        End If

        'download app
        'open app file
        '发送下载app命令
        dataBuf(0) = &HA
        dataBuf(1) = &H1
        dataBuf(2) = &H0
        dataBuf(3) = &H0
        dataBuf(4) = &H0
        dataBuf(5) = &H0
        dataBuf(6) = &H0
        dataBuf(7) = &H0
        dataBuf(8) = &H0
        dataBuf(9) = &H0
        appRecOK = False
        SendData(dataBuf, 0, 10)
        Dim ts As New TimeSpan
        Dim dtstart As Date
        dtstart = System.DateTime.Now
        '等待接收app confirm
        While True
            System.Threading.Thread.Sleep(9)
            System.Windows.Forms.Application.DoEvents()
            ts = System.DateTime.Now - dtstart
            If appRecOK Then
                ' The reply must echo the command pair &HA &H1; any other reply aborts the
                ' download straight away without a message.
                If (readBuffer(0) = &HA) And (readBuffer(1) = &H1) Then
                    Exit While
                Else
                    Return False
                End If
            ElseIf ts.TotalMilliseconds > 4000 Then
                ' On timeout the TCP client is closed and the connect button is re-enabled so the
                ' user can reconnect.
                mTcp.Client.Close()
                isConnect = False
                btnConnect.Enabled = True
                MsgBox("down Device app Fault!")
                Return False
            End If
        End While
        'app confirm ok
        '开始下载app，每次最多接收128个字节
        Dim appAddr As UInt16
        Dim serial As Byte
        Dim maxByte As Byte

        appAddr = 0
        serial = 0
        maxByte = 128
        ' p counts whole chunks, and the loop runs i from 0 to p, but it normally leaves through
        ' serial = 1 on the chunk that holds the last byte; e.g. 300 bytes gives p = 2 and chunks
        ' of 128, 128 and 44, so appAddr ends at 300.
        p = tLens \ maxByte
        For i = 0 To p Step 1
            dataBuf(0) = &HA
            dataBuf(1) = &H2
            dataBuf(2) = CByte(appAddr Mod &H100)
            dataBuf(3) = CByte(appAddr \ &H100)
            ' A full chunk is sent only while more than 128 bytes remain after it, so a file of
            ' exactly 256 bytes ends on its second chunk (128 bytes, serial = 1) and never sends
            ' an empty third one.
            If (tLens - maxByte) > (i * maxByte) Then
                dataBuf(4) = maxByte
            Else
                dataBuf(4) = CByte(tLens - (i * maxByte))
                serial = 1
            End If
            ' appAddr is a UInt16 running total of the bytes sent; it becomes the start address of
            ' the next chunk and the address in the end command.
            appAddr = CType((appAddr + dataBuf(4)), UInt16)
            For j As Int16 = 0 To dataBuf(4) - 1
                dataBuf(5 + j) = mBuf(j + i * maxByte)
            Next

            appRecOK = False
            ' Always sends 133 bytes (header, address, length, data), so bytes after the chunk's
            ' data are whatever the buffer holds; the length byte at index 4 tells the device how
            ' many are data.
            SendData(dataBuf, 0, maxByte + 5)
            ' Data chunks get no acknowledgement here; the 100 ms pause is the only pacing between
            ' them.
            System.Threading.Thread.Sleep(100)
            System.Windows.Forms.Application.DoEvents()
            dtstart = System.DateTime.Now

            If serial = 1 Then
                Exit For
            Else
                ' This branch runs only while more than 128 bytes remain, so tLens \ maxByte is at
                ' least 1 and the division never divides by zero.
                ProgressBar1.Value = CInt((i * 100) / (tLens \ maxByte))
                labProcess.Text = ProgressBar1.Value.ToString + "%"
            End If
        Next

        ' Gives the device time to take in the last unacknowledged chunks before the end command
        ' is sent.
        System.Threading.Thread.Sleep(1000)
        System.Windows.Forms.Application.DoEvents()
        '发送结束
        dataBuf(0) = &HA
        dataBuf(1) = &H3
        ' The end command carries the total byte count (final appAddr), low byte first.
        dataBuf(2) = CByte(appAddr Mod &H100)
        dataBuf(3) = CByte(appAddr \ &H100)
        dataBuf(4) = &H0
        dataBuf(5) = &H0
        dataBuf(6) = &H0
        dataBuf(7) = &H0
        dataBuf(8) = &H0
        dataBuf(9) = &H0
        appRecOK = False
        SendData(dataBuf, 0, 10)
        dtstart = System.DateTime.Now
        '等待确认
        While True
            System.Threading.Thread.Sleep(1)
            System.Windows.Forms.Application.DoEvents()
            ts = System.DateTime.Now - dtstart
            If appRecOK Then
                If (readBuffer(0) = &HA) And (readBuffer(1) = &H3) Then
                    Exit While
                Else
                    Return False
                End If
            ElseIf ts.TotalMilliseconds > 4000 Then
                mTcp.Client.Close()
                isConnect = False
                btnConnect.Enabled = True
                MsgBox("down app Fault!")
                Return False
            End If
        End While

        ' Progress is forced to 100% only after the device has confirmed the end command.
        ProgressBar1.Value = 100
        labProcess.Text = "100%"
        Return True
    End Function
    ''' <summary>
    ''' Requests the serial number with &amp;HA &amp;H4; on a matching reply it shows the 11
    ''' characters at readBuffer(5..15) in labSn, on a wrong reply it shows a message, and on
    ''' timeout it closes the connection without a message.
    ''' </summary>
    Public Sub getSN()
        Dim dataBuf(300) As Byte


        Dim i As Byte
        dataBuf(0) = &HA
        dataBuf(1) = &H4
        dataBuf(2) = &H0
        dataBuf(3) = &H0
        dataBuf(4) = &H0
        dataBuf(5) = &H0
        dataBuf(6) = &H0
        dataBuf(7) = &H0
        dataBuf(8) = &H0
        dataBuf(9) = &H0
        appRecOK = False
        ' Cleared first so that a failed or timed-out request leaves mdeviceSn empty.
        mdeviceSn = ""
        SendData(dataBuf, 0, 10)
        Dim ts As New TimeSpan
        Dim dtstart As Date
        dtstart = System.DateTime.Now

        While True
            System.Threading.Thread.Sleep(1)
            System.Windows.Forms.Application.DoEvents()
            ts = System.DateTime.Now - dtstart
            If appRecOK Then
                If (readBuffer(0) = 10 And readBuffer(1) = 4) Then

                    For i = 0 To 10
                        mdeviceSn = mdeviceSn & Chr(readBuffer(5 + i))
                    Next

                    labSn.Text = "DeviceSN:" & mdeviceSn
                    Exit While
                Else
                    MsgBox("Get sn Fault!")
                    Exit While
                End If
            ElseIf ts.TotalMilliseconds > 4000 Then
                mTcp.Client.Close()
                isConnect = False
                btnConnect.Enabled = True
                Exit While
            End If
        End While

    End Sub
    ''' <summary>
    ''' Reads the serial number through a 13-byte frame that starts with &amp;H10, using the RecOK
    ''' flag; a matching reply (byte 0 &amp;H10, byte 5 &amp;H15) gives 11 characters from
    ''' readBuffer(7..17) in deviceSn.
    ''' </summary>
    Sub getSnMode1()
        Dim mBuf(100) As Byte
        mBuf(0) = &H10
        mBuf(1) = &H0
        mBuf(2) = &H0
        mBuf(3) = &H8
        mBuf(4) = &H0
        mBuf(5) = &H15
        mBuf(6) = &H0
        mBuf(7) = &H0
        mBuf(8) = &H0
        mBuf(9) = &H0
        mBuf(10) = &H0
        mBuf(11) = &H0
        mBuf(12) = &H0
        RecOK = False
        deviceSn = ""
        SendData(mBuf, 0, 13)
        Dim ts As New TimeSpan
        Dim dtstart As Date
        dtstart = System.DateTime.Now
        While True
            System.Threading.Thread.Sleep(9)
            System.Windows.Forms.Application.DoEvents()
            ts = System.DateTime.Now - dtstart
            If RecOK Then
                ' A reply that does not match still ends the wait, but it leaves deviceSn empty
                ' and shows no message.
                If (readBuffer(0) = &H10 And readBuffer(5) = &H15) Then
                    For i As Byte = 0 To 10
                        deviceSn += Chr(readBuffer(7 + i))
                    Next
                End If
                Exit While
            ElseIf ts.TotalMilliseconds > 4000 Then
                mTcp.Client.Close()
                isConnect = False
                btnConnect.Enabled = True
                MsgBox("tcp connect getsn Fault!")
                Exit While
            End If
        End While
    End Sub

    ''' <summary>
    ''' Chooses the download routine by deviceType (0 for 128-byte chunks, 1 for 256-byte chunks
    ''' with acknowledgements) and hides the progress panel whatever the result.
    ''' </summary>
    Private Sub btnOpenFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenFile.Click
        If deviceType = 0 Then
            If Not downApp() Then
                MsgBox("down app fault")
            Else
                MsgBox("down app success")
            End If
        ElseIf deviceType = 1 Then
            If Not downApp_1() Then
                MsgBox("down app fault")
            Else
                MsgBox("down app success")
            End If

        Else
            MsgBox("Device Type Fault!")
        End If
        PanelDownPro.Visible = False
    End Sub

    ''' <summary>
    ''' Only prepares the progress panel and reads the serial number; the download itself starts
    ''' from btnOpenFile in that panel.
    ''' </summary>
    Private Sub btnDownApp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDownApp.Click
        ProgressBar1.Value = 0
        PanelDownPro.Visible = True

        getSN()

    End Sub
    ''' <summary>
    ''' Variant of downApp with 32-bit addresses and lengths, 256-byte chunks, and an
    ''' acknowledgement awaited after every chunk; it returns False on any wrong reply or timeout.
    ''' </summary>
    Public Function downApp_1() As Boolean
        Dim mBuf(1048576) As Byte
        Dim rLens, tLens As Int32
        Dim i As Int32
        Dim p As Int32
        Dim dataBuf(512) As Byte

        OpenFileDialog1.InitialDirectory = Application.StartupPath
        OpenFileDialog1.Filter = "All files (*.bin)|*.bin"
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.RestoreDirectory = True
        OpenFileDialog1.FileName = ""
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim myStream As System.IO.FileStream

            Dim FileName As String  '所选择文件所在的目录
            FileName = OpenFileDialog1.FileName
            myStream = System.IO.File.OpenRead(FileName)
            Try
                tLens = CType(myStream.Length, Int32)  '文件的长度基本上不会超出65535
                rLens = myStream.Read(mBuf, 0, tLens)
            Catch ex As Exception
                Return False
            Finally
                myStream.Close()
            End Try
        Else
            Return False
        End If
        'download app
        'open app file
        '发送下载app命令
        dataBuf(0) = &HA
        dataBuf(1) = &H1
        ' The file length goes in bytes 2-5, low byte first; e.g. 70000 (&H11170) is sent as &H70,
        ' &H11, &H01, &H00.
        dataBuf(2) = CByte(tLens Mod &H100)
        dataBuf(3) = CByte((tLens \ &H100) Mod &H100)
        dataBuf(4) = CByte((tLens \ &H10000) Mod &H100)
        dataBuf(5) = CByte(tLens \ &H1000000)
        dataBuf(6) = &H0
        dataBuf(7) = &H0
        dataBuf(8) = &H0
        dataBuf(9) = &H0
        appRecOK = False
        SendData(dataBuf, 0, 10)
        ' The 1% set here marks the start; the progress update below only writes values above 1,
        ' so an early chunk cannot move the bar back to 0.
        ProgressBar1.Value = 1
        labProcess.Text = "1%"
        Dim ts As New TimeSpan
        Dim dtstart As Date
        dtstart = System.DateTime.Now
        '等待接收app confirm
        While True
            System.Threading.Thread.Sleep(9)
            System.Windows.Forms.Application.DoEvents()
            ts = System.DateTime.Now - dtstart
            If appRecOK Then
                If (readBuffer(0) = &HA) And (readBuffer(1) = &H1) Then
                    Exit While
                Else
                    Return False
                End If
            ElseIf ts.TotalMilliseconds > 4000 Then
                mTcp.Client.Close()
                isConnect = False
                btnConnect.Enabled = True
                MsgBox("down Device app Fault!")
                Return False
            End If
        End While
        'app confirm ok
        '开始下载app，每次最多接收256个字节
        Dim appAddr As UInt32
        Dim serial As Byte
        Dim maxByte As UInt16

        appAddr = 0
        serial = 0
        maxByte = 256
        ' Same chunking rule as downApp with 256-byte chunks; e.g. 600 bytes gives p = 2 and
        ' chunks of 256, 256 and 88, ending with appAddr = 600.
        p = tLens \ maxByte
        For i = 0 To p Step 1
            dataBuf(0) = &HA
            dataBuf(1) = &H2
            dataBuf(2) = CByte(appAddr Mod &H100)
            dataBuf(3) = CByte((appAddr \ &H100) Mod &H100)
            dataBuf(4) = CByte((appAddr \ &H10000) Mod &H100)
            dataBuf(5) = CByte(appAddr \ &H1000000)
            If (tLens - maxByte) > (i * maxByte) Then
                ' The chunk length is 16-bit in bytes 6-7 because 256 does not fit in a byte; a
                ' full chunk is encoded as &H00, &H01.
                dataBuf(6) = CByte(maxByte Mod &H100)
                dataBuf(7) = CByte(maxByte \ &H100)
            Else
                dataBuf(6) = CByte((tLens - (i * maxByte)) Mod &H100)
                dataBuf(7) = CByte((tLens - (i * maxByte)) \ &H100)
                serial = 1
            End If
            appAddr = CType((appAddr + dataBuf(6) + dataBuf(7) * &H100), UInt32)
            For j As Int16 = 0 To dataBuf(6) + dataBuf(7) * &H100 - 1
                dataBuf(8 + j) = mBuf(j + i * maxByte)
            Next

            appRecOK = False
            ' Sends exactly the 8 header bytes plus the chunk's data, e.g. 264 bytes for a full
            ' chunk.
            SendData(dataBuf, 0, dataBuf(6) + dataBuf(7) * &H100 + 8)
            System.Threading.Thread.Sleep(1)
            System.Windows.Forms.Application.DoEvents()
            dtstart = System.DateTime.Now
            '等待确认
            While True
                System.Threading.Thread.Sleep(1)
                System.Windows.Forms.Application.DoEvents()
                ts = System.DateTime.Now - dtstart
                If appRecOK Then
                    ' Each chunk must be confirmed with &HA &H2 within 4000 ms, so chunks never
                    ' queue up ahead of the device.
                    If (readBuffer(0) = 10 And readBuffer(1) = 2) Then
                        Exit While
                    Else
                        Return False
                    End If
                ElseIf ts.TotalMilliseconds > 4000 Then
                    mTcp.Client.Close()
                    isConnect = False
                    btnConnect.Enabled = True
                    MsgBox("down Device app Fault!")
                    Return False
                End If
            End While
            If serial = 1 Then
                Exit For
            Else
                ' When tLens is 256 or less this branch is never reached, because that single
                ' chunk sets serial = 1, so the divisor is at least 1 here.
                If (i * 100) / (tLens \ maxByte) > 1 Then
                    ProgressBar1.Value = CInt((i * 100) / (tLens \ maxByte))
                    labProcess.Text = ProgressBar1.Value.ToString + "%"
                End If

            End If
        Next

        System.Threading.Thread.Sleep(500)
        System.Windows.Forms.Application.DoEvents()
        '发送结束
        dataBuf(0) = &HA
        dataBuf(1) = &H3
        ' The end command carries the total byte count as a 32-bit value in bytes 2-5.
        dataBuf(2) = CByte(appAddr Mod &H100)
        dataBuf(3) = CByte((appAddr \ &H100) Mod &H100)
        dataBuf(4) = CByte((appAddr \ &H10000) Mod &H100)
        dataBuf(5) = CByte(appAddr \ &H1000000)
        dataBuf(6) = &H0
        dataBuf(7) = &H0
        dataBuf(8) = &H0
        dataBuf(9) = &H0
        appRecOK = False
        SendData(dataBuf, 0, 10)
        dtstart = System.DateTime.Now
        '等待确认
        While True
            System.Threading.Thread.Sleep(1)
            System.Windows.Forms.Application.DoEvents()
            ts = System.DateTime.Now - dtstart
            If appRecOK Then
                If (readBuffer(0) = &HA) And (readBuffer(1) = &H3) Then
                    Exit While
                Else
                    Return False
                End If
            ElseIf ts.TotalMilliseconds > 4000 Then
                mTcp.Client.Close()
                isConnect = False
                btnConnect.Enabled = True
                MsgBox("down app Fault!")
                Return False
            End If
        End While

        ProgressBar1.Value = 100
        labProcess.Text = "100%"
        Return True

    End Function

    Private Sub StatusStrip2_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles StatusStrip2.ItemClicked

    End Sub


    Private Sub gpbFilter_V3_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gpbFilter_V3.Enter

    End Sub

    ''' <summary>
    ''' Relies on lvFilter_V3 holding exactly CanFilterNum rows for the channel, so the new row's
    ''' index equals the old count; the count is then raised, the byte buffers are rebuilt from the
    ''' list and the channel's row in ListViewCan1 or ListViewCan2 shows the new count.
    ''' </summary>
    Private Sub btnAddFilter_V3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddFilter_V3.Click
        lvFilter_V3.Items.Add(cmbFilterMode_V3.Text)
        Dim ch As Byte
        ' The channel number is taken from labFilterCH, which is expected to be 0 or 1 and a valid
        ' index into gCANSet.
        ch = CByte(Val(labFilterCH.Text))
        lvFilter_V3.Items(gCANSet(ch).CanFilterNum).SubItems.Add(txtStartID_V3.Text)
        lvFilter_V3.Items(gCANSet(ch).CanFilterNum).SubItems.Add(txtStopID_V3.Text)
        ' CanFilterNum is a Byte, so adding past 255 overflows and throws.
        gCANSet(ch).CanFilterNum += CByte(1)
        labNum.Text = (gCANSet(ch).CanFilterNum).ToString
        refresh_Filter(CByte(Val(labFilterCH.Text)))
        If Val(labFilterCH.Text) = 0 Then
            If ListViewCan1.SelectedItems.Count > 0 Then
                ListViewCan1.SelectedItems(0).SubItems(1).Text = gCANSet(ch).CanFilterNum.ToString
            End If
        ElseIf Val(labFilterCH.Text) = 1 Then
            If ListViewCan2.SelectedItems.Count > 0 Then
                ListViewCan2.SelectedItems(0).SubItems(1).Text = gCANSet(ch).CanFilterNum.ToString
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes every selected row and lowers the count once per row, then rebuilds the buffers so
    ''' the remaining rules move down to the lowest indices in list order.
    ''' </summary>
    Private Sub btnDelFilter_V3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelFilter_V3.Click
        Dim IDSc As ListView.SelectedListViewItemCollection = lvFilter_V3.SelectedItems
        Dim item As ListViewItem
        Dim ch As Byte
        ch = CByte(Val(labFilterCH.Text))
        For Each item In IDSc
            lvFilter_V3.Items(item.Index).Remove()
            gCANSet(ch).CanFilterNum -= CByte(1)

        Next
        labNum.Text = (gCANSet(ch).CanFilterNum).ToString
        ' Entries past the new count keep their old bytes, but every loop is bounded by
        ' CanFilterNum, so they are ignored.
        refresh_Filter(CByte(Val(labFilterCH.Text)))
        If Val(labFilterCH.Text) = 0 Then
            If ListViewCan1.SelectedItems.Count > 0 Then
                ListViewCan1.SelectedItems(0).SubItems(1).Text = gCANSet(ch).CanFilterNum.ToString
            End If
        ElseIf Val(labFilterCH.Text) = 1 Then
            If ListViewCan2.SelectedItems.Count > 0 Then
                ListViewCan2.SelectedItems(0).SubItems(1).Text = gCANSet(ch).CanFilterNum.ToString
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds CanFilter(0..CanFilterNum-1).mBuf from the list rows: column 0 picks the extended
    ''' flag, and columns 1 and 2 are parsed as hex start and end IDs.
    ''' </summary>
    Public Sub refresh_Filter(ByVal ch As Byte)
        Dim i As Integer
        Dim extend As Byte
        extend = &H0
        For i = 0 To gCANSet(ch).CanFilterNum - 1
            ' Only the exact text "Extend" sets the flag; any other mode text gives a standard
            ' rule.
            If (lvFilter_V3.Items(i).SubItems(0).Text = "Extend") Then
                extend = &H40
            Else
                extend = &H0
            End If
            Dim tID As UInt32
            ' The parse is base 16, so text that is not hex or is over 32 bits throws; e.g. "18FF"
            ' gives &HFF, &H18, &H00, &H00 before the flag is added.
            tID = Convert.ToUInt32(lvFilter_V3.Items(i).SubItems(1).Text, 16)
            gCANSet(ch).CanFilter(i).mBuf(0) = CByte(tID Mod 256)
            tID = tID \ 256
            gCANSet(ch).CanFilter(i).mBuf(1) = CByte(tID Mod 256)
            tID = tID \ 256
            gCANSet(ch).CanFilter(i).mBuf(2) = CByte(tID Mod 256)
            tID = tID \ 256
            gCANSet(ch).CanFilter(i).mBuf(3) = CByte(tID Mod 256)
            ' The flag is ORed into the top byte, so "18FF" as Extend is stored with byte 3 =
            ' &H40.
            gCANSet(ch).CanFilter(i).mBuf(3) = gCANSet(ch).CanFilter(i).mBuf(3) Or extend
            tID = Convert.ToUInt32(lvFilter_V3.Items(i).SubItems(2).Text, 16)
            gCANSet(ch).CanFilter(i).mBuf(4) = CByte(tID Mod 256)
            tID = tID \ 256
            gCANSet(ch).CanFilter(i).mBuf(5) = CByte(tID Mod 256)
            tID = tID \ 256
            gCANSet(ch).CanFilter(i).mBuf(6) = CByte(tID Mod 256)
            tID = tID \ 256
            gCANSet(ch).CanFilter(i).mBuf(7) = CByte(tID Mod 256)
            gCANSet(ch).CanFilter(i).mBuf(7) = gCANSet(ch).CanFilter(i).mBuf(7) Or extend
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds lvFilter_V3 from the channel's stored buffers, the inverse of refresh_Filter, and
    ''' updates labNum with the count.
    ''' </summary>
    Public Sub refresh_Filter_View(ByVal ch As Byte)
        Dim i As Integer
        Dim extend As Byte
        Dim tID As UInt32
        extend = &H40
        lvFilter_V3.Items.Clear()
        labNum.Text = (gCANSet(ch).CanFilterNum).ToString
        For i = 0 To gCANSet(ch).CanFilterNum - 1
            If ((gCANSet(ch).CanFilter(i).mBuf(3) And extend) <> 0) Then
                lvFilter_V3.Items.Add("Extend")
            Else
                lvFilter_V3.Items.Add("Standard")
            End If
            ' Masking the top byte with &H1F removes the &H40 flag and keeps 29 ID bits; e.g.
            ' bytes &HFF, &H18, &H00, &H40 become &H18FF.
            tID = gCANSet(ch).CanFilter(i).mBuf(3) And &H1F
            tID = tID * 256 + gCANSet(ch).CanFilter(i).mBuf(2)
            tID = tID * 256 + gCANSet(ch).CanFilter(i).mBuf(1)
            tID = tID * 256 + gCANSet(ch).CanFilter(i).mBuf(0)
            ' Hex writes uppercase digits with no leading zeros, so a stored ID comes back as
            ' "18FF" and refresh_Filter can parse it again.
            lvFilter_V3.Items(i).SubItems.Add(Hex(tID))
            tID = gCANSet(ch).CanFilter(i).mBuf(7) And &H1F
            tID = tID * 256 + gCANSet(ch).CanFilter(i).mBuf(6)
            tID = tID * 256 + gCANSet(ch).CanFilter(i).mBuf(5)
            tID = tID * 256 + gCANSet(ch).CanFilter(i).mBuf(4)
            lvFilter_V3.Items(i).SubItems.Add(Hex(tID))
        Next
    End Sub

    Private Sub StatusStrip1_ItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs) Handles StatusStrip1.ItemClicked

    End Sub

End Class
