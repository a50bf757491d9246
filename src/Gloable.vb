''' <summary>
''' Holds the program's shared settings and helper routines for talking to a CAN device. Startup
''' shows a connect dialog, stores the chosen IP and opens the same main form for either recognised
''' device type. gDeviceType is read there but never assigned in this module, so it must already be
''' set when the dialog returns. The module also looks up INI values by reading a whole file and
''' then searching a section for a key. It checks received frames with a CRC-16 and validates or
''' converts decimal and hex text.
''' </summary>
Module Gloable
    Public gDeviceType As String
    Public gDeviceIP As String
    Public gComNum As Integer
    Public gDeviceName As String
    Public gVER As String
    Public GUI As String = "zh"

    Private Function ReadFile(ByVal mFileName As String) As String
        Dim reader As New IO.StreamReader(mFileName, System.Text.Encoding.Default)
        ReadFile = reader.ReadToEnd()
        reader.Close()
    End Function
    Private Function ReadIniFile(ByVal fileName As String) As String
        If IO.File.Exists(fileName) Then
            Return Gloable.ReadFile(fileName)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Returns "" in three cases: the file is missing, the file is empty, or the key is absent.
    ''' Callers cannot tell these cases apart.
    ''' </summary>
    Public Function ReadINI(ByVal fileName As String, ByVal mItem As String, ByVal mContent As String) As String
        Dim mStr As String = ""
        mStr = ReadIniFile(fileName)
        If mStr <> "" Then
            Return ReadFromString(mStr, mItem, mContent)
        End If
        Return ""
    End Function


    ''' <summary>
    ''' Section and key are matched case-insensitively against an upper-cased copy of the text. The
    ''' value is cut from the original text, so its case is kept.
    ''' </summary>
    Private Function ReadFromString(ByVal rStr As String, ByVal mItem As String, ByVal mContent As String) As String
        Dim pNum As Integer, iP As Integer
        Dim tStr As String
        Dim tmp() As String
        Dim CRLF(3) As Char
        CRLF(0) = Chr(32)
        CRLF(1) = Chr(10)
        CRLF(2) = Chr(13)
        CRLF(3) = Chr(9)

        tStr = rStr
        rStr = rStr.ToUpper
        mItem = mItem.ToUpper
        mContent = mContent.ToUpper
        pNum = rStr.IndexOf("[" & mItem & "]")
        If pNum < 0 Then
            Return ""
        End If
        ' Splits from the section header onward, so element 0 is the header line itself and the
        ' loop starts at 1.
        tmp = tStr.Substring(pNum).Split(CType(vbLf, Char))
        For iP = 1 To UBound(tmp)
            ' Strips spaces, tabs, CR and LF, so CRLF files and indented lines still match.
            tmp(iP) = tmp(iP).Trim(CRLF)
            ' Reaching the next section header ends the search for this key.
            If tmp(iP).StartsWith("[") = True Then
                Return ""
            End If
            rStr = tmp(iP).ToUpper
            ' The key must be followed directly by "=", so "Port = 502" does not match key "port",
            ' while "Port=502" returns "502".
            If rStr.StartsWith(mContent & "=") = True Then

                Return tmp(iP).Substring(mContent.Length + 1)
            End If
        Next
        Return ""
    End Function
    ''' <summary>
    ''' If the dialog is cancelled, or the device type is neither listed value, no form is started.
    ''' </summary>
    Sub main()
        If dlgConnect.ShowDialog = Windows.Forms.DialogResult.OK Then
            gDeviceIP = dlgConnect.ipAddress
            Select Case gDeviceType
                Case "CANNet"
                    Dim mForm As New FrmCANet
                    Application.Run(mForm)

                Case "CANWifi"
                    Dim mFormWf As New FrmCANet
                    Application.Run(mFormWf)

                Case Else
            End Select

        End If
    End Sub

    ''' <summary>
    ''' Computes a bitwise CRC-16 with initial value 0xFFFF and reflected polynomial 0xA001, which
    ''' is split across the XORs A0 (high byte) and 01 (low byte). This is the Modbus CRC.
    ''' </summary>
    Public Function CRC16(ByRef indata() As Byte, ByVal datalen As Integer) As UInt16
        Dim CRCL As Byte = &HFFS, CRCH As Byte = &HFFS
        Dim i As Integer, j, H, L As Byte
        For i = 0 To datalen - 1
            CRCL = CByte(CRCL Xor indata(i))
            j = 0
            Do
                H = CRCH : L = CRCL
                CRCH = CByte(CRCH \ &H2) : CRCL = CByte(CRCL \ &H2)
                If (H And &H1) = &H1 Then CRCL = CByte(CRCL Xor &H80)
                If (L And &H1) = &H1 Then
                    CRCH = CByte(CRCH Xor &HA0) : CRCL = CByte(CRCL Xor &H1)
                End If
                j = j + 1
            Loop While j <= 7
        Next
        Return (CRCH * &H100 + CRCL)
    End Function

    ''' <summary>
    ''' Returns 1 only when byte 0 is 0x01, the last byte is 0x1B and the two bytes before it hold,
    ''' high byte first, the CRC of all bytes before them. For mLen 10, the CRC covers bytes 0–6 and
    ''' is compared with bytes 7 and 8.
    ''' </summary>
    Public Function CHKPage(ByVal mbuf() As Byte, ByVal mLen As Integer) As Integer
        Dim crc As Integer
        crc = CRC16(mbuf, mLen - 3)
        If ((mbuf(0) = &H1) And (mbuf(mLen - 1) = &H1B)) Then
            If ((mbuf(mLen - 3) * &H100 + mbuf(mLen - 2)) = crc) Then
                CHKPage = 1
            Else
                CHKPage = 0
            End If
        Else
            CHKPage = 0
        End If

    End Function

    ''' <summary>
    ''' Accepts only one or two hex digits after trimming. Only upper-case A–F count, so "ff" is
    ''' rejected. Empty input returns False.
    ''' </summary>
    Public Function CHKdat(ByVal v As String) As Boolean
        Dim d As String = Trim(v)
        Dim x As String
        If d.Length = 1 Then
            If (Asc(d) >= &H30 And Asc(d) <= &H39) Or (Asc(d) >= &H41 And Asc(d) <= &H46) Then
                Return True
            Else
                Return False
            End If
        ElseIf d.Length = 2 Then
            x = Mid(d, 1, 1)
            If (Asc(x) >= &H30 And Asc(x) <= &H39) Or (Asc(x) >= &H41 And Asc(x) <= &H46) Then
                x = Mid(d, 2, 1)
                If (Asc(x) >= &H30 And Asc(x) <= &H39) Or (Asc(x) >= &H41 And Asc(x) <= &H46) Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' True only for non-empty strings made entirely of ASCII digits. Signs, spaces and decimal
    ''' points fail.
    ''' </summary>
    Public Function chkNum(ByVal v As String) As Boolean
        If v.Length > 0 Then
            Dim i As Integer
            For i = 1 To v.Length
                If Asc(Mid(v, i, 1)) < &H30 Or Asc(Mid(v, i, 1)) > &H39 Then
                    Return False
                End If
            Next
        Else
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Sums each digit times 16 to the power of its position from the right, so "1A" gives
    ''' 16+10=26. Any other character counts as 0 but still takes a place, so "1G" gives 16.
    ''' </summary>
    Public Function HexToDec(ByVal value As String) As Integer
        value = value.ToUpper
        Dim total As Integer = 0
        For i As Integer = 0 To value.Length - 1
            Dim mInt As Integer = 0
            Select Case value.Chars(i)
                Case "0" To "9"
                    mInt = Val(value(i))
                Case "A"
                    mInt = 10
                Case "B"
                    mInt = 11
                Case "C"
                    mInt = 12
                Case "D"
                    mInt = 13
                Case "E"
                    mInt = 14
                Case "F"
                    mInt = 15
            End Select
            total += mInt * 16 ^ (value.Length - 1 - i)
        Next
        Return (total)
    End Function
End Module
