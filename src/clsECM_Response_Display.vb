''' <summary>
''' Decodes hex-text frames of a reader protocol and shows their parts in the class's text boxes and
''' indicators. Setting RequestString checks a host request and keeps its device code and command.
''' Setting ResponseString decodes a reply, and the layout it expects depends on the device code and
''' command kept from the last accepted request, so the request has to be set first. The reply path
''' reads the status bytes first; these choose raw-data decoding, a per-device decoder, or a
''' status-only length check. Every check that fails sets pRXError, and that flag decides the final
''' color of the reply box.
''' </summary>
Public Class clsECM_Response_Display

#Region "PrivateVariables"

    ''' <summary>
    ''' Low six bits of the device byte from the last accepted request (0 to 63); DecodeResponse
    ''' uses it to pick the decoder. It keeps its old value when a request is rejected.
    ''' </summary>
    Private pDeviceCode As Integer
    ''' <summary>
    ''' Command byte from the last accepted request; each device decoder uses it to choose the reply
    ''' layout.
    ''' </summary>
    Private pDeviceCommand As Integer
    ''' <summary>
    ''' Byte count between the length byte and the BCC, as last computed by CheckLength.
    ''' </summary>
    Private pResponseLength As Integer

    ''' <summary>
    ''' Cleared at the start of each DecodeResponse; the start-byte check, CheckRXBCC and
    ''' CheckLength can set it.
    ''' </summary>
    Private pRXError As Boolean
    ''' <summary>
    ''' Set from bit 6 (value 64) of the device byte of an accepted request.
    ''' </summary>
    Private pRawDataRequested As Boolean
    ''' <summary>
    ''' Set by DecodeStatusCodes when status byte 2 has bit 7 set; it takes priority over the device
    ''' code when choosing a decoder.
    ''' </summary>
    Private pRawDataResponse As Boolean
    Private pLowBitFreqResponse As Boolean

#End Region

#Region "Properties"
    ''' <summary>
    ''' Setting the property decodes and displays the reply at once; the string itself is not
    ''' stored.
    ''' </summary>
    Public WriteOnly Property ResponseString() As String
        Set(ByVal value As String)
            Call DecodeResponse(value)
        End Set
    End Property

    ''' <summary>
    ''' Updates the device code and command only when the frame passes every check in DecodeRequest.
    ''' </summary>
    Public WriteOnly Property RequestString() As String
        Set(ByVal value As String)
            Call DecodeRequest(value)
        End Set
    End Property
#End Region

    Private Sub DecodeRequest(ByVal TXString As String)

        ' The frame must pass several checks: more than 8 characters, a matching BCC, start byte
        ' 01, and a length byte whose doubled value equals the total length minus 6 (start, length
        ' and BCC). The third byte must be 80, 81 or 82, and bit 7 of the device byte must be
        ' clear. Example: 010380010 0BB, written without the space, is 12 characters; the length
        ' byte 03 gives 6, which equals 12 - 6.
        If (Len(TXString) > 8 AndAlso CheckBCC(TXString) AndAlso Mid(TXString, 1, 2) = "01" AndAlso _
            CLng("&h" & Mid(TXString, 3, 2)) * 2 = Len(TXString) - 6 AndAlso _
            (Mid(TXString, 5, 2) = "80" Or Mid(TXString, 5, 2) = "81" Or Mid(TXString, 5, 2) = "82") AndAlso _
            (CLng("&h" & Mid(TXString, 7, 2)) And 128) = 0) _
        Then

            ' Masking with 63 keeps bits 0 to 5, so the device byte 41 gives device code 01.
            pDeviceCode = CLng("&h" & Mid(TXString, 7, 2)) And 63
            TextBox_Selected_Device.Text = Hex(pDeviceCode).PadLeft(2, "0"c)
            If (CLng("&h" & Mid(TXString, 7, 2)) And 64) Then
                pRawDataRequested = True
            Else
                pRawDataRequested = False
            End If

            ' The command is the fifth byte, at characters 9 and 10.
            pDeviceCommand = CLng("&h" & Mid(TXString, 9, 2))
            TextBox_Selected_Command.Text = Hex(pDeviceCommand).PadLeft(2, "0"c)

        End If

    End Sub

    ''' <summary>
    ''' XORs every byte from the length byte up to, but not including, the last byte, then compares
    ''' the result with the last byte as a number. Example: for a 12-character frame the loop reads
    ''' from positions 3, 5, 7 and 9; the start byte and the BCC are not included.
    ''' </summary>
    Private Function CheckBCC(ByVal ProtocolString As String) As Boolean

        Dim BCCSum As Integer
        Dim BCC As Integer
        Dim Counter As Integer

        BCCSum = 0

        For Counter = 3 To Len(ProtocolString) - 2 Step 2
            BCCSum = BCCSum Xor Utility.HexToByte(Mid(ProtocolString, Counter, 2))
        Next

        BCC = CLng("&h" & Mid(ProtocolString, Len(ProtocolString) - 1, 2))

        If BCC = BCCSum Then Return True Else Return False

    End Function

    ''' <summary>
    ''' Hides all data fields first, so a reply only shows the fields its own decoder fills in.
    ''' </summary>
    Private Sub DecodeResponse(ByVal RXString As String)

        TextBox_Data1.Visible = False
        Help_Data1.Visible = False
        TextBox_Data2.Visible = False
        Help_Data2.Visible = False
        TextBox_Data3.Visible = False
        Help_Data3.Visible = False
        TextBox_SelectionStatus.Text = ""

        ' All later steps read the reply from this text box, not from the parameter.
        TextBox_RX_from_Reader.Text = RXString

        pRXError = False

        ' A wrong start byte skips every other check. The BCC, length and status boxes then keep
        ' what the previous reply put there.
        If Mid(TextBox_RX_from_Reader.Text, 1, 2) = "01" Then
            Indicator_Startbyte.Text = "Start Byte Ok"
            Indicator_Startbyte.BackColor = Color.LightGreen
        Else
            Indicator_Startbyte.Text = "Start Byte Error"
            Indicator_Startbyte.BackColor = Color.Tomato
            pRXError = True
        End If

        If pRXError = False Then

            ' A BCC mismatch only sets the flag; decoding still goes on.
            Call CheckRXBCC()

            ' Returns True only when status byte 1 is zero. Otherwise the reply must hold nothing
            ' but the two status bytes, so CheckLength(2) expects length byte 02 and 10 characters
            ' in all.
            If (DecodeStatusCodes()) Then

                If pRawDataResponse Then

                    If (pLowBitFreqResponse) Then
                        TextBox_SelectionStatus.Text = "Low Bit Freq. + Raw Data"
                        Call DecodeLowBitFreq_RAW()
                    Else
                        TextBox_SelectionStatus.Text = "Raw Data"
                        Call DecodeRAW()
                    End If

                Else

                    ' Codes 1 and 17 share the RW layout; every code not listed here, and codes 4,
                    ' 6 and 8 to 16, only report an unknown device.
                    Select Case pDeviceCode
                        Case 0
                            Call DecodeRO()
                        Case 1
                            Call DecodeRW()
                        Case 17
                            Call DecodeRW()
                        Case 2
                            Call DecodeMPT()
                        Case 3
                            Call DecodeHDXplus()
                        Case 7
                            Call DecodePaLFI()
                        Case 4, 6, 8, 10, 11, 12, 13, 14, 15, 16
                            TextBox_SelectionStatus.Text = "Unknown Device Code"
                        Case Else
                            TextBox_SelectionStatus.Text = "Unknown Device Code"

                    End Select
                End If

            Else

                Call CheckLength(2)

            End If
        End If

        If pRXError Then
            TextBox_RX_from_Reader.BackColor = Color.Tomato
        Else
            TextBox_RX_from_Reader.BackColor = Color.LightGreen
        End If

    End Sub

    ''' <summary>
    ''' Uses the same XOR range as CheckBCC, but compares as text: characters 3 and 4 of
    ''' Utility.DecToHex's result against the reply's last two characters.
    ''' </summary>
    Private Sub CheckRXBCC()

        Dim BCCSum As Integer
        Dim Counter As Integer

        BCCSum = 0

        For Counter = 3 To Len(TextBox_RX_from_Reader.Text) - 2 Step 2
            BCCSum = BCCSum Xor Utility.HexToByte(Mid(TextBox_RX_from_Reader.Text, Counter, 2))
        Next

        If (Mid(Utility.DecToHex(BCCSum), 3, 2) <> _
            (Mid(TextBox_RX_from_Reader.Text, Len(TextBox_RX_from_Reader.Text) - 1, 2))) Then

            Indicator_BCC.Text = "BCC Error"
            Indicator_BCC.BackColor = Color.Tomato
            pRXError = True

        Else
            Indicator_BCC.Text = "BCC Ok"
            Indicator_BCC.BackColor = Color.LightGreen

        End If

    End Sub

    Private Sub DecodeRAW()
        ' Skips start, length and both status bytes (8 characters) and drops the 2 BCC characters.
        ' Any number of raw bytes may follow the status bytes.
        If CheckLength(Math.Max(Len(TextBox_RX_from_Reader.Text) \ 2 - 3, 2)) Then Exit Sub
        Call DispData1(Mid(TextBox_RX_from_Reader.Text, 9, Len(TextBox_RX_from_Reader.Text) - 10), "Raw Data (LSB...MSB)")

    End Sub

    Private Sub DecodeLowBitFreq_RAW()
        ' The first three data bytes are shown as a decimal number; the raw data starts after them
        ' at character 15, any number of bytes.
        If CheckLength(Math.Max(Len(TextBox_RX_from_Reader.Text) \ 2 - 3, 5)) Then Exit Sub
        Call DispData1(CStr(CLng("&h" & Mid(TextBox_RX_from_Reader.Text, 9, 6))), "Low Bit Frequency")
        Call DispData2(Mid(TextBox_RX_from_Reader.Text, 15, Len(TextBox_RX_from_Reader.Text) - 16), "Raw Data (LSB...MSB)")

    End Sub

    ''' <summary>
    ''' Command 0 expects 12 bytes: 2 status bytes, a 2-byte CRC at characters 9 to 12 and an 8-byte
    ''' ID at characters 13 to 28, making 30 characters in all.
    ''' </summary>
    Private Sub DecodeRO()

        Select Case pDeviceCommand

            Case 0
                If (CheckLength(12)) Then
                    Exit Sub
                End If
                ' Value 8 in status 1 is the bit that DecodeStatusCodes describes as a data CRC
                ' error; when it is set, the CRC field is shown in red.
                If (CLng(TextBox_Status1.Text) And 8) Then
                    TextBox_Data1.BackColor = Color.Tomato
                Else
                    TextBox_Data1.BackColor = SystemColors.Window
                End If

                Call DispData1(Mid(TextBox_RX_from_Reader.Text, 9, 4), "CRC")
                Call DispData2(Mid(TextBox_RX_from_Reader.Text, 13, 16), "ID")

            Case Else
                TextBox_SelectionStatus.Text = "Unknown Command for selected Device"

        End Select
    End Sub

    ''' <summary>
    ''' Commands 0 and 21 use the same CRC and ID layout as DecodeRO. Command 17 carries 10 data
    ''' bytes (20 characters) after the 2 status bytes, which also makes 12.
    ''' </summary>
    Private Sub DecodeRW()

        Select Case pDeviceCommand

            Case 0, 21
                If (CheckLength(12)) Then
                    Exit Sub
                End If

                If (CLng(TextBox_Status1.Text) And 8) Then
                    TextBox_Data1.BackColor = Color.Tomato
                Else
                    TextBox_Data1.BackColor = SystemColors.Window
                End If

                Call DispData1(Mid(TextBox_RX_from_Reader.Text, 9, 4), "CRC")
                Call DispData2(Mid(TextBox_RX_from_Reader.Text, 13, 16), "ID")

            Case 17
                If (CheckLength(12)) Then
                    Exit Sub
                End If

                Call DispData1(Mid(TextBox_RX_from_Reader.Text, 9, 20), "Data 80 Bits")

            Case Else
                TextBox_SelectionStatus.Text = "Unknown Command for selected Device"

        End Select

    End Sub

    ''' <summary>
    ''' Every listed command expects 13 bytes: 2 status bytes, 10 data bytes at characters 9 to 28,
    ''' and 1 address byte at characters 29 and 30.
    ''' </summary>
    Private Sub DecodeMPT()

        Select Case pDeviceCommand

            Case 0, 1, 17, 21, 32
                If (CheckLength(13)) Then
                    Exit Sub
                End If

                Call DispData1(Mid(TextBox_RX_from_Reader.Text, 9, 20), "Data 80 Bits")
                Call DispData2(Mid(TextBox_RX_from_Reader.Text, 29, 2), "Read Address")

            Case Else
                TextBox_SelectionStatus.Text = "Unknown Command for selected Device"

        End Select
    End Sub

    ''' <summary>
    ''' Each expected length is 2 status bytes plus the data bytes. For example, 6 is 2 + 4 bytes
    ''' (32 bits, 8 characters), 10 is 2 + 8 bytes (two blocks), and 8 is 2 + 6 bytes (a
    ''' 12-character UID).
    ''' </summary>
    Private Sub DecodeHDXplus()

        Select Case pDeviceCommand

            Case 0
                If CheckLength(12) Then
                    Exit Sub
                End If
                If (CLng(TextBox_Status1.Text) And 8) Then
                    TextBox_Data1.BackColor = Color.Tomato
                Else
                    TextBox_Data1.BackColor = SystemColors.Window
                End If
                Call DispData1(Mid(TextBox_RX_from_Reader.Text, 9, 4), "CRC")
                Call DispData2(Mid(TextBox_RX_from_Reader.Text, 13, 16), "ID")
            Case 1, 2
                If CheckLength(6) Then
                    Exit Sub
                End If
                Call DispData1(Mid(TextBox_RX_from_Reader.Text, 9, 8), "Data 32 Bits")
            Case 3, 4
                If CheckLength(10) Then
                    Exit Sub
                End If
                Call DispData1(Mid(TextBox_RX_from_Reader.Text, 9, 8), "Data First Block (32 Bits)")
                Call DispData2(Mid(TextBox_RX_from_Reader.Text, 17, 8), "Data Second Block (32 Bits)")
            Case 5
                If CheckLength(8) Then
                    Exit Sub
                End If
                Call DispData1(Mid(TextBox_RX_from_Reader.Text, 9, 12), "UID")
            ' These commands return only the status bytes, so only the length indicator changes.
            Case 17, 18, 19, 20, 32, 34
                If CheckLength(2) Then
                    Exit Sub
                End If
            Case 6, 22
                If CheckLength(4) Then
                    Exit Sub
                End If
                Call DispData1(Mid(TextBox_RX_from_Reader.Text, 9, 2), "Config Byte 1")
                Call DispData2(Mid(TextBox_RX_from_Reader.Text, 11, 2), "Config Byte 2")
            Case 23
                If CheckLength(12) Then
                    Exit Sub
                End If
                If (CLng(TextBox_Status1.Text) And 8) Then
                    TextBox_Data1.BackColor = Color.Tomato
                Else
                    TextBox_Data1.BackColor = SystemColors.Window
                End If
                Call DispData1(Mid(TextBox_RX_from_Reader.Text, 9, 4), "CRC")
                Call DispData2(Mid(TextBox_RX_from_Reader.Text, 13, 16), "ID")
            Case 25
                If CheckLength(3) Then
                    Exit Sub
                End If
                Call DispData1(Mid(TextBox_RX_from_Reader.Text, 9, 2), "Trimm Value")
            Case 24
                If CheckLength(12) Then
                    Exit Sub
                End If
                Call DispData1(Mid(TextBox_RX_from_Reader.Text, 9, 20), "Data 80 Bits")
            ' These commands end the same way as Case Else.
            Case 7, 9, 10, 11, 12, 13, 14, 15, 16, 21, 26, 28, 29, 30, 31, 33
                TextBox_SelectionStatus.Text = "Unknown Command for selected Device"
            Case Else
                TextBox_SelectionStatus.Text = "Unknown Command for selected Device"
        End Select

    End Sub

    ''' <summary>
    ''' Command 0 is accepted, but nothing is length-checked or displayed for it.
    ''' </summary>
    Private Sub DecodePaLFI()

        Select Case pDeviceCommand
            Case 0

        Case Else
            TextBox_SelectionStatus.Text = "Unknown Command for selected Device"
        End Select

    End Sub

    ''' <summary>
    ''' Status bytes sit at characters 5 to 8. Byte 1 alone decides the return value; byte 2 only
    ''' sets the raw-data flags and its description.
    ''' </summary>
    Private Function DecodeStatusCodes() As Boolean

        Dim StatusByte1 As Integer
        Dim StatusByte2 As Integer
        Dim StatusOk As Boolean = True

        TextBox_Status1_Description.Text = ""
        TextBox_Status2_Description.Text = ""

        TextBox_Status1.Text = Mid(TextBox_RX_from_Reader.Text, 5, 2)
        ' A pair that is not hex is treated as 0, so it neither fails the status check nor adds a
        ' description.
        Try
            StatusByte1 = CLng("&h" & TextBox_Status1.Text)
        Catch
            StatusByte1 = 0
        End Try

        If StatusByte1 <> 0 Then StatusOk = False
        TextBox_Status2.Text = Mid(TextBox_RX_from_Reader.Text, 7, 2)

        Try
            StatusByte2 = CLng("&h" & TextBox_Status2.Text)
        Catch
            StatusByte2 = 0
        End Try

        ' Bit 0 decides what bits 1 to 3 mean: host-to-reader errors when it is set, tag-side
        ' errors when it is clear. Example: 05 gives "Host to Reader Protocol Error; Unknown
        ' Device".
        If StatusByte1 And 1 Then
            Call Status1Description("Host to Reader Protocol Error")
            If StatusByte1 And 2 Then Call Status1Description("Unknown Command")
            If StatusByte1 And 4 Then Call Status1Description("Unknown Device")
            If StatusByte1 And 8 Then Call Status1Description("Parameter Error")
        Else
            ' Only the exact value 128 gives this message; 82 gives just "Wrong Startbyte
            ' detected".
            If StatusByte1 = 128 Then Call Status1Description("Tag Status Message available")
            If StatusByte1 And 2 Then Call Status1Description("Wrong Startbyte detected")
            If StatusByte1 And 4 Then Call Status1Description("Tag to Reader Protocol Error")
            If StatusByte1 And 8 Then Call Status1Description("Data CRC Error")
            If StatusByte1 And 16 Then Call Status1Description("Frame CRC (BCC) Error")
            If StatusByte1 And 32 Then Call Status1Description("No Startbyte detected")
        End If

        ' Bit 7 marks a raw reply and bit 4 adds the low-bit-frequency part. Example: 90 appends
        ' both descriptions and sets both flags.
        If StatusByte2 >= 128 Then
            pRawDataResponse = True
            pLowBitFreqResponse = False
            Call Status2Description("Raw Data Response")

            If StatusByte2 And 16 Then
                pLowBitFreqResponse = True
                Call Status2Description("Low Bit Freq. + Raw Data Response")
            End If

        Else

            pRawDataResponse = False
            pLowBitFreqResponse = False

            ' Below 128 the byte is looked up as a whole code, not as bits.
            Select Case StatusByte2
                Case 0
                    Call Status2Description("No Error")

                Case 1
                    Call Status2Description("Read locked page")

                Case 2
                    Call Status2Description("Page not available")

                Case 17
                    Call Status2Description("Page is locked")

                Case 18
                    Call Status2Description("Page not available")

                Case 19
                    Call Status2Description("Programming not successful")

                Case 20
                    Call Status2Description("Prog. not successful (Fieldstrength to low)")

                Case 33
                    Call Status2Description("Page is locked")

                Case 34
                    Call Status2Description("Page not available")

                Case 35
                    Call Status2Description("Locking not successful (unreliable)")

                Case 36
                    Call Status2Description("Locking not succesful (Fieldstrength to low)")

                Case Else
                    Call Status2Description("Unknown or RFU")

            End Select
        End If

        If StatusOk Then Return True Else Return False

    End Function

    ''' <summary>
    ''' Returns True when the length is wrong, and callers stop decoding on True. The length byte
    ''' itself must also equal the computed count; 0C stands for 12.
    ''' </summary>
    Private Function CheckLength(ByVal Length As Integer) As Boolean

        ' Counts the bytes between the length byte and the BCC, so the two status bytes are
        ' included. Example: a 30-character reply gives 30 / 2 - 3 = 12. An odd count of
        ' characters is no whole frame.
        pResponseLength = (Len(TextBox_RX_from_Reader.Text) / 2) - 3

        If (Length <> pResponseLength) Or (Len(TextBox_RX_from_Reader.Text) Mod 2 = 1) Or (pResponseLength <> CLng("&h" & Mid(TextBox_RX_from_Reader.Text, 3, 2))) Then
            TextBox_SelectionStatus.Text = "Response length error"
            Indicator_LengthByte.Text = "Length Byte Error"
            Indicator_LengthByte.BackColor = Color.Tomato
            ' Setting the flag makes the reply box red at the end of DecodeResponse.
            pRXError = True
            Return True
        Else
            Indicator_LengthByte.Text = "Length Byte Ok"
            Indicator_LengthByte.BackColor = Color.LightGreen
            Return False
        End If

    End Function

    ''' <summary>
    ''' Each DispData routine shows its label and its value together, undoing the hiding done at the
    ''' start of DecodeResponse.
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
    ''' Appends messages with "; " so that several set bits all show in one box; the box is cleared
    ''' at the start of DecodeStatusCodes.
    ''' </summary>
    Private Sub Status1Description(ByVal Description As String)
        If Len(TextBox_Status1_Description.Text) = 0 Then
            TextBox_Status1_Description.Text = Description
        Else
            TextBox_Status1_Description.Text = TextBox_Status1_Description.Text & "; " & Description
        End If
    End Sub

    Private Sub Status2Description(ByVal Description As String)
        If Len(TextBox_Status2_Description.Text) = 0 Then
            TextBox_Status2_Description.Text = Description
        Else
            TextBox_Status2_Description.Text = TextBox_Status2_Description.Text & "; " & Description
        End If
    End Sub


End Class
