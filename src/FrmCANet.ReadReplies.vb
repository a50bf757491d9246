' Decodes reply frames that a device has left in readBuffer, stores channel settings in gCANSet
' and shows the decoded values in three list views. newListViewCan1 and newListViewCan2 must run
' before any reply is decoded, because the decoders write to fixed row indexes of those lists
' rather than looking rows up by key. The decoders read the frame kind from byte 5, the parameter
' id from byte 6, the channel from byte 7 and the payload from byte 9 on. Each decoder sets
' isHaveData when its last expected parameter arrives. TreeViewDevices_AfterSelect reads
' isHaveData before it will switch panels.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

Imports System.Net.Sockets
Imports System.IO.Ports
Imports System.Net.NetworkInformation

Partial Public Class FrmCANet
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds channel 1's list with rows in a fixed order: Tcp Port is index 0, Can Baud 1, Can
    ''' Mode 2, Can Filter 3, Tcp Mode 4, Remote IP 5 and Remote Port 6. doWithUpload addresses rows
    ''' by these indexes, so reordering or inserting rows here shifts every value it displays.
    ''' </summary>
    Public Sub newListViewCan1()

        Me.ListViewCan1.Items.Clear()
        ' Key and text are the same label, so the next line can find the new row by name; image
        ' index 0 is used for every row.
        Me.ListViewCan1.Items.Add("Tcp Port", "Tcp Port", 0)
        ' A blank placeholder creates SubItems(1), the value column. Without it, setting
        ' SubItems(1).Text from a reply would throw an index-out-of-range error.
        Me.ListViewCan1.Items.Item("Tcp Port").SubItems.Add(" ")

        Me.ListViewCan1.Items.Add("Can Baud", "Can Baud", 0)
        Me.ListViewCan1.Items.Item("Can Baud").SubItems.Add(" ")

        Me.ListViewCan1.Items.Add("Can Mode", "Can Mode", 0)
        Me.ListViewCan1.Items.Item("Can Mode").SubItems.Add(" ")

        Me.ListViewCan1.Items.Add("Can Filter", "Can Filter", 0)
        Me.ListViewCan1.Items.Item("Can Filter").SubItems.Add(" ")

        Me.ListViewCan1.Items.Add("Tcp Mode", "Tcp Mode", 0)
        Me.ListViewCan1.Items.Item("Tcp Mode").SubItems.Add(" ")

        Me.ListViewCan1.Items.Add("Remote IP", "Remote IP", 0)
        Me.ListViewCan1.Items.Item("Remote IP").SubItems.Add(" ")

        Me.ListViewCan1.Items.Add("Remote Port", "Remote Port", 0)
        Me.ListViewCan1.Items.Item("Remote Port").SubItems.Add(" ")

        ' The six UDP rows become indexes 7 to 12, and only when gVER is "501". Parameter ids 22,
        ' 23, 38, 39, 54 and 55 in doWithUpload write to exactly these indexes.
        If Gloable.gVER = "501" Then
            'UDP IP2: , UDP IP3:, UDP IP4:
            Me.ListViewCan1.Items.Add("UDP IP2", "UDP IP2", 0)
            Me.ListViewCan1.Items.Item("UDP IP2").SubItems.Add(" ")
            Me.ListViewCan1.Items.Add("UDP Port2", "UDP Port2", 0)
            Me.ListViewCan1.Items.Item("UDP Port2").SubItems.Add(" ")
            Me.ListViewCan1.Items.Add("UDP IP3", "UDP IP3", 0)
            Me.ListViewCan1.Items.Item("UDP IP3").SubItems.Add(" ")
            Me.ListViewCan1.Items.Add("UDP Port3", "UDP Port3", 0)
            Me.ListViewCan1.Items.Item("UDP Port3").SubItems.Add(" ")
            Me.ListViewCan1.Items.Add("UDP IP4", "UDP IP4", 0)
            Me.ListViewCan1.Items.Item("UDP IP4").SubItems.Add(" ")
            Me.ListViewCan1.Items.Add("UDP Port4", "UDP Port4", 0)
            Me.ListViewCan1.Items.Item("UDP Port4").SubItems.Add(" ")
        End If


    End Sub

    ''' <summary>
    ''' Same row layout as newListViewCan1 but for channel 2's list, which doWithUpload fills when
    ''' byte 7 of a reply is 2. Keep both methods in step when rows change.
    ''' </summary>
    Public Sub newListViewCan2()


        Me.ListViewCan2.Items.Clear()
        Me.ListViewCan2.Items.Add("Tcp Port", "Tcp Port", 0)
        Me.ListViewCan2.Items.Item("Tcp Port").SubItems.Add(" ")

        Me.ListViewCan2.Items.Add("Can Baud", "Can Baud", 0)
        Me.ListViewCan2.Items.Item("Can Baud").SubItems.Add(" ")

        Me.ListViewCan2.Items.Add("Can Mode", "Can Mode", 0)
        Me.ListViewCan2.Items.Item("Can Mode").SubItems.Add(" ")

        Me.ListViewCan2.Items.Add("Can Filter", "Can Filter", 0)
        Me.ListViewCan2.Items.Item("Can Filter").SubItems.Add(" ")

        Me.ListViewCan2.Items.Add("Tcp Mode", "Tcp Mode", 0)
        Me.ListViewCan2.Items.Item("Tcp Mode").SubItems.Add(" ")

        Me.ListViewCan2.Items.Add("Remote IP", "Remote IP", 0)
        Me.ListViewCan2.Items.Item("Remote IP").SubItems.Add(" ")

        Me.ListViewCan2.Items.Add("Remote Port", "Remote Port", 0)
        Me.ListViewCan2.Items.Item("Remote Port").SubItems.Add(" ")

        ' As with channel 1, rows 7 to 12 exist only for gVER "501".
        If Gloable.gVER = "501" Then
            'UDP IP2: , UDP IP3:, UDP IP4:
            Me.ListViewCan2.Items.Add("UDP IP2", "UDP IP2", 0)
            Me.ListViewCan2.Items.Item("UDP IP2").SubItems.Add(" ")
            Me.ListViewCan2.Items.Add("UDP Port2", "UDP Port2", 0)
            Me.ListViewCan2.Items.Item("UDP Port2").SubItems.Add(" ")
            Me.ListViewCan2.Items.Add("UDP IP3", "UDP IP3", 0)
            Me.ListViewCan2.Items.Item("UDP IP3").SubItems.Add(" ")
            Me.ListViewCan2.Items.Add("UDP Port3", "UDP Port3", 0)
            Me.ListViewCan2.Items.Item("UDP Port3").SubItems.Add(" ")
            Me.ListViewCan2.Items.Add("UDP IP4", "UDP IP4", 0)
            Me.ListViewCan2.Items.Item("UDP IP4").SubItems.Add(" ")
            Me.ListViewCan2.Items.Add("UDP Port4", "UDP Port4", 0)
            Me.ListViewCan2.Items.Item("UDP Port4").SubItems.Add(" ")
        End If

    End Sub

    ''' <summary>
    ''' Decodes one reply frame from readBuffer. Kind &amp;HD fills network rows of ListViewComm,
    ''' and kind &amp;HA fills per-channel CAN settings. Kinds &amp;H2 and &amp;H3 are accepted with
    ''' no effect, and every other kind is ignored.
    ''' </summary>
    Public Sub doWithUpload()
        Dim iPos As Integer


        ' Frames whose byte 0 is not 16 or whose byte 3 is not 8 are dropped without any change.
        ' Both byte tests are always evaluated, because And does not short-circuit.
        If Me.readBuffer(0) = 16 And Me.readBuffer(3) = 8 Then


            ' Byte 5 is the frame kind.
            Select Case Me.readBuffer(5)
                ' Byte 6 picks one of ListViewComm rows 0, 1 or 2, and bytes 9 to 12 are shown as
                ' a dotted address.
                Case &HD
                    iPos = 9
                    Select Case Me.readBuffer(6)
                        Case 1
                            ' Str puts a leading space before non-negative numbers, so bytes 192,
                            ' 168, 1, 10 display as " 192. 168. 1. 10".
                            Me.ListViewComm.Items(0).SubItems(1).Text = Str(Me.readBuffer(iPos)) & "." & Str(Me.readBuffer(iPos + 1)) & "." & _
                                                          Str(Me.readBuffer(iPos + 2)) & "." & Str(Me.readBuffer(iPos + 3))


                        Case 2
                            Me.ListViewComm.Items(1).SubItems(1).Text = Str(Me.readBuffer(iPos)) & "." & Str(Me.readBuffer(iPos + 1)) & "." & _
                                                          Str(Me.readBuffer(iPos + 2)) & "." & Str(Me.readBuffer(iPos + 3))

                        Case 3
                            Me.ListViewComm.Items(2).SubItems(1).Text = Str(Me.readBuffer(iPos)) & "." & Str(Me.readBuffer(iPos + 1)) & "." & _
                                                         Str(Me.readBuffer(iPos + 2)) & "." & Str(Me.readBuffer(iPos + 3))

                        ' Other ids under &HD change nothing.
                        Case Else
                    End Select
                ' Per-channel setting reply: byte 6 is the parameter id and byte 7 is the channel.
                Case &HA
                    iPos = 9
                    Dim gVal As UInteger = 0
                    Dim i As Short
                    ' Only channels 1 and 2 are handled, mapping to gCANSet(0) and gCANSet(1) and
                    ' to ListViewCan1 and ListViewCan2. Any other channel byte makes the whole
                    ' frame a no-op.
                    If Me.readBuffer(7) = 1 Or Me.readBuffer(7) = 2 Then

                        ' Bytes 9 to 12 are joined least significant first. For example, 0x20,
                        ' 0x4E, 0x00, 0x00 gives 0x4E20 = 20000. Text-valued ids reread the same
                        ' bytes and ignore gVal.
                        gVal = Me.readBuffer(iPos + 3)
                        gVal = gVal * 256 + Me.readBuffer(iPos + 2)
                        gVal = gVal * 256 + Me.readBuffer(iPos + 1)
                        gVal = gVal * 256 + Me.readBuffer(iPos)

                        ' Ids map to list rows as 2→0, 1→1, 3→2, 4→3, 5→4, 6→5, 7→6; for "501",
                        ' 22→7, 23→8, 38→9, 39→10, 54→11, 55→12.
                        Select Case Me.readBuffer(6)
                            Case 2
                                ' Mod 65536 keeps only the low 16 bits, so payload 0x00014E20
                                ' still stores 20000.
                                gCANSet(Me.readBuffer(7) - 1).TcpPort = gVal Mod 65536
                                If Me.readBuffer(7) = 1 Then
                                    ListViewCan1.Items(0).SubItems(1).Text = gCANSet(Me.readBuffer(7) - 1).TcpPort.ToString
                                Else
                                    ListViewCan2.Items(0).SubItems(1).Text = gCANSet(Me.readBuffer(7) - 1).TcpPort.ToString
                                End If

                            Case 1
                                ' The baud value is kept as the full 32-bit number with no
                                ' truncation.
                                gCANSet(Me.readBuffer(7) - 1).CanBaud = gVal
                                If Me.readBuffer(7) = 1 Then
                                    ListViewCan1.Items(1).SubItems(1).Text = gCANSet(Me.readBuffer(7) - 1).CanBaud.ToString
                                Else
                                    ListViewCan2.Items(1).SubItems(1).Text = gCANSet(Me.readBuffer(7) - 1).CanBaud.ToString
                                End If


                            Case 3
                                ' Mod 256 keeps the low byte only. Bytes 9 and 10 of 0x05, 0x01
                                ' store 5.
                                gCANSet(Me.readBuffer(7) - 1).CanMode = gVal Mod 256
                                If Me.readBuffer(7) = 1 Then
                                    ListViewCan1.Items(2).SubItems(1).Text = gCANSet(Me.readBuffer(7) - 1).CanMode.ToString
                                Else
                                    ListViewCan2.Items(2).SubItems(1).Text = gCANSet(Me.readBuffer(7) - 1).CanMode.ToString
                                End If


                            Case 4
                                ' The filter count is also reduced to its low byte.
                                gCANSet(Me.readBuffer(7) - 1).CanFilterNum = gVal Mod 256
                                If Me.readBuffer(7) = 1 Then
                                    ListViewCan1.Items(3).SubItems(1).Text = gCANSet(Me.readBuffer(7) - 1).CanFilterNum.ToString
                                Else
                                    ListViewCan2.Items(3).SubItems(1).Text = gCANSet(Me.readBuffer(7) - 1).CanFilterNum.ToString
                                End If

                            Case 5
                                gCANSet(Me.readBuffer(7) - 1).TcpMode = gVal Mod 256
                                If Me.readBuffer(7) = 1 Then
                                    ListViewCan1.Items(4).SubItems(1).Text = gCANSet(Me.readBuffer(7) - 1).TcpMode.ToString
                                Else
                                    ListViewCan2.Items(4).SubItems(1).Text = gCANSet(Me.readBuffer(7) - 1).TcpMode.ToString
                                End If

                            ' Bytes 9 to 12 are formatted as an address in the same way as the &HD
                            ' rows.
                            Case 6
                                gCANSet(Me.readBuffer(7) - 1).RemoteIp = Str(Me.readBuffer(iPos)) & "." & Str(Me.readBuffer(iPos + 1)) & "." & _
                                                          Str(Me.readBuffer(iPos + 2)) & "." & Str(Me.readBuffer(iPos + 3))

                                If Me.readBuffer(7) = 1 Then
                                    ListViewCan1.Items(5).SubItems(1).Text = gCANSet(Me.readBuffer(7) - 1).RemoteIp
                                Else
                                    ListViewCan2.Items(5).SubItems(1).Text = gCANSet(Me.readBuffer(7) - 1).RemoteIp
                                End If
                            Case 7
                                gCANSet(Me.readBuffer(7) - 1).remotePort = gVal Mod 65536
                                If Me.readBuffer(7) = 1 Then
                                    ListViewCan1.Items(6).SubItems(1).Text = gCANSet(Me.readBuffer(7) - 1).remotePort.ToString
                                Else
                                    ListViewCan2.Items(6).SubItems(1).Text = gCANSet(Me.readBuffer(7) - 1).remotePort.ToString
                                End If

                                ' For "501" the sequence continues through the UDP pairs, so
                                ' completion is flagged at id 55 instead. Other versions treat id
                                ' 7 as the last parameter and set isHaveData here.
                                If Gloable.gVER = "501" Then

                                Else
                                    isHaveData = True
                                End If

                            ' Ids 22, 38 and 54 write the same RemoteIp field as id 6, so gCANSet
                            ' holds whichever address arrived last. Each address keeps its own
                            ' list row, 7, 9 or 11.
                            Case 22
                                gCANSet(Me.readBuffer(7) - 1).RemoteIp = Str(Me.readBuffer(iPos)) & "." & Str(Me.readBuffer(iPos + 1)) & "." & _
                                                        Str(Me.readBuffer(iPos + 2)) & "." & Str(Me.readBuffer(iPos + 3))
                                If Me.readBuffer(7) = 1 Then
                                    ListViewCan1.Items(7).SubItems(1).Text = gCANSet(Me.readBuffer(7) - 1).RemoteIp
                                Else
                                    ListViewCan2.Items(7).SubItems(1).Text = gCANSet(Me.readBuffer(7) - 1).RemoteIp
                                End If

                            ' Ids 23, 39 and 55 likewise share remotePort with id 7, and show in
                            ' rows 8, 10 and 12.
                            Case 23
                                gCANSet(Me.readBuffer(7) - 1).remotePort = gVal Mod 65536
                                If Me.readBuffer(7) = 1 Then
                                    ListViewCan1.Items(8).SubItems(1).Text = gCANSet(Me.readBuffer(7) - 1).remotePort.ToString
                                Else
                                    ListViewCan2.Items(8).SubItems(1).Text = gCANSet(Me.readBuffer(7) - 1).remotePort.ToString
                                End If

                            Case 38
                                gCANSet(Me.readBuffer(7) - 1).RemoteIp = Str(Me.readBuffer(iPos)) & "." & Str(Me.readBuffer(iPos + 1)) & "." & _
                                                       Str(Me.readBuffer(iPos + 2)) & "." & Str(Me.readBuffer(iPos + 3))

                                If Me.readBuffer(7) = 1 Then
                                    ListViewCan1.Items(9).SubItems(1).Text = gCANSet(Me.readBuffer(7) - 1).RemoteIp
                                Else
                                    ListViewCan2.Items(9).SubItems(1).Text = gCANSet(Me.readBuffer(7) - 1).RemoteIp
                                End If
                            Case 39
                                gCANSet(Me.readBuffer(7) - 1).remotePort = gVal Mod 65536
                                If Me.readBuffer(7) = 1 Then
                                    ListViewCan1.Items(10).SubItems(1).Text = gCANSet(Me.readBuffer(7) - 1).remotePort.ToString
                                Else
                                    ListViewCan2.Items(10).SubItems(1).Text = gCANSet(Me.readBuffer(7) - 1).remotePort.ToString
                                End If

                            Case 54
                                gCANSet(Me.readBuffer(7) - 1).RemoteIp = Str(Me.readBuffer(iPos)) & "." & Str(Me.readBuffer(iPos + 1)) & "." & _
                                                           Str(Me.readBuffer(iPos + 2)) & "." & Str(Me.readBuffer(iPos + 3))
                                If Me.readBuffer(7) = 1 Then
                                    ListViewCan1.Items(11).SubItems(1).Text = gCANSet(Me.readBuffer(7) - 1).RemoteIp
                                Else
                                    ListViewCan2.Items(11).SubItems(1).Text = gCANSet(Me.readBuffer(7) - 1).RemoteIp
                                End If
                            Case 55
                                gCANSet(Me.readBuffer(7) - 1).remotePort = gVal Mod 65536
                                If Me.readBuffer(7) = 1 Then
                                    ListViewCan1.Items(12).SubItems(1).Text = gCANSet(Me.readBuffer(7) - 1).remotePort.ToString
                                Else
                                    ListViewCan2.Items(12).SubItems(1).Text = gCANSet(Me.readBuffer(7) - 1).remotePort.ToString
                                End If

                                ' Id 55 is the last UDP port on "501", so receiving it marks the
                                ' data set as complete for the tree view.
                                isHaveData = True


                            ' Filter entry: byte 8 is the filter index and bytes 9 to 16 are its
                            ' eight data bytes. For example, byte 8 = 2 copies bytes 9..16 into
                            ' CanFilter(2).mBuf(0..7).
                            Case 8
                                ' The length check ensures byte 16 exists. The index check keeps
                                ' byte 8 inside CanFilter, so short frames or out-of-range indexes
                                ' change nothing.
                                If Me.readBuffer.Length >= 17 AndAlso Me.readBuffer(8) < gCANSet(Me.readBuffer(7) - 1).CanFilter.Length Then
                                    For i = 0 To 7
                                        gCANSet(Me.readBuffer(7) - 1).CanFilter(Me.readBuffer(8)).mBuf(i) = Me.readBuffer(9 + i)
                                    Next
                                End If
                            Case Else
                        End Select
                    End If


                ' Kinds &H2 and &H3 pass the header check but update nothing.
                Case &H2

                Case &H3


                Case Else
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Wi-Fi variant of doWithUpload with the same header check and &amp;HA layout. Here &amp;HD
    ''' replies fill ListViewComm rows 0 to 11, and no UDP pair parameters are handled.
    ''' </summary>
    Public Sub doWithUploadWifi()
        ' iPos advances through the &HD case 1 payload in 4-byte steps.
        Dim iPos As Integer
        ' Builds the 20-character text values of the &HD string ids.
        Dim field As String = String.Empty

        ' Loop counter for those 20 characters.
        Dim jk As Short



        ' Same frame header test as doWithUpload; anything else is ignored.
        If Me.readBuffer(0) = 16 And Me.readBuffer(3) = 8 Then


            Select Case Me.readBuffer(5)
                Case &HD
                    iPos = 9
                    ' Byte 6 picks which ListViewComm row or rows a &HD reply fills.
                    Select Case Me.readBuffer(6)
                        Case 1
                            ' Id 1 packs four addresses and one byte back to back: rows 0 to 3
                            ' read from bytes 9, 13, 17 and 21, and row 4 from byte 25.
                            Me.ListViewComm.Items(0).SubItems(1).Text = Str(Me.readBuffer(iPos)) & "." & Str(Me.readBuffer(iPos + 1)) & "." & _
                                                          Str(Me.readBuffer(iPos + 2)) & "." & Str(Me.readBuffer(iPos + 3))

                            iPos = iPos + 4
                            Me.ListViewComm.Items(1).SubItems(1).Text = Str(Me.readBuffer(iPos)) & "." & Str(Me.readBuffer(iPos + 1)) & "." & _
                                                          Str(Me.readBuffer(iPos + 2)) & "." & Str(Me.readBuffer(iPos + 3))


                            iPos = iPos + 4
                            Me.ListViewComm.Items(2).SubItems(1).Text = Str(Me.readBuffer(iPos)) & "." & Str(Me.readBuffer(iPos + 1)) & "." & _
                                                          Str(Me.readBuffer(iPos + 2)) & "." & Str(Me.readBuffer(iPos + 3))


                            iPos = iPos + 4
                            Me.ListViewComm.Items(3).SubItems(1).Text = Str(Me.readBuffer(iPos)) & "." & Str(Me.readBuffer(iPos + 1)) & "." & _
                                                          Str(Me.readBuffer(iPos + 2)) & "." & Str(Me.readBuffer(iPos + 3))


                            iPos = iPos + 4
                            ' Row 4 is a single byte shown as a number, not an address.
                            Me.ListViewComm.Items(4).SubItems(1).Text = Str(Me.readBuffer(iPos))


                        Case 2
                            ' Each of the 20 bytes from byte 9 becomes one character through Chr.
                            ' A zero byte becomes a NUL character inside the text and does not end
                            ' it.
                            field = ""
                            For jk = 0 To 19
                                ' iPos is still 9 here because it is set before the inner Select.
                                field = field & Chr(Me.readBuffer(iPos + jk))
                            Next
                            Me.ListViewComm.Items(5).SubItems(1).Text = field


                        Case 3
                            ' Ids 3, 5 and 8 each display one numeric byte, in rows 6, 8 and 11.
                            Me.ListViewComm.Items(6).SubItems(1).Text = Str(Me.readBuffer(iPos))

                        Case 4
                            ' Ids 2, 4, 6 and 7 are 20-character texts shown in rows 5, 7, 9 and
                            ' 10.
                            field = ""
                            For jk = 0 To 19
                                field = field & Chr(Me.readBuffer(iPos + jk))
                            Next
                            Me.ListViewComm.Items(7).SubItems(1).Text = field

                        Case 5
                            Me.ListViewComm.Items(8).SubItems(1).Text = Str(Me.readBuffer(iPos))

                        Case 6
                            field = ""
                            For jk = 0 To 19
                                field = field & Chr(Me.readBuffer(iPos + jk))
                            Next
                            Me.ListViewComm.Items(9).SubItems(1).Text = field

                        Case 7
                            field = ""
                            For jk = 0 To 19
                                field = field & Chr(Me.readBuffer(iPos + jk))
                            Next
                            Me.ListViewComm.Items(10).SubItems(1).Text = field

                        Case 8
                            Me.ListViewComm.Items(11).SubItems(1).Text = Str(Me.readBuffer(iPos))
                        Case Else
                    End Select
                ' Decoded the same way as in doWithUpload. Here id 7 always ends the sequence,
                ' whatever gVER is.
                Case &HA
                    iPos = 9
                    Dim gVal As UInteger = 0
                    Dim i As Short
                    If Me.readBuffer(7) = 1 Or Me.readBuffer(7) = 2 Then

                        ' Little-endian join of bytes 9 to 12, matching doWithUpload.
                        gVal = Me.readBuffer(iPos + 3)
                        gVal = gVal * 256 + Me.readBuffer(iPos + 2)
                        gVal = gVal * 256 + Me.readBuffer(iPos + 1)
                        gVal = gVal * 256 + Me.readBuffer(iPos)

                        Select Case Me.readBuffer(6)
                            Case 2
                                ' Keeps the low 16 bits of the port value.
                                gCANSet(Me.readBuffer(7) - 1).TcpPort = gVal Mod 65536
                                If Me.readBuffer(7) = 1 Then
                                    ListViewCan1.Items(0).SubItems(1).Text = gCANSet(Me.readBuffer(7) - 1).TcpPort.ToString
                                Else
                                    ListViewCan2.Items(0).SubItems(1).Text = gCANSet(Me.readBuffer(7) - 1).TcpPort.ToString
                                End If

                            Case 1
                                gCANSet(Me.readBuffer(7) - 1).CanBaud = gVal
                                If Me.readBuffer(7) = 1 Then
                                    ListViewCan1.Items(1).SubItems(1).Text = gCANSet(Me.readBuffer(7) - 1).CanBaud.ToString
                                Else
                                    ListViewCan2.Items(1).SubItems(1).Text = gCANSet(Me.readBuffer(7) - 1).CanBaud.ToString
                                End If


                            Case 3
                                gCANSet(Me.readBuffer(7) - 1).CanMode = gVal Mod 256
                                If Me.readBuffer(7) = 1 Then
                                    ListViewCan1.Items(2).SubItems(1).Text = gCANSet(Me.readBuffer(7) - 1).CanMode.ToString
                                Else
                                    ListViewCan2.Items(2).SubItems(1).Text = gCANSet(Me.readBuffer(7) - 1).CanMode.ToString
                                End If


                            Case 4
                                ' Filter count reduced to its low byte.
                                gCANSet(Me.readBuffer(7) - 1).CanFilterNum = gVal Mod 256
                                If Me.readBuffer(7) = 1 Then
                                    ListViewCan1.Items(3).SubItems(1).Text = gCANSet(Me.readBuffer(7) - 1).CanFilterNum.ToString
                                Else
                                    ListViewCan2.Items(3).SubItems(1).Text = gCANSet(Me.readBuffer(7) - 1).CanFilterNum.ToString
                                End If

                            Case 5
                                gCANSet(Me.readBuffer(7) - 1).TcpMode = gVal Mod 256
                                If Me.readBuffer(7) = 1 Then
                                    ListViewCan1.Items(4).SubItems(1).Text = gCANSet(Me.readBuffer(7) - 1).TcpMode.ToString
                                Else
                                    ListViewCan2.Items(4).SubItems(1).Text = gCANSet(Me.readBuffer(7) - 1).TcpMode.ToString
                                End If

                            Case 6
                                ' Bytes 9 to 12 become a spaced dotted address via Str.
                                gCANSet(Me.readBuffer(7) - 1).RemoteIp = Str(Me.readBuffer(iPos)) & "." & Str(Me.readBuffer(iPos + 1)) & "." & _
                                                          Str(Me.readBuffer(iPos + 2)) & "." & Str(Me.readBuffer(iPos + 3))

                                If Me.readBuffer(7) = 1 Then
                                    ListViewCan1.Items(5).SubItems(1).Text = gCANSet(Me.readBuffer(7) - 1).RemoteIp
                                Else
                                    ListViewCan2.Items(5).SubItems(1).Text = gCANSet(Me.readBuffer(7) - 1).RemoteIp
                                End If
                            Case 7
                                gCANSet(Me.readBuffer(7) - 1).remotePort = gVal Mod 65536
                                If Me.readBuffer(7) = 1 Then
                                    ListViewCan1.Items(6).SubItems(1).Text = gCANSet(Me.readBuffer(7) - 1).remotePort.ToString
                                Else
                                    ListViewCan2.Items(6).SubItems(1).Text = gCANSet(Me.readBuffer(7) - 1).remotePort.ToString
                                End If
                                ' Set on every id 7 reply, so the tree view shows data after the
                                ' first seven parameters.
                                isHaveData = True


                            Case 8
                                ' Same bounds checks as doWithUpload before copying eight filter
                                ' bytes into mBuf.
                                If Me.readBuffer.Length >= 17 AndAlso Me.readBuffer(8) < gCANSet(Me.readBuffer(7) - 1).CanFilter.Length Then
                                    For i = 0 To 7
                                        gCANSet(Me.readBuffer(7) - 1).CanFilter(Me.readBuffer(8)).mBuf(i) = Me.readBuffer(9 + i)
                                    Next
                                End If
                            Case Else
                        End Select
                    End If


                ' Accepted kinds with no effect here.
                Case &H2

                Case &H3


                Case Else
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Focusing the channel 1 list makes panelComm visible, even before any reply has set
    ''' isHaveData.
    ''' </summary>
    Private Sub ListViewCan1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListViewCan1.GotFocus
        panelComm.Visible = True
    End Sub

    ''' <summary>
    ''' The heading text and hiding gpbFilter_V3 happen on every selection. Panel switching happens
    ''' only once isHaveData is True; before that, visibility is left as it was.
    ''' </summary>
    Private Sub TreeViewDevices_AfterSelect(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewDevices.AfterSelect
        labItems.Text = e.Node.Text
        Me.gpbFilter_V3.Visible = False
        If Me.isHaveData = True Then

            ' Node text is compared with mTVDevice1, mTVDevice2 and mTVDevice3 to choose the
            ' network list, channel 1 list or channel 2 list. Any other node hides panelComm.
            Select Case e.Node.Text
                Case Me.mTVDevice1
                    Me.ListViewComm.Visible = True
                    ' Only this branch docks panelComm to fill the form; the channel branches
                    ' leave its docking as previously set.
                    Me.ListViewComm.Dock = DockStyle.Fill
                    Me.ListViewCan1.Visible = False
                    Me.ListViewCan2.Visible = False
                    Me.panelComm.Visible = True
                    Me.panelComm.Dock = DockStyle.Fill

                Case Me.mTVDevice2
                    Me.ListViewComm.Visible = False
                    Me.ListViewCan1.Visible = True
                    Me.ListViewCan2.Visible = False
                    ' Exactly one of the three lists stays visible and fills the panel.
                    Me.ListViewCan1.Dock = DockStyle.Fill
                    Me.panelComm.Visible = True


                Case Me.mTVDevice3
                    Me.ListViewComm.Visible = False
                    Me.ListViewCan1.Visible = False
                    Me.ListViewCan2.Visible = True
                    ' Shows channel 2's list, which doWithUpload fills for replies whose byte 7 is
                    ' 2.
                    Me.ListViewCan2.Dock = DockStyle.Fill
                    Me.panelComm.Visible = True
                Case Else
                    ' Nodes matching none of the three names hide the whole panel.
                    Me.panelComm.Visible = False
            End Select
        End If
    End Sub
End Class
