' Sends the gateway's settings from this form to the device when the download button is clicked.
' The click handler uses the global device type to choose between DownLoadPara for "CANNet" and
' DownLoadParaWifi for "CANWifi". DownLoadPara reads network addresses and per-channel CAN
' settings from the list views and packs each one into a shared byte buffer. It sends them one at
' a time through SendDownPara, waiting 100 ms after each send, and stops at the first failure. A
' closing group 14 command is sent only after every earlier send has succeeded.
Imports System.Threading
Partial Public Class FrmCANet
    Inherits System.Windows.Forms.Form

    Private Sub btnDownLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDownLoad.Click
        ' The comparison is exact and case-sensitive, so any other type string shows the fault
        ' message and sends nothing.
        If gDeviceType = "CANNet" Then
            If DownLoadPara() Then
                ' The message appears only when the whole sequence returns True; a failed download
                ' shows nothing here.
                MsgBox("Download data Success!")
            End If
        ElseIf gDeviceType = "CANWifi" Then
            If DownLoadParaWifi() Then
                MsgBox("Download data Success!")
            End If
        Else
            MsgBox("Device type fault!")
        End If
    End Sub

    ''' <summary>
    ''' Returns False at the first failed SendDownPara, leaving later settings unsent, so the device
    ''' may end up partly updated. Parsing exceptions from Val or CType are not caught here or in
    ''' the click handler.
    ''' </summary>
    Public Function DownLoadPara() As Boolean
        ' buf is reused for every send, and each call passes the count of leading bytes filled: 4
        ' for settings and 8 for filter entries.
        Dim buf(200) As Byte, value As UInt32
        Dim p() As String
        ReDim p(100)
        Dim i As Integer
        '写IP MODBUS TCP SERVER地址
        p = ListViewComm.Items(0).SubItems(1).Text.Split(".")
        For i = 0 To 3
            buf(i) = CType(Val(p(i)), Byte)
        Next i
        ' Arguments are group, item, channel and index; the communication addresses use group 12,
        ' channel 0 and items 1 to 3.
        If Not SendDownPara(12, 1, 0, 0, buf, 4) Then Return False
        ' The pause blocks the UI thread because this runs from the click handler, so a run of N
        ' sends takes at least N times 100 ms.
        Thread.Sleep(100)

        p = ListViewComm.Items(1).SubItems(1).Text.Split(".")
        For i = 0 To 3
            buf(i) = CType(Val(p(i)), Byte)
        Next i
        If Not SendDownPara(12, 2, 0, 0, buf, 4) Then Return False
        Thread.Sleep(100)
        p = ListViewComm.Items(2).SubItems(1).Text.Split(".")
        For i = 0 To 3
            buf(i) = CType(Val(p(i)), Byte)
        Next i
        If Not SendDownPara(12, 3, 0, 0, buf, 4) Then Return False
        Thread.Sleep(100)
        ' CAN1 Parameter
        value = CType(Val(ListViewCan1.Items(0).SubItems(1).Text), UInt32)
        ' Only the low 16 bits are sent, low byte first: 502 gives 246, 1. The upper bytes are
        ' zeroed, so values above 65535 lose their high part.
        buf(0) = CType(value Mod 256, Byte)
        buf(1) = CType((value \ 256) Mod 256, Byte)
        buf(2) = 0
        buf(3) = 0
        ' CAN1 settings use group 2 with channel 1, and the item code selects the setting; CAN2
        ' below uses the same row-to-item mapping with channel 2.
        If Not SendDownPara(2, 2, 1, 0, buf, 4) Then Return False
        Thread.Sleep(100)

        ' This value is sent as a full 32-bit little-endian number: 250000 (0x0003D090) gives
        ' 0x90, 0xD0, 0x03, 0x00.
        value = CType(Val(ListViewCan1.Items(1).SubItems(1).Text), UInt32)
        buf(0) = CType(value Mod 256, Byte)
        buf(1) = CType((value \ 256) Mod 256, Byte)
        buf(2) = CType((value \ 65536) Mod 256, Byte)
        buf(3) = CType((value \ 16777216) Mod 256, Byte)
        If Not SendDownPara(2, 1, 1, 0, buf, 4) Then Return False
        Thread.Sleep(100)
        ' Items 3 to 5 carry one byte each, so only value Mod 256 survives: 300 is sent as 44.
        value = CType(Val(ListViewCan1.Items(2).SubItems(1).Text), UInt32)
        buf(0) = CType(value Mod 256, Byte)
        buf(1) = 0
        buf(2) = 0
        buf(3) = 0
        If Not SendDownPara(2, 3, 1, 0, buf, 4) Then Return False
        Thread.Sleep(100)
        value = CType(Val(ListViewCan1.Items(3).SubItems(1).Text), UInt32)
        buf(0) = CType(value Mod 256, Byte)
        buf(1) = 0
        buf(2) = 0
        buf(3) = 0
        If Not SendDownPara(2, 4, 1, 0, buf, 4) Then Return False
        Thread.Sleep(100)
        value = CType(Val(ListViewCan1.Items(4).SubItems(1).Text), UInt32)
        buf(0) = CType(value Mod 256, Byte)
        buf(1) = 0
        buf(2) = 0
        buf(3) = 0
        If Not SendDownPara(2, 5, 1, 0, buf, 4) Then Return False
        Thread.Sleep(100)

        ' Row 5 holds a dotted address and goes to item 6; row 6 below is a 16-bit value for item
        ' 7.
        p = ListViewCan1.Items(5).SubItems(1).Text.Split(".")
        For i = 0 To 3
            buf(i) = CType(Val(p(i)), Byte)
        Next i
        If Not SendDownPara(2, 6, 1, 0, buf, 4) Then Return False
        Thread.Sleep(100)
        value = CType(Val(ListViewCan1.Items(6).SubItems(1).Text), UInt32)
        buf(0) = CType(value Mod 256, Byte)
        buf(1) = CType((value \ 256) Mod 256, Byte)
        buf(2) = 0
        buf(3) = 0
        If Not SendDownPara(2, 7, 1, 0, buf, 4) Then Return False
        Thread.Sleep(100)

        ' Only when gVER is "501" are three more address/value pairs sent from rows 7 to 12, with
        ' item codes &H16/&H17, &H26/&H27 and &H36/&H37. Each pair is a 4-byte address followed by
        ' a 16-bit value.
        If gVER = "501" Then
            p = ListViewCan1.Items(7).SubItems(1).Text.Split(".")
            For i = 0 To 3
                buf(i) = CType(Val(p(i)), Byte)
            Next i
            If Not SendDownPara(2, &H16, 1, 0, buf, 4) Then Return False
            Thread.Sleep(100)


            value = CType(Val(ListViewCan1.Items(8).SubItems(1).Text), UInt32)
            buf(0) = CType(value Mod 256, Byte)
            buf(1) = CType((value \ 256) Mod 256, Byte)
            buf(2) = 0
            buf(3) = 0
            If Not SendDownPara(2, &H17, 1, 0, buf, 4) Then Return False
            Thread.Sleep(100)


            p = ListViewCan1.Items(9).SubItems(1).Text.Split(".")
            For i = 0 To 3
                buf(i) = CType(Val(p(i)), Byte)
            Next i
            If Not SendDownPara(2, &H26, 1, 0, buf, 4) Then Return False
            Thread.Sleep(100)
            value = CType(Val(ListViewCan1.Items(10).SubItems(1).Text), UInt32)
            buf(0) = CType(value Mod 256, Byte)
            buf(1) = CType((value \ 256) Mod 256, Byte)
            buf(2) = 0
            buf(3) = 0
            If Not SendDownPara(2, &H27, 1, 0, buf, 4) Then Return False
            Thread.Sleep(100)


            p = ListViewCan1.Items(11).SubItems(1).Text.Split(".")
            For i = 0 To 3
                buf(i) = CType(Val(p(i)), Byte)
            Next i
            If Not SendDownPara(2, &H36, 1, 0, buf, 4) Then Return False
            Thread.Sleep(100)
            value = CType(Val(ListViewCan1.Items(12).SubItems(1).Text), UInt32)
            buf(0) = CType(value Mod 256, Byte)
            buf(1) = CType((value \ 256) Mod 256, Byte)
            buf(2) = 0
            buf(3) = 0
            If Not SendDownPara(2, &H37, 1, 0, buf, 4) Then Return False
            Thread.Sleep(100)
        End If
        ' When gVER is "302" the filter table is skipped; every other version sends it.
        If gVER = "302" Then

        Else
            ''下载过滤信息
            If gCANSet(0).CanFilterNum > 0 Then
                ' Each filter entry sends the 8 bytes of its mBuf, and its position k goes in the
                ' index argument. This needs CanFilter to hold at least CanFilterNum entries, each
                ' with 8 bytes.
                For k As Integer = 0 To gCANSet(0).CanFilterNum - 1
                    For i = 0 To 7
                        buf(i) = gCANSet(0).CanFilter(k).mBuf(i)
                    Next
                    If Not SendDownPara(2, 8, 1, k, buf, 8) Then Return False
                    Thread.Sleep(100)
                Next
            End If

        End If


        ' CAN2 Parameter
        value = CType(Val(ListViewCan2.Items(0).SubItems(1).Text), UInt32)
        ' The CAN2 block repeats the CAN1 encoding on ListViewCan2 with channel 2, so a change to
        ' one block's row layout has to be made in both.
        buf(0) = CType(value Mod 256, Byte)
        buf(1) = CType((value \ 256) Mod 256, Byte)
        buf(2) = 0
        buf(3) = 0
        If Not SendDownPara(2, 2, 2, 0, buf, 4) Then Return False
        Thread.Sleep(100)


        value = CType(Val(ListViewCan2.Items(1).SubItems(1).Text), UInt32)
        buf(0) = CType(value Mod 256, Byte)
        buf(1) = CType((value \ 256) Mod 256, Byte)
        buf(2) = CType((value \ 65536) Mod 256, Byte)
        buf(3) = CType((value \ 16777216) Mod 256, Byte)
        If Not SendDownPara(2, 1, 2, 0, buf, 4) Then Return False
        Thread.Sleep(100)
        value = CType(Val(ListViewCan2.Items(2).SubItems(1).Text), UInt32)
        buf(0) = CType(value Mod 256, Byte)
        buf(1) = 0
        buf(2) = 0
        buf(3) = 0
        If Not SendDownPara(2, 3, 2, 0, buf, 4) Then Return False
        Thread.Sleep(100)
        value = CType(Val(ListViewCan2.Items(3).SubItems(1).Text), UInt32)
        buf(0) = CType(value Mod 256, Byte)
        buf(1) = 0
        buf(2) = 0
        buf(3) = 0
        If Not SendDownPara(2, 4, 2, 0, buf, 4) Then Return False
        Thread.Sleep(100)
        value = CType(Val(ListViewCan2.Items(4).SubItems(1).Text), UInt32)
        buf(0) = CType(value Mod 256, Byte)
        buf(1) = 0
        buf(2) = 0
        buf(3) = 0
        If Not SendDownPara(2, 5, 2, 0, buf, 4) Then Return False
        Thread.Sleep(100)


        p = ListViewCan2.Items(5).SubItems(1).Text.Split(".")
        For i = 0 To 3
            buf(i) = CType(Val(p(i)), Byte)
        Next i
        If Not SendDownPara(2, 6, 2, 0, buf, 4) Then Return False
        Thread.Sleep(100)
        value = CType(Val(ListViewCan2.Items(6).SubItems(1).Text), UInt32)
        buf(0) = CType(value Mod 256, Byte)
        buf(1) = CType((value \ 256) Mod 256, Byte)
        buf(2) = 0
        buf(3) = 0
        If Not SendDownPara(2, 7, 2, 0, buf, 4) Then Return False
        Thread.Sleep(100)
        ' These are the same version-"501" extra pairs as for CAN1, read from rows 7 to 12 of
        ' ListViewCan2.
        If gVER = "501" Then
            p = ListViewCan2.Items(7).SubItems(1).Text.Split(".")
            For i = 0 To 3
                buf(i) = CType(Val(p(i)), Byte)
            Next i
            If Not SendDownPara(2, &H16, 2, 0, buf, 4) Then Return False
            Thread.Sleep(100)


            value = CType(Val(ListViewCan2.Items(8).SubItems(1).Text), UInt32)
            buf(0) = CType(value Mod 256, Byte)
            buf(1) = CType((value \ 256) Mod 256, Byte)
            buf(2) = 0
            buf(3) = 0
            If Not SendDownPara(2, &H17, 2, 0, buf, 4) Then Return False
            Thread.Sleep(100)

            p = ListViewCan2.Items(9).SubItems(1).Text.Split(".")
            For i = 0 To 3
                buf(i) = CType(Val(p(i)), Byte)
            Next i
            If Not SendDownPara(2, &H26, 2, 0, buf, 4) Then Return False
            Thread.Sleep(100)

            value = CType(Val(ListViewCan2.Items(10).SubItems(1).Text), UInt32)
            buf(0) = CType(value Mod 256, Byte)
            buf(1) = CType((value \ 256) Mod 256, Byte)
            buf(2) = 0
            buf(3) = 0
            If Not SendDownPara(2, &H27, 2, 0, buf, 4) Then Return False
            Thread.Sleep(100)

            p = ListViewCan2.Items(11).SubItems(1).Text.Split(".")
            For i = 0 To 3
                buf(i) = CType(Val(p(i)), Byte)
            Next i
            If Not SendDownPara(2, &H36, 2, 0, buf, 4) Then Return False
            Thread.Sleep(100)

            value = CType(Val(ListViewCan2.Items(12).SubItems(1).Text), UInt32)
            buf(0) = CType(value Mod 256, Byte)
            buf(1) = CType((value \ 256) Mod 256, Byte)
            buf(2) = 0
            buf(3) = 0
            If Not SendDownPara(2, &H37, 2, 0, buf, 4) Then Return False
            Thread.Sleep(100)
        End If
        If gVER = "302" Then

        Else
            ''下载过滤信息
            If gCANSet(1).CanFilterNum > 0 Then
                ' Filter entries for the second channel come from gCANSet(1) and are sent with
                ' channel 2.
                For k As Integer = 0 To gCANSet(1).CanFilterNum - 1
                    For i = 0 To 7
                        buf(i) = gCANSet(1).CanFilter(k).mBuf(i)
                    Next
                    If Not SendDownPara(2, 8, 2, k, buf, 8) Then Return False
                    Thread.Sleep(100)
                Next
            End If
        End If

        buf(0) = 0
        buf(1) = 0
        buf(2) = 0
        buf(3) = 0
        ' The closing group 14, item 1 command carries four zero bytes and is reached only after
        ' every earlier send succeeded; no pause follows it.
        If Not SendDownPara(14, 1, 0, 0, buf, 4) Then Return False
        Return True
    End Function

End Class
