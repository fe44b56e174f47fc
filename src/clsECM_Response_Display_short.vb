''' <summary>
''' Decodes hex-text frames exchanged with a reader and shows their fields in the form's text boxes
''' and indicators, two hex characters per byte. Each frame is start byte 01, a length byte, the
''' payload and a closing XOR BCC. Setting RequestString parses an outgoing frame and stores its
''' device code, command and raw-data flag. Setting ResponseString then checks the reply's start
''' byte, BCC, status bytes and length, and picks a decoder from the stored device code and command,
''' so a request must be set before its response. Failed checks set pRXError, which colours the
''' received-frame box red or green at the end.
''' </summary>
Public Class clsECM_Response_Display_short

    ' ============================================================ '
    '
    '                           NOTES
    '
    ' ============================================================ '
    ' *** Data are always converted to HexFormat ***
    '
    '
    ' ============================================================ '
    
    ' ============================================================ '
    '
    '               Variablen
    '
    ' ============================================================ '

    Private pDeviceCode As Integer
    ''' <summary>
    ''' Device code and command come only from the last valid request and select the decoder for the
    ''' next response; a request that fails any check leaves the previous values in place.
    ''' </summary>
    Private pDeviceCommand As Integer
    ''' <summary>
    ''' Byte count between the length byte and the BCC, computed by CheckLength from the received
    ''' text.
    ''' </summary>
    Private pResponseLength As Integer
    ''' <summary>
    ''' Cleared at the start of each response decode and set by any failed check; it only drives the
    ''' final colour, since decoding continues after a BCC error.
    ''' </summary>
    Private pRXError As Boolean
    Private pRawDataRequested As Boolean
    ''' <summary>
    ''' Set from status byte 2 by DecodeStatusCodes for each response with a valid start byte; bit
    ''' 80 marks raw data, and bit 10 alongside it marks low bit frequency plus raw data.
    ''' </summary>
    Private pRawDataResponse As Boolean
    Private pLowBitFreqResponse As Boolean

    ' ============================================================ '
    '
    '               Funktionen
    '
    ' ============================================================ '
    Public Overloads WriteOnly Property ResponseString() As String
        Set(ByVal Value As String)
            ' Assigning a response runs the whole decode and display refresh; the setter stores
            ' nothing itself.
            DecodeResponse(Value)
        End Set
    End Property

    Public Overloads WriteOnly Property RequestString() As String
        Set(ByVal Value As String)
            ' Assigning a request only updates the stored device code, command and raw-data flag;
            ' nothing on screen changes.
            DecodeRequest(Value)
        End Set
    End Property

    Private Sub DecodeRequest(ByVal TXString As String)
        ' Fewer than 9 characters cannot hold start, length, two payload bytes and BCC, so such
        ' requests are ignored.
        If Len(TXString) > 8 Then
            If CheckBCC(TXString) Then
                If Mid(TXString, 1, 2) = "01" Then
                    ' The length byte counts the bytes between itself and the BCC, so twice its
                    ' value must equal the character count minus the six characters of start,
                    ' length and BCC. Example: a 12-character request needs a length byte of 03.
                    If (CLng("&h" & Mid(TXString, 3, 2)) * 2) = (Len(TXString) - 6) Then

                        ' Only commands 80, 81 and 82 carry a device byte and a command byte; any
                        ' other command counts as a raw data request and leaves device code and
                        ' command unchanged.
                        If (Mid(TXString, 5, 2) = "80") Or (Mid(TXString, 5, 2) = "81") Or (Mid(TXString, 5, 2) = "82") Then
                            ' Device byte: bit 80 must be clear or the request is ignored, bits 0
                            ' to 5 give the device code (0 to 63), and bit 40 asks for raw data.
                            ' Example: 51 gives device code 11 hex, i.e. 17, with raw data
                            ' requested.
                            If (CLng("&h" & Mid(TXString, 7, 2)) And &H80) = 0 Then
                                pDeviceCode = CLng("&h" & Mid(TXString, 7, 2)) And &H3F
                                If (CLng("&h" & Mid(TXString, 7, 2)) And &H40) Then
                                    pRawDataRequested = True
                                Else
                                    pRawDataRequested = False
                                End If
                                pDeviceCommand = CLng("&h" & Mid(TXString, 9, 2))
                            End If
                        Else
                            pRawDataRequested = True
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Private Function CheckBCC(ByVal ProtocolString As String) As Boolean

        Dim BCCSum As Integer = 0
        Dim Counter, BCCByte As Integer

        ' XORs every byte after the start byte up to, but not including, the last pair. Example:
        ' 01 02 0A 0B xx gives 02 Xor 0A Xor 0B = 03, so the frame passes only if xx is 03.
        For Counter = 3 To Len(ProtocolString) - 2 Step 2
            BCCSum = BCCSum Xor Utility.HexToByte(Mid(ProtocolString, Counter, 2))
        Next Counter
        ' The last two characters are the transmitted BCC, compared numerically with the XOR sum.
        BCCByte = CLng("&h" & Mid(ProtocolString, Len(ProtocolString) - 1, 2))
        If BCCByte = BCCSum Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Runs its checks in a fixed order: reset the display, start byte, BCC, status bytes, then a
    ''' raw data decoder, a device decoder chosen by the stored device code, or a status-only length
    ''' check. Every step reads the frame back from TextBox_RX_from_Reader, so that box is filled
    ''' first.
    ''' </summary>
    Private Sub DecodeResponse(ByVal RXString As String)

        ' ====================================================== '
        '
        ' Formular initalisierung
        '
        ' ====================================================== '
        TextBox_Data1.Visible = False
        Help_Data1.Visible = False
        TextBox_Data2.Visible = False
        Help_Data2.Visible = False
        TextBox_Data3.Visible = False
        Help_Data3.Visible = False
        TextBox_SelectionStatus.Text = ""

        TextBox_RX_from_Reader.Text = RXString

        pRXError = False

        ' ====================================================== '
        '
        ' Startbyte testen
        '
        ' ====================================================== '
        If Mid(TextBox_RX_from_Reader.Text, 1, 2) = "01" Then
            Indicator_Startbyte.Text = "Start Byte Ok"
            Indicator_Startbyte.BackColor = Color.LightGreen
        Else
            Indicator_Startbyte.Text = "Start Byte Error"
            Indicator_Startbyte.BackColor = Color.Tomato
            ' A wrong start byte stops all further checks, so the BCC, status and length
            ' indicators keep what they showed for the previous frame.
            pRXError = True
        End If

        ' CheckRXBCC sets pRXError but does not stop decoding, so a frame with a bad BCC is still
        ' decoded and only shown red.
        If pRXError = False Then

            ' ====================================================== '
            '
            ' BCC auf Empfangsdaten prüfen
            '
            ' ====================================================== '
            CheckRXBCC()


            ' ====================================================== '
            '
            ' Decodierung der Statusbytes
            '
            ' ====================================================== '
            If DecodeStatusCodes() Then
                ' The raw data paths take any length from their fixed bytes on, as long as the
                ' length byte counts it.
                If pRawDataResponse Then
                    ' The raw data flags come from status byte 2 and take precedence over the
                    ' device code from the request.
                    If pLowBitFreqResponse Then
                        TextBox_SelectionStatus.Text = "Low Bit Freq. + Raw Data"
                        DecodeLowBitFreq_RAW()
                    Else
                        TextBox_SelectionStatus.Text = "Raw Data"
                        DecodeRAW()
                    End If
                Else
                    ' An unknown device code leaves length and data unchecked; only the selection
                    ' status reports it.
                    Select Case pDeviceCode
                        Case 0
                            DecodeRO()
                        Case 1
                            DecodeRW()
                        Case 17
                            DecodeRW() ' <- Spezielle Behandlung für den STM Fehler
                        Case 2
                            DecodeMPT()
                        Case 3
                            DecodeHDXplus()
                        Case 7
                            DecodePaLFI()
                        Case Else
                            TextBox_SelectionStatus.Text = "Unknown Device Code"
                    End Select
                End If
            Else
                ' When status byte 1 is anything but 00 or 08, the reply must hold only the two
                ' status bytes: a length byte of 02 and 10 characters in all.
                CheckLength(2)
            End If
        End If

        ' ====================================================== '
        '
        ' Hintergrundfarbe auf Grün oder Rot setzen
        '
        ' ====================================================== '
        If pRXError Then
            TextBox_RX_from_Reader.BackColor = Color.Tomato
        Else
            TextBox_RX_from_Reader.BackColor = Color.LightGreen
        End If

    End Sub

    Private Sub CheckRXBCC()
        Dim BCCSum As Integer = 0
        Dim Counter As Integer

        ' Bereich Startbyte und BCC abfackeln:
        For Counter = 3 To Len(TextBox_RX_from_Reader.Text) - 2 Step 2
            BCCSum = BCCSum Xor Utility.HexToByte(Mid(TextBox_RX_from_Reader.Text, Counter, 2))
        Next Counter
        ' The sum is formatted with Utility.DecToHex, and characters 3 to 4 of that text are
        ' compared as strings with the frame's last two characters, so the match depends on that
        ' format, including letter case.
        If Mid(Utility.DecToHex(BCCSum), 3, 2) <> Mid(TextBox_RX_from_Reader.Text, Len(TextBox_RX_from_Reader.Text) - 1, 2) Then
            Indicator_BCC.Text = "BCC Error"
            Indicator_BCC.BackColor = Color.Tomato
            pRXError = True
        Else
            Indicator_BCC.Text = "BCC Ok"
            Indicator_BCC.BackColor = Color.LightGreen
        End If

    End Sub

    Private Sub DecodeRAW()
        ' Example: 14 characters give 14 \ 2 - 3 = 4 expected bytes. This always equals the
        ' computed count for an even length, so the check fails only on an odd length, a wrong
        ' length byte, or fewer than 2 bytes, where Math.Max forces 2. The data are characters 9
        ' to 12.
        If CheckLength(Math.Max(Len(TextBox_RX_from_Reader.Text) \ 2 - 3, 2)) Then Exit Sub
        DispData1(Mid(TextBox_RX_from_Reader.Text, 9, Len(TextBox_RX_from_Reader.Text) - 10), "Raw Data (LSB...MSB)")
    End Sub

    Private Sub DecodeLowBitFreq_RAW()
        ' Needs at least 5 bytes: two status bytes and a three-byte frequency. Example: 22
        ' characters give 8 bytes, with the frequency at characters 9 to 14 and raw data at 15 to
        ' 20 before the BCC.
        If CheckLength(Math.Max(Len(TextBox_RX_from_Reader.Text) \ 2 - 3, 5)) Then Exit Sub
        ' The six frequency characters are read as one hex number, first pair most significant,
        ' and the number is shown as its decimal text.
        DispData1(CLng("&h" & Mid(TextBox_RX_from_Reader.Text, 9, 6)), "Hz Low Bit Frequency")
        DispData2(Mid(TextBox_RX_from_Reader.Text, 15, Len(TextBox_RX_from_Reader.Text) - 16), "Raw Data (LSB...MSB)")
    End Sub
    Private Sub DecodeRO()

        Select Case pDeviceCommand
            Case &H0
                ' 12 bytes are two status bytes, a 2-byte CRC at characters 9 to 12 and an 8-byte
                ' ID at characters 13 to 28.
                If CheckLength(&HC) Then Exit Sub
                ' Status byte 1 can only be 00 or 08 here, since other values skip the device
                ' decoders, so converting its text as a decimal number still yields bit 8, the
                ' data CRC error, which marks the CRC box red.
                If (TextBox_Status1.Text And &H8) Then
                    TextBox_Data1.BackColor = Color.Tomato
                Else
                    TextBox_Data1.BackColor = SystemColors.Window
                End If
                DispData1(Mid(TextBox_RX_from_Reader.Text, 9, &H4), "CRC")
                DispData2(Mid(TextBox_RX_from_Reader.Text, &HD, &H10), "ID")

            Case Else
                TextBox_SelectionStatus.Text = "Unknown Command for selected Device"
        End Select

    End Sub

    Private Sub DecodeRW()

        Select Case pDeviceCommand
            ' Commands 00 and 15 return CRC and ID in the same layout as DecodeRO.
            Case &H0, &H15
                If CheckLength(&HC) Then Exit Sub
                If (TextBox_Status1.Text And &H8) Then
                    TextBox_Data1.BackColor = Color.Tomato
                Else
                    TextBox_Data1.BackColor = SystemColors.Window
                End If
                DispData1(Mid(TextBox_RX_from_Reader.Text, 9, &H4), "CRC")
                DispData2(Mid(TextBox_RX_from_Reader.Text, &HD, &H10), "ID")

            Case &H11

                ' 12 bytes are the two status bytes plus 10 data bytes, shown as 20 characters
                ' from character 9.
                If CheckLength(&HC) Then Exit Sub
                DispData1(Mid(TextBox_RX_from_Reader.Text, 9, &H14), "Data 80 Bits")

            Case Else
                TextBox_SelectionStatus.Text = "Unknown Command for selected Device"
        End Select

    End Sub

    Private Sub DecodeMPT()

        Select Case pDeviceCommand
            Case &H0, &H1, &H11, &H15, &H20
                ' 13 bytes: two status bytes, 10 data bytes at characters 9 to 28, and one address
                ' byte at characters 29 to 30.
                If CheckLength(&HD) Then Exit Sub
                DispData1(Mid(TextBox_RX_from_Reader.Text, 9, &H14), "Data 80 Bits")
                DispData2(Mid(TextBox_RX_from_Reader.Text, &H1D, &H2), "Read Address")

            Case Else
                TextBox_SelectionStatus.Text = "Unknown Command for selected Device"
        End Select

    End Sub

    Private Sub DecodeHDXplus()

        Select Case pDeviceCommand
            Case &H0
                If CheckLength(&HC) Then Exit Sub
                If (TextBox_Status1.Text And &H8) Then
                    TextBox_Data1.BackColor = Color.Tomato
                Else
                    TextBox_Data1.BackColor = SystemColors.Window
                End If
                If (TextBox_Status1.Text And &H8) Then
                    TextBox_Data1.BackColor = Color.Tomato
                Else
                    TextBox_Data1.BackColor = SystemColors.Window
                End If
                DispData1(Mid(TextBox_RX_from_Reader.Text, 9, 4), "CRC")
                DispData2(Mid(TextBox_RX_from_Reader.Text, 13, 16), "ID")

            Case &H1, &H2
                ' Each length in this decoder is two status bytes plus the data shown; here 4 data
                ' bytes make 8 characters.
                If CheckLength(&H6) Then Exit Sub
                DispData1(Mid(TextBox_RX_from_Reader.Text, 9, 8), "Data 32 Bits")

            Case &H3, &H4
                ' Two 4-byte blocks follow each other at characters 9 and 17.
                If CheckLength(&HA) Then Exit Sub
                DispData1(Mid(TextBox_RX_from_Reader.Text, 9, 8), "Data First Block (32 Bits)")
                DispData2(Mid(TextBox_RX_from_Reader.Text, 17, 8), "Data Second Block (32 Bits)")

            Case &H5
                ' A 6-byte UID, shown as 12 characters.
                If CheckLength(&H8) Then Exit Sub
                DispData1(Mid(TextBox_RX_from_Reader.Text, 9, &HC), "UID")

            Case &H6, &H16
                If CheckLength(&H4) Then Exit Sub
                DispData1(Mid(TextBox_RX_from_Reader.Text, 9, &H2), "Config Byte 1")
                DispData2(Mid(TextBox_RX_from_Reader.Text, &HB, &H2), "Config Byte 2")

            Case &H11, &H12, &H13, &H14, &H20, &H22
                ' These commands return only the two status bytes, so only the length is checked.
                If CheckLength(&H2) Then Exit Sub

            Case &H17
                If CheckLength(&HC) Then Exit Sub
                If (TextBox_Status1.Text And &H8) Then
                    TextBox_Data1.BackColor = Color.Tomato
                Else
                    TextBox_Data1.BackColor = SystemColors.Window
                End If
                DispData1(Mid(TextBox_RX_from_Reader.Text, &H9, &H4), "CRC")
                DispData2(Mid(TextBox_RX_from_Reader.Text, &HD, &H10), "ID")

            Case &H19
                ' One trim byte follows the status bytes.
                If CheckLength(&H3) Then Exit Sub
                DispData1(Mid(TextBox_RX_from_Reader.Text, &H9, &H2), "Trimm Value")

            Case &H18
                If CheckLength(&HC) Then Exit Sub
                DispData1(Mid(TextBox_RX_from_Reader.Text, &H9, &H14), "Data 80 Bits")

            Case Else
                TextBox_SelectionStatus.Text = "Unknown Command for selected Device"

        End Select

    End Sub

    Private Sub DecodePaLFI()

        Select Case pDeviceCommand
            Case &H1, &H2, &H11, &H12, &H20, &H22, &H23, &H24, &H35
                ' Two status bytes plus 6 data bytes, shown as 12 characters.
                If CheckLength(&H8) Then Exit Sub
                DispData1(Mid(TextBox_RX_from_Reader.Text, &H9, 12), "Data 48 Bits")
            Case &H33
                If CheckLength(3) Then Exit Sub
                DispData1(Mid(TextBox_RX_from_Reader.Text, &H9, &H2), "Data 8 Bits")
            Case &H34
                ' Status bytes only; nothing to display.
                If CheckLength(2) Then Exit Sub
            Case Else
                TextBox_SelectionStatus.Text = "Unknown Command for selected Device"
        End Select

    End Sub

    ''' <summary>
    ''' Reads status byte 1 from characters 5 to 6 and status byte 2 from characters 7 to 8, writes
    ''' their descriptions and sets the raw data flags from byte 2. Returns True only when byte 1 is
    ''' 00 or 08, the values that let a decoder run.
    ''' </summary>
    Private Function DecodeStatusCodes() As Boolean
        Dim Status1, Status2 As Integer
        Dim StatusOk As Boolean

        StatusOk = True

        TextBox_Status1_Description.Text = ""
        TextBox_Status2_Description.Text = ""
        TextBox_Status1.Text = Mid(TextBox_RX_from_Reader.Text, 5, 2)
        ' A pair that is not valid hex, as in a too-short frame, counts as 0 and so passes as OK.
        Try
            Status1 = CLng("&h" & TextBox_Status1.Text)
        Catch
            Status1 = 0
        End Try
        Select Case Status1
            Case &H0
            Case &H8
            Case Else
                StatusOk = False
        End Select

        TextBox_Status2.Text = Mid(TextBox_RX_from_Reader.Text, 7, 2)
        Try
            Status2 = CLng("&h" & TextBox_Status2.Text)
        Catch
            Status2 = 0
        End Try

        ' Bit 01 selects the meaning of the other bits: set means a host to reader error, clear
        ' means tag side errors. Example: 0B gives Host to Reader Protocol Error; Unknown Command;
        ' Parameter Error.
        If Status1 And &H1 Then
            Status1Description("Host to Reader Protocol Error")
            If (Status1 And &H2) Then Status1Description("Unknown Command")
            If (Status1 And &H4) Then Status1Description("Unknown Device")
            If (Status1 And &H8) Then Status1Description("Parameter Error")
        Else
            ' 80 matches only as the whole byte, so 80 combined with another bit gives no such
            ' text.
            If Status1 = &H80 Then Status1Description("Tag Status Message available")
            If (Status1 And &H2) Then Status1Description("Wrong Startbyte detected")
            If (Status1 And &H4) Then Status1Description("Tag to Reader Protocol Error")
            If (Status1 And &H8) Then Status1Description("Data CRC Error")
            If (Status1 And &H10) Then Status1Description("Frame CRC (BCC) Error")
            If (Status1 And &H20) Then Status1Description("No Startbyte detected")
        End If

        ' Bit 80 of status byte 2 overrides the error table below. With bit 10 also set, the first
        ' text is replaced rather than appended, so 90 shows only the low bit frequency text.
        If (Status2 And &H80) Then
            pRawDataResponse = True
            pLowBitFreqResponse = False
            Status2Description("Raw Data Response")
            If (Status2 And &H10) Then
                pLowBitFreqResponse = True
                TextBox_Status2_Description.Text = ""
                Status2Description("Low Bit Freq. + Raw Data Response")
            End If
        Else
            pRawDataResponse = False
            pLowBitFreqResponse = False
            ' Without bit 80 the whole byte is looked up, and several codes share a text.
            Select Case Status2
                Case &H0
                    Status2Description("No Error")

                Case &H1
                    Status2Description("Read locked page")

                Case &H2
                    Status2Description("Page not available")

                Case &H11
                    Status2Description("Page is locked")

                Case &H12
                    Status2Description("Page not available")

                Case &H13
                    Status2Description("Programming not successful")

                Case &H14
                    Status2Description("Prog. not successful (Fieldstrength to low)")

                Case &H21
                    Status2Description("Page is locked")

                Case &H22
                    Status2Description("Page not available")

                Case &H23
                    Status2Description("Locking not successful (unreliable)")

                Case &H24
                    Status2Description("Locking not succesful (Fieldstrength to low)")

                Case Else
                    Status2Description("Unknown or RFU")

            End Select

        End If
        Return StatusOk
    End Function

    ''' <summary>
    ''' Returns True on an error, so callers exit when it is True; on error it also sets pRXError,
    ''' the selection status and the length indicator. To pass, the character count must be even,
    ''' and the computed byte count must equal both Length and the length byte.
    ''' </summary>
    Private Function CheckLength(ByVal Length As Integer) As Boolean

        ' Counts the bytes between the length byte and the BCC, which are the two status bytes
        ' plus the data. Example: 30 hex chars is 15 bytes, minus start, length and BCC, giving 12
        ' (&HC). An odd count of chars is no whole frame.
        pResponseLength = (Len(TextBox_RX_from_Reader.Text) / 2) - 3
        If (Length <> pResponseLength) Or (Len(TextBox_RX_from_Reader.Text) Mod 2 = 1) Or (pResponseLength <> CLng("&h" & Mid(TextBox_RX_from_Reader.Text, 3, 2))) Then
            TextBox_SelectionStatus.Text = "Response length error"
            Indicator_LengthByte.Text = "Length Byte Error"
            Indicator_LengthByte.BackColor = Color.Tomato
            pRXError = True
            Return True
        Else
            Indicator_LengthByte.Text = "Length Byte Ok"
            Indicator_LengthByte.BackColor = Color.LightGreen
            Return False
        End If

    End Function

    ''' <summary>
    ''' Shows one labelled value. The DispData routines differ only in which controls they fill, and
    ''' fields not filled stay hidden after the reset in DecodeResponse.
    ''' </summary>
    Private Sub DispData1(ByVal Data As String, ByVal Help As String)
        Help_Data1.Visible = True
        Help_Data1.Text = Help
        TextBox_Data1.Visible = True
        TextBox_Data1.Text = Data
    End Sub
    Private Sub DispData2(ByVal Data As String, ByVal Help As String)
        Help_Data2.Visible = True
        Help_Data2.Text = Help
        TextBox_Data2.Visible = True
        TextBox_Data2.Text = Data
    End Sub
    
    Private Sub DispData3(ByVal Data As String, ByVal Help As String)
        Help_Data3.Visible = True
        Help_Data3.Text = Help
        TextBox_Data3.Visible = True
        TextBox_Data3.Text = Data
    End Sub

    ''' <summary>
    ''' Appends with a "; " separator so each set bit adds its own text; DecodeStatusCodes clears
    ''' the box first for each frame.
    ''' </summary>
    Private Sub Status1Description(ByVal Description As String)
        If Len(TextBox_Status1_Description.Text) = 0 Then
            TextBox_Status1_Description.Text = Description
        Else
            TextBox_Status1_Description.Text = TextBox_Status1_Description.Text + "; " + Description
        End If
    End Sub

    Private Sub Status2Description(ByVal Description As String)
        If Len(TextBox_Status2_Description.Text) = 0 Then
            TextBox_Status2_Description.Text = Description
        Else
            TextBox_Status2_Description.Text = TextBox_Status2_Description.Text + "; " + Description
        End If
    End Sub

End Class
