' Drives the form's shared parameter editor for three list views: network and Wi-Fi settings, CAN
' channel 1 and CAN channel 2. Picking a row copies its name and value into labComName and
' txtComEdit and shows a help caption. The caption is chosen by the row name, by Gloable.GUI for
' the language, and for some rows by the version string Gloable.gVER. Whatever is typed in
' txtComEdit flows back into column 1 of the selected rows in the visible lists, and rows whose
' text changes are coloured with UpdateColor. For the CAN filter row, on any version other than
' "302", a filter group box refreshed for the channel is shown instead of the plain editor.
Imports System.Net
Imports System.Net.Sockets


Partial Public Class FrmCANet
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each selected row is handled in turn: its name (column 0) and value (column 1) are copied,
    ''' then a caption is picked. With several rows selected, the last one processed decides what
    ''' the panel shows. A name matching no Case leaves labCaption with the text the previous row
    ''' set.
    ''' </summary>
    Private Sub ListViewCan1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListViewCan1.SelectedIndexChanged
        For Each lvi As ListViewItem In ListViewCan1.SelectedItems
            labComName.Text = lvi.SubItems(0).Text
            ' Assigning the value raises txtComEdit_TextChanged, which copies this text into the
            ' selected rows of every visible list. With a single selected row, old and new text
            ' are equal, so that row is not recoloured.
            txtComEdit.Text = lvi.SubItems(1).Text
            panelComm.Visible = True
            ' Each row first resets to the plain editor with the filter group hidden. Only the Can
            ' Filter branch below turns the group back on, so moving from a filter row to any
            ' other row restores the normal panel.
            gpbFilter_V3.Visible = False

            ' Captions are keyed on the literal display name in column 0, so renaming a row means
            ' updating the matching Case string as well. Gloable.GUI equal to "zh" gives Chinese
            ' text; any other value gives English.
            Select Case labComName.Text
                Case "Tcp Port"
                    If Gloable.GUI = "zh" Then
                        labCaption.Text = "设置Tcp Server模式的tcp端口号,Can1默认值：4001"
                    Else
                        labCaption.Text = "Set Tcp Server port,Can1 default is: 4001"
                    End If
                Case "Can Baud"
                    If Gloable.GUI = "zh" Then
                        ' Chr(13) & Chr(10) is a CR LF pair that breaks the label, so the baud
                        ' table wraps onto a second line.
                        labCaption.Text = "设置Can波特率，0=1000K,1=840k,2=700k,3=500k,4=400k,5=250k,6=200,7=125,8=100," & Chr(13) & Chr(10) & "9=80k,10=50k,11=40k,12=20k,13=10k,14=5k,其它自定义波特率输入自定义数据"
                    Else
                        labCaption.Text = "Set Can baudrate，0=1000K,1=840k,2=700k,3=500k,4=400k,5=250k,6=200,7=125,8=100," & Chr(13) & Chr(10) & "9=80k,10=50k,11=40k,12=20k,13=10k,14=5k,Or input custerm calculate data"
                    End If
                Case "Can Mode"
                    ' The Can Mode row is described as a heartbeat switch only when Gloable.gVER
                    ' is exactly "601". Every other version string gets the generic work-mode
                    ' caption.
                    If Gloable.gVER = "601" Then
                        If Gloable.GUI = "zh" Then
                            labCaption.Text = "设置Can1通道心跳模式，默认:0，0向以太网端发送心跳；1不发送"
                        Else
                            labCaption.Text = "Set Can1 send heartbeat,default:0,0 sends heartbeat to Ethernet terminal; 1 do not send"
                        End If
                    Else
                        If Gloable.GUI = "zh" Then
                            labCaption.Text = "设置Can1工作模式，默认:0"
                        Else
                            labCaption.Text = "Set Can1 work mode,default =0"
                        End If
                    End If
                Case "Can Filter"
                    ' Only version "302" keeps the single filter value edited through txtComEdit.
                    ' Every other version string takes the grouped-filter path below.
                    If Gloable.gVER = "302" Then
                        If Gloable.GUI = "zh" Then
                            labCaption.Text = "设置Can滤波，默认：0 表示接收所以数据 "
                        Else
                            labCaption.Text = "Set Can filter,default=0,is recive all data"
                        End If
                    Else

                        ''V3版本
                        panelComm.Visible = False
                        ' Hiding panelComm must come after the unconditional Visible = True at the
                        ' top of the loop, or the plain editor would stay shown beside the filter
                        ' group.
                        gpbFilter_V3.Visible = True

                        ' labFilterCH records which channel the filter group is editing: "0" here
                        ' for the Can1 list, "1" in the Can2 handler. It matches the index passed
                        ' to refresh_Filter_View.
                        labFilterCH.Text = "0"

                        ' The same channel index makes the group show this channel's filter
                        ' entries. labCaption is not touched on this path, so it keeps the
                        ' previous row's text.
                        refresh_Filter_View(0)

                        If Gloable.GUI = "zh" Then
                            labFilter.Text = "设置Can滤波 最大12组，默认：0 表示接收所有数据 "
                        Else
                            labFilter.Text = "Set Can filter max group 12,default=0,is recive all data"
                        End If
                    End If
                Case "Tcp Mode"
                    If Gloable.GUI = "zh" Then
                        labCaption.Text = "设置TCP工作模式，1=TCP Server模式，2=TCP Client模式，3=Udp模式 "
                    Else
                        labCaption.Text = "Set Tcp work mode,1=tcp server,2=tcp client,3=udp"
                    End If
                ' The address and port rows only receive captions here. Nothing parses the typed
                ' text, and txtComEdit_TextChanged stores it into the row as it stands.
                Case "Remote IP"
                    If Gloable.GUI = "zh" Then
                        labCaption.Text = "设置目标主机IP地址，该设置只有在Tcp Client模式和Udp模式才有效 "
                    Else
                        labCaption.Text = "Set remote ip address,Only can set it at tcp client mode and udp mode"
                    End If
                Case "Remote Port"
                    If Gloable.GUI = "zh" Then
                        labCaption.Text = "设置目标主机的端口号，该设置只有在Tcp Client模式和Udp模式才有效，Can1默认值8001 "
                    Else
                        labCaption.Text = "Set remote ip port,Onle can set it at tcp client mode and udp mode,can1 default port is 8001"
                    End If
                Case "UDP IP2"
                    If Gloable.GUI = "zh" Then
                        labCaption.Text = "设置UDP模式目标主机IP2地址，该设置只有在Udp模式才有效"
                    Else
                        labCaption.Text = "Set  UDP mode remote ip2 address,Only can set it at udp mode"
                    End If
                Case "UDP Port2"
                    If Gloable.GUI = "zh" Then
                        labCaption.Text = "设置UDP模式目标主机端口号2，该设置只有Udp模式才有效，默认：0 表示不启用 "
                    Else
                        labCaption.Text = "Set UDP remote port2,Onle can set it at udp mode,  default： 0 means not enabled"
                    End If
                Case "UDP IP3"
                    If Gloable.GUI = "zh" Then
                        labCaption.Text = "设置UDP模式目标主机IP3地址，该设置只有在Udp模式才有效"
                    Else
                        labCaption.Text = "Set UDP remote ip3 address,Only can set it at udp mode"
                    End If
                Case "UDP Port3"
                    If Gloable.GUI = "zh" Then
                        labCaption.Text = "设置UDP模式目标主机端口号3，该设置只有Udp模式才有效，默认：0 表示不启用 "
                    Else
                        labCaption.Text = "Set UDP remote port3,Onle can set it at udp mode,  default： 0 means not enabled"
                    End If
                Case "UDP IP4"
                    If Gloable.GUI = "zh" Then
                        labCaption.Text = "设置UDP模式目标主机IP4地址，该设置只有在Udp模式才有效"
                    Else
                        labCaption.Text = "Set UDP remote ip4 address,Only can set it at udp mode"
                    End If
                Case "UDP Port4"
                    If Gloable.GUI = "zh" Then
                        labCaption.Text = "设置UDP模式目标主机端口号4，该设置只有Udp模式才有效，默认：0 表示不启用 "
                    Else
                        labCaption.Text = "Set UDP remote port4,Onle can set it at udp mode,  default： 0 means not enabled"
                    End If
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Shows the editor as soon as the network list gains focus, before any row is picked. The
    ''' panel can therefore appear still holding the name and value of an earlier row.
    ''' </summary>
    Private Sub ListViewComm_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListViewComm.GotFocus
        panelComm.Visible = True
    End Sub

    ''' <summary>
    ''' Like the CAN lists, this handler shows panelComm for the picked row; the visibility of
    ''' gpbFilter_V3 is left unchanged.
    ''' </summary>
    Private Sub ListViewComm_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListViewComm.SelectedIndexChanged
        ' Follows the same pattern as the CAN handlers: copy name and value, then pick the caption
        ' by exact name match. None of these captions depends on Gloable.gVER, and unmatched names
        ' keep the earlier caption.
        For Each lvi As ListViewItem In ListViewComm.SelectedItems
            labComName.Text = lvi.SubItems(0).Text
            txtComEdit.Text = lvi.SubItems(1).Text
            panelComm.Visible = True
            Select Case labComName.Text
                Case "IP Address"
                    If Gloable.GUI = "zh" Then
                        labCaption.Text = "设置Ip地址，系统默认值：192.168.1.11 "
                    Else
                        labCaption.Text = "Set ip address,default is:192.168.1.11"
                    End If
                Case "GateWay"
                    If Gloable.GUI = "zh" Then
                        labCaption.Text = "设置网关，系统默认值：192.168.1.1 "
                    Else
                        labCaption.Text = "Set gateway ,default is:192.168.1.1"
                    End If
                Case "Subnet Mask"
                    If Gloable.GUI = "zh" Then
                        labCaption.Text = "设置子网掩码，默认：255.255.255.0 "
                    Else
                        labCaption.Text = "Set netmask,default is :255.255.255.0"
                    End If
                Case "DNS"
                    If Gloable.GUI = "zh" Then
                        labCaption.Text = "设置DNS，默认：0.0.0.0 "
                    Else
                        labCaption.Text = "Set DNS ,default is :0.0.0.0"
                    End If
                Case "Enable DHCP"
                    If Gloable.GUI = "zh" Then
                        labCaption.Text = "是否使用DHCP,0=不启用，1=启用，默认=0 "
                    Else
                        labCaption.Text = "Is or not enable DHCP,0=Disable,1=Eable"
                    End If
                ''Wifi
                Case "Wifi SSID"
                    ' The Wi-Fi rows share this handler and the text box with the wired network
                    ' rows. Their length limits are only stated in the caption and are not checked
                    ' here.
                    If Gloable.GUI = "zh" Then
                        labCaption.Text = "设置Wifi名称，最长20个字符 "
                    Else
                        labCaption.Text = "Set wifi name,max length 20 chars"
                    End If
                Case "Key Type"
                    If Gloable.GUI = "zh" Then
                        labCaption.Text = "设置加密模式，可选参数0=KEY_NONE, 1=KEY_WEP,2=KEY_WPA,3=KEY_WPA2 "
                    Else
                        labCaption.Text = "Set wifi encryption type,0=KEY_NONE, 1=KEY_WEP,2=KEY_WPA,3=KEY_WPA2"
                    End If
                Case "Key"
                    If Gloable.GUI = "zh" Then
                        labCaption.Text = "设置密码，长度8个字符"
                    Else
                        labCaption.Text = "Set passwrod ,length =8 chars"
                    End If
                Case "Wifi Mode"
                    If Gloable.GUI = "zh" Then
                        labCaption.Text = "设置Wifi工作模式，1=AP模式，2=Client（station）模式"
                    Else
                        labCaption.Text = "Set wifi work mode,1=AP mode,2=Station mode"
                    End If
                Case "Connect AP SSID"
                    If Gloable.GUI = "zh" Then
                        labCaption.Text = "设置在Client模式下，要连接的AP名称，最长20个字符 "
                    Else
                        labCaption.Text = "Set at client mode ,connect AP name,max length 20 chars"
                    End If
                Case "Connect AP Key"
                    If Gloable.GUI = "zh" Then
                        labCaption.Text = "设置在Client模式下，要连接的AP密码，8个字节长度 "
                    Else
                        labCaption.Text = "Set at client mode,connect AP password ,length 8 chars"
                    End If
                Case "Data Mode"
                    If Gloable.GUI = "zh" Then
                        ' This caption also uses a CR LF pair, so the description of the
                        ' compatible format falls onto a second line.
                        labCaption.Text = "设置数据传输格式，1=GCAN普通格式，2=兼容格式 " & Chr(13) & Chr(10) & "兼容格式增加了0xFF 0xFD的开始帧标识和校验，具体格式请参照说明书 "
                    Else
                        labCaption.Text = "Set data format,1=DRADEDOR format,2=normal format" & Chr(13) & Chr(10) & " normal format is add 0xff 0xfd ,is start and end sign,detailed info please read specification"
                    End If
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Pushes the text box content back into column 1 of the selected rows. It runs both when the
    ''' user types and when a selection handler loads a value.
    ''' </summary>
    Private Sub txtComEdit_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtComEdit.TextChanged
        Dim lvlist As ListView.SelectedListViewItemCollection = ListViewComm.SelectedItems
        Dim lvi As ListViewItem

        ' The three lists are checked independently by Visible. Every visible list with a
        ' selection takes the same text, while a hidden list is skipped even if it still has
        ' selected rows.
        If ListViewComm.Visible = True Then
            lvlist = ListViewComm.SelectedItems
            For Each lvi In lvlist
                ' The old value is captured before the write so a real change can be told from
                ' re-writing the same text. For example, loading "4001" into a row already holding
                ' "4001" leaves its colour alone, while typing "4002" marks it with UpdateColor.
                Dim input As String = lvi.SubItems(1).Text
                lvi.SubItems(1).Text = txtComEdit.Text
                If input <> lvi.SubItems(1).Text Then
                    ' This handler only sets the colour and never clears it. A row typed back to
                    ' its earlier value therefore stays marked.
                    lvi.BackColor = UpdateColor
                End If
            Next
        End If

        ' Same old/new comparison as the network block. Keep all three blocks in step when
        ' changing how edits are marked.
        If ListViewCan1.Visible = True Then
            lvlist = ListViewCan1.SelectedItems
            For Each lvi In lvlist
                Dim input As String = lvi.SubItems(1).Text
                lvi.SubItems(1).Text = txtComEdit.Text
                If input <> lvi.SubItems(1).Text Then
                    lvi.BackColor = UpdateColor
                End If
            Next
        End If

        ' Third copy of the write-back for the channel 2 list, again guarded only by that list's
        ' visibility.
        If ListViewCan2.Visible = True Then
            lvlist = ListViewCan2.SelectedItems
            For Each lvi In lvlist
                Dim input As String = lvi.SubItems(1).Text
                lvi.SubItems(1).Text = txtComEdit.Text
                If input <> lvi.SubItems(1).Text Then
                    lvi.BackColor = UpdateColor
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' As for the network list, focusing the Can2 list shows the editor before any row is selected.
    ''' </summary>
    Private Sub ListViewCan2_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListViewCan2.GotFocus
        panelComm.Visible = True
    End Sub

    ''' <summary>
    ''' Mirrors the Can1 handler for channel 2. Apart from texts naming Can2 and its default ports,
    ''' the filter path uses channel index 1 instead of 0.
    ''' </summary>
    Private Sub ListViewCan2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListViewCan2.SelectedIndexChanged
        For Each lvi As ListViewItem In ListViewCan2.SelectedItems
            labComName.Text = lvi.SubItems(0).Text
            txtComEdit.Text = lvi.SubItems(1).Text
            panelComm.Visible = True
            gpbFilter_V3.Visible = False

            ' The Can1 and Can2 lists use the same row names, so both handlers must carry
            ' identical Case strings for a row to get its caption.
            Select Case labComName.Text
                Case "Tcp Port"
                    If Gloable.GUI = "zh" Then
                        labCaption.Text = "设置Tcp Server模式的tcp端口号,Can2默认值：4002"
                    Else
                        labCaption.Text = "Set Tcp Server port,Can2 default is: 4002"
                    End If
                Case "Can Baud"
                    If Gloable.GUI = "zh" Then
                        labCaption.Text = "设置Can2波特率，0=1000K,1=800k,2=700k,3=500k,4=400k,5=250k,6=200,7=125,8=100," & Chr(13) & Chr(10) & "9=80k,10=50k,11=40k,12=20k,13=10k,14=5k,其它自定义波特率输入自定义数据"
                    Else
                        labCaption.Text = "Set Can2 baudrate，0=1000K,1=800k,2=700k,3=500k,4=400k,5=250k,6=200,7=125,8=100," & Chr(13) & Chr(10) & "9=80k,10=50k,11=40k,12=20k,13=10k,14=5k,Or input custerm calculate data"
                    End If
                Case "Can Mode"
                    ' The version check for the Can Mode caption is the same "601" comparison as
                    ' in the Can1 handler.
                    If Gloable.gVER = "601" Then
                        If Gloable.GUI = "zh" Then
                            labCaption.Text = "设置Can2通道心跳模式，默认:0，0向以太网端发送心跳；1不发送"
                        Else
                            labCaption.Text = "Set Can2 sends heartbeat,default:0,0 sends heartbeat to Ethernet terminal; 1 do not send"
                        End If
                    Else
                        If Gloable.GUI = "zh" Then
                            labCaption.Text = "设置Can2工作模式，默认:0"
                        Else
                            labCaption.Text = "Set Can2 work mode,default =0"
                        End If
                    End If
                Case "Can Filter"
                    If Gloable.gVER = "302" Then
                        If Gloable.GUI = "zh" Then
                            labCaption.Text = "设置Can滤波，默认：0 表示接收所以数据 "
                        Else
                            labCaption.Text = "Set Can filter,default=0,is recive all data"
                        End If
                    Else

                        ' The same ordering rule applies here: this must follow the
                        ' panelComm.Visible = True set at the top of the loop.
                        panelComm.Visible = False
                        gpbFilter_V3.Visible = True
                        ' labFilterCH "1" and refresh_Filter_View(1) must agree, so the group
                        ' edits and displays channel 2's filter entries.
                        labFilterCH.Text = "1"
                        refresh_Filter_View(1)

                        If Gloable.GUI = "zh" Then
                            labFilter.Text = "设置Can滤波 最大12组，默认：0 表示接收所有数据 "
                        Else
                            labFilter.Text = "Set Can filter max group 12,default=0,is recive all data"
                        End If
                    End If
                Case "Tcp Mode"
                    If Gloable.GUI = "zh" Then
                        labCaption.Text = "设置TCP工作模式，1=TCP Server模式，2=TCP Client模式，3=Udp模式"
                    Else
                        labCaption.Text = "Set Tcp work mode,1=tcp server,2=tcp client,3=udp"
                    End If
                Case "Remote IP"
                    If Gloable.GUI = "zh" Then
                        labCaption.Text = "设置目标主机IP地址，该设置只有在Tcp Client模式和Udp模式才有效 "
                    Else
                        labCaption.Text = "Set remote ip address,Only can set it at tcp client mode and udp mode"
                    End If
                Case "Remote Port"
                    If Gloable.GUI = "zh" Then
                        labCaption.Text = "设置目标主机的端口号，该设置只有在Tcp Client模式和Udp模式才有效，Can2默认值8002 "
                    Else
                        labCaption.Text = "Set remote ip port,Onle can set it at tcp client mode and udp mode,can2 default port is 8002"
                    End If
                Case "UDP IP2"
                    If Gloable.GUI = "zh" Then
                        labCaption.Text = "设置UDP模式目标主机IP2地址，该设置只有在Udp模式才有效"
                    Else
                        labCaption.Text = "Set  UDP mode remote ip2 address,Only can set it at udp mode"
                    End If
                Case "UDP Port2"
                    If Gloable.GUI = "zh" Then
                        labCaption.Text = "设置UDP模式目标主机端口号2，该设置只有Udp模式才有效，默认：0 表示不启用 "
                    Else
                        labCaption.Text = "Set UDP remote port2,Onle can set it at udp mode,  default： 0 means not enabled"
                    End If
                Case "UDP IP3"
                    If Gloable.GUI = "zh" Then
                        labCaption.Text = "设置UDP模式目标主机IP3地址，该设置只有在Udp模式才有效"
                    Else
                        labCaption.Text = "Set UDP remote ip3 address,Only can set it at udp mode"
                    End If
                Case "UDP Port3"
                    If Gloable.GUI = "zh" Then
                        labCaption.Text = "设置UDP模式目标主机端口号3，该设置只有Udp模式才有效，默认：0 表示不启用 "
                    Else
                        labCaption.Text = "Set UDP remote port3,Onle can set it at udp mode,  default： 0 means not enabled"
                    End If
                Case "UDP IP4"
                    If Gloable.GUI = "zh" Then
                        labCaption.Text = "设置UDP模式目标主机IP4地址，该设置只有在Udp模式才有效"
                    Else
                        labCaption.Text = "Set UDP remote ip4 address,Only can set it at udp mode"
                    End If
                Case "UDP Port4"
                    If Gloable.GUI = "zh" Then
                        labCaption.Text = "设置UDP模式目标主机端口号4，该设置只有Udp模式才有效，默认：0 表示不启用 "
                    Else
                        labCaption.Text = "Set UDP remote port4,Onle can set it at udp mode,  default： 0 means not enabled"
                    End If
            End Select
        Next
    End Sub

End Class
