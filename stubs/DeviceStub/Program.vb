' A stand-in for the CAN-to-Ethernet / CAN-to-WiFi converter device, not its firmware: just
' enough of the device's TCP protocol on port 22080 for EtherCanConfig to run on this machine.
' It keeps the device's settings in memory, answers reads from them, stores what is written, and
' puts a firmware image together from the chunks it is sent. It prints a line for each frame.
'
' Command line, each part optional:
'   --address 127.0.0.1   the address to listen on
'   --model 0             0 wired, 1 WiFi
'   --mode 2              2 configuration, 1 firmware update
'   --version 4,0,1,0     the four version bytes
'   --sn SN202612001      the serial number, 11 characters
'   --image FILE          where the firmware image received is written
Module Program
    Const PORT As Integer = 22080
    Dim address As String = "127.0.0.1"
    Dim model As Integer = 0
    Dim mode As Integer = 2
    Dim version() As Byte = {4, 0, 1, 0}
    Dim serialNumber As String = "SN202612001"
    Dim imagePath As String = ""
    ' Items by channel, para and filter index; channel 0 holds the network items (com 13 and 12),
    ' channels 1 and 2 the CAN items (com 10 and 2).
    Dim settings As New Dictionary(Of Integer, Byte())
    Dim image(1048575) As Byte
    Dim imageLength As Integer
    Dim settingsLock As New Object

    Sub Main(ByVal args() As String)
        For i As Integer = 0 To args.Length - 2 Step 2
            Select Case args(i)
                Case "--address" : address = args(i + 1)
                Case "--model" : model = CInt(args(i + 1))
                Case "--mode" : mode = CInt(args(i + 1))
                Case "--version" : version = Array.ConvertAll(args(i + 1).Split(","c), Function(s) CByte(s))
                Case "--sn" : serialNumber = args(i + 1)
                Case "--image" : imagePath = args(i + 1)
            End Select
        Next
        InitSettings()
        Dim listener As New TcpListener(IPAddress.Parse(address), PORT)
        listener.Start()
        Console.WriteLine("device stand-in: model {0}, mode {1}, version {2}, SN {3}, listening on {4}:{5}",
                          model, mode, String.Join(",", version), serialNumber, address, PORT)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Console.WriteLine("connection from {0}", client.Client.RemoteEndPoint)
            Dim t As New Thread(AddressOf Serve)
            t.IsBackground = True
            t.Start(client)
        Loop
    End Sub

    Sub InitSettings()
        Dim ip() As Byte = IPAddress.Parse(address).GetAddressBytes()
        Dim gateway() As Byte = {ip(0), ip(1), ip(2), 254}
        Dim mask() As Byte = {255, 255, 255, 0}
        If model = 0 Then
            Store(0, 1, 0, ip)
            Store(0, 2, 0, gateway)
            Store(0, 3, 0, mask)
        Else
            ' One item holds IP, gateway, mask and DNS, then the DHCP switch.
            Store(0, 1, 0, Concat(ip, gateway, mask, gateway, {0}))
            Store(0, 2, 0, Text("Workshop"))      ' WiFi SSID
            Store(0, 3, 0, {3})                   ' key type WPA2
            Store(0, 4, 0, Text("12345678"))      ' key
            Store(0, 5, 0, {2})                   ' WiFi mode: station
            Store(0, 6, 0, Text("Office"))        ' AP SSID
            Store(0, 7, 0, Text("87654321"))      ' AP key
            Store(0, 8, 0, {1})                   ' data mode
        End If
        For ch As Integer = 1 To 2
            Store(ch, 1, 0, Number(If(ch = 1, 3, 12)))  ' CAN baud index: 500K, 20K
            Store(ch, 2, 0, Number(4000 + ch))    ' TCP port
            Store(ch, 3, 0, Number(0))            ' CAN mode
            Store(ch, 4, 0, Number(2))            ' filter count
            Store(ch, 5, 0, Number(1))            ' TCP mode: server
            Store(ch, 6, 0, {ip(0), ip(1), ip(2), CByte(99 + ch)})
            Store(ch, 7, 0, Number(8000 + ch))
            ' UDP IP2..IP4 (para 22, 38, 54) and Port2..Port4 (para 23, 39, 55) of version 501
            For pair As Integer = 1 To 3
                Store(ch, 6 + 16 * pair, 0, {ip(0), ip(1), ip(2), CByte(100 + 10 * ch + pair)})
                Store(ch, 7 + 16 * pair, 0, Number(8000 + 10 * ch + pair))
            Next
            Store(ch, 8, 0, Filter(&H100 * ch, &H100 * ch + &HFF, False))
            Store(ch, 8, 1, Filter(&H18FF0000 + ch, &H18FFFF00 + ch, True))
        Next
    End Sub

    Sub Serve(ByVal state As Object)
        Dim client As TcpClient = CType(state, TcpClient)
        Dim stream As NetworkStream = client.GetStream()
        Dim pending As New List(Of Byte)
        Dim buf(4095) As Byte
        Try
            Do
                Dim n As Integer = stream.Read(buf, 0, buf.Length)
                If n = 0 Then Exit Do
                For i As Integer = 0 To n - 1
                    pending.Add(buf(i))
                Next
                Do
                    Dim length As Integer = FrameLength(pending)
                    If length < 0 Then
                        Console.WriteLine("unknown bytes dropped: {0}", HexText(pending.ToArray(), 0, pending.Count))
                        pending.Clear()
                    End If
                    If length <= 0 OrElse pending.Count < length Then Exit Do
                    Dim frame() As Byte = pending.GetRange(0, length).ToArray()
                    pending.RemoveRange(0, length)
                    Dim answer() As Byte
                    SyncLock settingsLock
                        answer = Handle(frame)
                    End SyncLock
                    If answer IsNot Nothing Then stream.Write(answer, 0, answer.Length)
                Loop
            Loop
        Catch ex As IOException
        End Try
        client.Close()
        Console.WriteLine("connection closed")
    End Sub

    ' The length of the frame that the bytes received start with, 0 while too few have come to
    ' tell, -1 for a first byte that starts no frame.
    Function FrameLength(ByVal b As List(Of Byte)) As Integer
        If b.Count < 2 Then Return 0
        Select Case b(0)
            Case &H10
                If b.Count < 7 Then Return 0
                If b(5) = 12 Then Return 9 + ItemSize(0, b(6))
                If b(5) = 2 Then Return 9 + ItemSize(1, b(6))
                Return 13
            Case &HA
                If b(1) <> 2 Then Return 10
                If model = 0 Then Return 133
                If b.Count < 8 Then Return 0
                Return 8 + b(6) + b(7) * 256
            Case &HAA
                Return 2 + b(1)
        End Select
        Return -1
    End Function

    Function Handle(ByVal f() As Byte) As Byte()
        Select Case f(0)
            Case &H10
                Return HandleConfig(f)
            Case &HA
                Return HandleFirmware(f)
            Case Else
                Console.WriteLine("test frame {0}: echoed", HexText(f, 0, f.Length))
                Return f
        End Select
    End Function

    Function HandleConfig(ByVal f() As Byte) As Byte()
        Dim com As Byte = f(5), para As Byte = f(6), ch As Byte = f(7), idx As Byte = f(8)
        Dim answer() As Byte = f
        Select Case com
            Case 20     ' mode byte: the model in the high nibble, the mode in the low one
                answer = Header(f, 13)
                answer(6) = CByte(model * 16 + mode)
            Case &H15   ' serial number in bytes 7..17
                answer = Header(f, 18)
                Text(serialNumber, 11).CopyTo(answer, 7)
            Case 4      ' version
                answer = Header(f, 13)
                version.CopyTo(answer, 9)
            Case 13, 10 ' reads
                Dim data() As Byte = Lookup(If(com = 13, 0, ch), para, idx)
                answer = Header(f, 9 + data.Length)
                data.CopyTo(answer, 9)
            Case 12, 2  ' writes; an answer echoes the frame
                Store(If(com = 12, 0, ch), para, idx, f, 9)
        End Select
        Console.WriteLine("com {0} para {1} ch {2} idx {3} payload {4} answer {5}", com, para, ch, idx,
                          HexText(f, 9, f.Length - 9), HexText(answer, 9, answer.Length - 9))
        Return answer
    End Function

    Function HandleFirmware(ByVal f() As Byte) As Byte()
        Dim answer(15) As Byte
        answer(0) = &HA
        answer(1) = f(1)
        Select Case f(1)
            Case 1
                imageLength = 0
                Console.WriteLine("firmware start, length field {0}", BitConverter.ToInt32(f, 2))
            Case 2
                Dim addr, length, start As Integer
                If model = 0 Then
                    addr = BitConverter.ToUInt16(f, 2) : length = f(4) : start = 5
                Else
                    addr = BitConverter.ToInt32(f, 2) : length = BitConverter.ToUInt16(f, 6) : start = 8
                End If
                Array.Copy(f, start, image, addr, length)
                imageLength = Math.Max(imageLength, addr + length)
                Console.WriteLine("firmware chunk at {0}, {1} bytes", addr, length)
                If model = 0 Then Return Nothing
            Case 3
                Dim final As Integer = If(model = 0, BitConverter.ToUInt16(f, 2), BitConverter.ToInt32(f, 2))
                Console.WriteLine("firmware end at {0}: image of {1} bytes", final, imageLength)
                If imagePath <> "" Then
                    Dim whole(imageLength - 1) As Byte
                    Array.Copy(image, whole, imageLength)
                    File.WriteAllBytes(imagePath, whole)
                    Console.WriteLine("image written to {0}", imagePath)
                End If
            Case 4
                Text(serialNumber, 11).CopyTo(answer, 5)
                Console.WriteLine("firmware serial number read")
        End Select
        Return answer
    End Function

    ' The payload size of an item, the same for its read answer and its write.
    Function ItemSize(ByVal ch As Integer, ByVal para As Integer) As Integer
        If ch = 0 And model = 1 Then
            Select Case para
                Case 1 : Return 17
                Case 2, 4, 6, 7 : Return 20
            End Select
        End If
        If ch > 0 And para = 8 Then Return 8
        Return 4
    End Function

    Function Key(ByVal ch As Integer, ByVal para As Integer, ByVal idx As Integer) As Integer
        Return ch * 65536 + para * 256 + idx
    End Function

    Sub Store(ByVal ch As Integer, ByVal para As Integer, ByVal idx As Integer, ByVal data() As Byte, Optional ByVal start As Integer = 0)
        Dim item(ItemSize(ch, para) - 1) As Byte
        Array.Copy(data, start, item, 0, Math.Min(data.Length - start, item.Length))
        settings(Key(ch, para, idx)) = item
    End Sub

    Function Lookup(ByVal ch As Integer, ByVal para As Integer, ByVal idx As Integer) As Byte()
        Dim item() As Byte = Nothing
        If settings.TryGetValue(Key(ch, para, idx), item) Then Return item
        Return New Byte(ItemSize(ch, para) - 1) {}
    End Function

    Function Header(ByVal f() As Byte, ByVal length As Integer) As Byte()
        Dim answer(length - 1) As Byte
        Array.Copy(f, answer, 9)
        Return answer
    End Function

    Function Number(ByVal n As Integer) As Byte()
        Return BitConverter.GetBytes(n)
    End Function

    Function Text(ByVal s As String, Optional ByVal size As Integer = 20) As Byte()
        Dim t(size - 1) As Byte
        System.Text.Encoding.ASCII.GetBytes(s, 0, Math.Min(s.Length, size), t, 0)
        Return t
    End Function

    ' Start and end ID little-endian, 0x40 in the top byte of each for an extended ID.
    Function Filter(ByVal startId As Integer, ByVal endId As Integer, ByVal extended As Boolean) As Byte()
        Dim f() As Byte = Concat(Number(startId), Number(endId))
        If extended Then
            f(3) = f(3) Or CByte(&H40)
            f(7) = f(7) Or CByte(&H40)
        End If
        Return f
    End Function

    Function Concat(ByVal ParamArray parts()() As Byte) As Byte()
        Dim all As New List(Of Byte)
        For Each part As Byte() In parts
            all.AddRange(part)
        Next
        Return all.ToArray()
    End Function

    Function HexText(ByVal b() As Byte, ByVal start As Integer, ByVal count As Integer) As String
        If count <= 0 Then Return "-"
        Return BitConverter.ToString(b, start, count).Replace("-", " ")
    End Function
End Module
