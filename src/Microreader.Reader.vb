' Drives a serial reader from the main form. The send handler turns a hex command typed by the
' user into a frame and either sends it through SerialUtil or hands it to the simulator on the
' Debug form. It then lists and checks every response frame in TB_Reader_RX. Frames hold start
' byte 01, a length byte counting the data bytes, the data, and a BCC that XORs every byte after
' the start byte; CheckBCC and both frame builders use that layout. The status handler runs a
' fixed series of Get_ and GenStr_ pairs into TB_Reader_Config, and the C trim handler searches
' six trim bits by comparing low bit frequencies.
Partial Public Class Microreader
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sends one command frame, then keeps reading frames until SerialUtil reports none left, so a
    ''' command with several responses shows each on its own line.
    ''' </summary>
    Private Sub Button_Reader_Send_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Reader_Send.Click

        Dim Answer As String = ""

        ' Both buffers hold 101 bytes, indices 0 to 100; the receive loops below stop at index 100
        ' for the same reason.
        Dim ByteArray_TX(100) As Byte
        Dim ByteArray_RX(100) As Byte
        TB_Reader_TX.Text = ""

        Dim i As Integer
        Dim k As Integer
        Dim BCC As Integer
        Dim DataLength As Integer

        ' Waits 100 ms while still pumping window messages, so the form stays responsive during
        ' the pause before the command is read.
        Dim Delay_Time As DateTime = Now.AddMilliseconds(100)
        Do While Now.Ticks <= Delay_Time.Ticks
            Application.DoEvents()
        Loop

        Dim CommandString As String = TB_Reader_Command.Text

        ' With Calc Length on, characters 3 and 4 of the command are overwritten with a computed
        ' length, so the typed text must already hold a placeholder pair there.
        If CB_Reader_Calc_Length.Checked = True Then

            ' Without a BCC yet, the text is start, length and data, so the data byte count is
            ' (characters - 4) / 2: 010212AB gives (8 - 4) / 2 = 2. When the typed text already
            ' ends in a BCC, that pair is also subtracted, hence 6.
            If CB_Reader_AddBCC.Checked Then
                DataLength = (Len(CommandString) - 4) / 2
            Else
                DataLength = (Len(CommandString) - 6) / 2
            End If

            ' Only characters 3 and 4 of the DecToHex result become the length pair; the start
            ' pair and everything from character 5 on are kept.
            CommandString = Mid(CommandString, 1, 2) & Mid(DecToHex(DataLength), 3, 2) & Mid(CommandString, 5, Len(CommandString) - 4)

        End If

        If CB_Reader_AddBCC.Checked Then

            BCC = 0

            ' Pair i starts at character i * 2 + 1, so the XOR begins with the length pair and
            ' skips the start byte: for 010212AB the pairs 02, 12 and AB give 02 Xor 12 Xor AB =
            ' BB.
            For i = 1 To Len(CommandString)
                BCC = BCC Xor HexToByte(Mid(CommandString, i * 2 + 1, 2))
            Next i

            CommandString = CommandString & Mid(DecToHex(BCC), 3, 2)

        End If

        ' TB_Reader_TX shows the final frame, with length and BCC applied, before the hex check
        ' below, so a rejected frame is still visible.
        TB_Reader_TX.Text = CommandString

        ' Hex pairs are packed into bytes from index 0. The buffer holds 101 bytes (indices 0 to
        ' 100), so at most 101 whole hex pairs.
        If Not IsHexFrame(CommandString) Then
            MessageBox.Show("TX Data must be hex digits, at most 101 bytes.")
            Exit Sub
        End If
        ' i walks even character offsets, so i / 2 is exact: 01AB puts 01 at index 0 and AB at
        ' index 1.
        For i = 0 To Len(CommandString) - 2 Step 2
            ByteArray_TX(i / 2) = CLng("&H" & Mid(CommandString, i + 1, 2))
        Next i

        ' In simulator mode the command and the current RX text go to the Debug form, and no
        ' serial traffic or BCC check happens here.
        If Debug.RadioButton_ReaderSim_On.Checked = True Then
            Debug.SearchConvertData(CommandString, TB_Reader_RX.Text)
            Exit Sub
        Else
            ' On a failed exchange a line RX error is appended and scrolled into view, and nothing
            ' further is read.
            If SerialUtil.Send_Receive_Bin_COM(ByteArray_TX, 30, 100, ByteArray_RX) = False Then
                TB_Reader_RX.Text = TB_Reader_RX.Text & "RX error" & vbCrLf
                TB_Reader_RX.SelectionStart = Len(TB_Reader_RX.Text)
                TB_Reader_RX.ScrollToCaret()
                Exit Sub
            End If
        End If

        ' A response must start with 01; otherwise it is reported and its length byte is not used.
        If Not ByteArray_RX(0) = 1 Then
            TB_Reader_RX.Text = TB_Reader_RX.Text & "Startbyte (0x01) not detected" & vbCrLf
            TB_Reader_RX.SelectionStart = Len(TB_Reader_RX.Text)
            TB_Reader_RX.ScrollToCaret()
            Exit Sub
        End If

        Answer = ""
        ' Index 1 holds the data length, so a frame spans length + 3 bytes (start, length, data,
        ' BCC): a length of 3 gives k from 0 to 5, twelve hex characters.
        For k = 0 To ByteArray_RX(1) + 2
            Answer = Answer & Convert.ToString(ByteArray_RX(k), 16).PadLeft(2, "0"c).ToUpper
            ' A length byte above 98 would reach past the buffer, so the loop stops at index 100.
            If k = 100 Then
                Exit For
            End If
        Next k
        TB_Reader_RX.Text = TB_Reader_RX.Text & Answer & vbCrLf
        TB_Reader_RX.SelectionStart = Len(TB_Reader_RX.Text)
        TB_Reader_RX.ScrollToCaret()

        ' CheckBCC only shows a message on a mismatch; the frame has already been displayed either
        ' way.
        CheckBCC(Answer)
        Application.DoEvents()

        ' Further frames are read into the same buffer and formatted and checked the same way
        ' until Receive_Bin_COM returns False.
        Do While SerialUtil.Receive_Bin_COM(ByteArray_RX) = True

            Answer = ""
            For k = 0 To ByteArray_RX(1) + 2
                Answer = Answer & Convert.ToString(ByteArray_RX(k), 16).PadLeft(2, "0"c).ToUpper
                If k = 100 Then
                    Exit For
                End If
            Next k
            TB_Reader_RX.Text = TB_Reader_RX.Text & Answer & vbCrLf
            TB_Reader_RX.SelectionStart = Len(TB_Reader_RX.Text)
            TB_Reader_RX.ScrollToCaret()

            CheckBCC(Answer)
            Application.DoEvents()
        Loop

    End Sub

    Private Sub ReaderSimulatorToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReaderSimulatorToolStripMenuItem.Click
        Debug.Show()
        Debug.BringToFront()
        Debug.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Recomputes the BCC of a displayed response string and compares it with the final hex pair,
    ''' reporting only a mismatch.
    ''' </summary>
    Private Sub CheckBCC(ByVal StringToCheck As String)
        Dim BCC As Integer = 0
        Dim k As Integer

        ' k starts at character 3 to skip the start byte and stops before the last pair, the BCC
        ' itself: for 0102AABB11 (10 characters) k runs 3, 5, 7 over 02, AA and BB.
        For k = 3 To Len(StringToCheck) - 2 Step 2
            BCC = BCC Xor HexToByte(Mid(StringToCheck, k, 2))
        Next k

        If Not Mid(DecToHex(BCC), 3, 2) = Mid(StringToCheck, Len(StringToCheck) - 1, 2) Then
            MessageBox.Show("Reader Response BCC Error.")
        End If
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        AboutBox1.Show()
    End Sub

    Private Sub Button_Get_Reader_Status_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Get_Reader_Status.Click
        Display_Reader_Status()
    End Sub

    ''' <summary>
    ''' Each Get_ call leaves its answer in RXString, which the matching GenStr_ call turns into
    ''' Resultstring, so every pair must stay in that order and each result is appended as one line.
    ''' </summary>
    Private Sub Display_Reader_Status()

        Dim Resultstring As String = ""
        Dim RXString As String = ""

        TB_Reader_Config.Clear()

        ' Lets the cleared box repaint before the run of serial queries begins.
        Application.DoEvents()

        Get_Firmware_Version(RXString)
        ' When Get_Firmware_Version leaves RXString as "COM Error", no further queries are sent
        ' and only the error line is shown.
        If Not RXString = "COM Error" Then
            ' Only the first query is tested for COM Error; each later Get_ result goes to its
            ' GenStr_ call as it is.
            GenStr_Firmware_Version(RXString, Resultstring)
            TB_Reader_Config.Text = Resultstring & vbCrLf
            Get_Protocol_Version(RXString)
            GenStr_Protocol_Version(RXString, Resultstring)
            TB_Reader_Config.Text = TB_Reader_Config.Text & Resultstring & vbCrLf
            Get_HW_Type(RXString)
            GenStr_HW_Type(RXString, Resultstring)
            TB_Reader_Config.Text = TB_Reader_Config.Text & Resultstring & vbCrLf
            Get_Build_DateTime(RXString)
            GenStr_Build_DateTime(RXString, Resultstring)
            TB_Reader_Config.Text = TB_Reader_Config.Text & Resultstring & vbCrLf
            ' Extra empty lines split the output into groups of related settings.
            TB_Reader_Config.Text = TB_Reader_Config.Text & vbCrLf
            Get_Serialnumber(RXString)
            GenStr_Serialnumber(RXString, Resultstring)
            TB_Reader_Config.Text = TB_Reader_Config.Text & Resultstring & vbCrLf
            TB_Reader_Config.Text = TB_Reader_Config.Text & vbCrLf

            Get_Serial_Port_Speed(RXString)
            GenStr_Serial_Port_Speed(RXString, Resultstring)
            TB_Reader_Config.Text = TB_Reader_Config.Text & Resultstring & vbCrLf
            TB_Reader_Config.Text = TB_Reader_Config.Text & vbCrLf

            Get_OKT_Signal_Timing(RXString)
            GenStr_OKT_Signal_Timing(RXString, Resultstring)
            TB_Reader_Config.Text = TB_Reader_Config.Text & Resultstring & vbCrLf
            TB_Reader_Config.Text = TB_Reader_Config.Text & vbCrLf

            Get_STAT_Signal_Mode(RXString)
            GenStr_STAT_Signal_Mode(RXString, Resultstring)
            TB_Reader_Config.Text = TB_Reader_Config.Text & Resultstring & vbCrLf
            TB_Reader_Config.Text = TB_Reader_Config.Text & vbCrLf

            Get_PWM_Timing(RXString)
            GenStr_PWM_Timing(RXString, Resultstring)
            TB_Reader_Config.Text = TB_Reader_Config.Text & Resultstring & vbCrLf

            Get_PWM_RW_Timing(RXString)
            GenStr_PWM_RW_Timing(RXString, Resultstring)
            TB_Reader_Config.Text = TB_Reader_Config.Text & Resultstring & vbCrLf

            Get_PPM_Timing(RXString)
            GenStr_PPM_Timing(RXString, Resultstring)
            TB_Reader_Config.Text = TB_Reader_Config.Text & Resultstring & vbCrLf

            Get_BLC_HDXplus_Timing(RXString)
            GenStr_BLC_HDXplus_Timing(RXString, Resultstring)
            TB_Reader_Config.Text = TB_Reader_Config.Text & Resultstring & vbCrLf

            Get_BLC_Auto_Timing(RXString)
            GenStr_BLC_Auto_Timing(RXString, Resultstring)
            TB_Reader_Config.Text = TB_Reader_Config.Text & Resultstring & vbCrLf
            TB_Reader_Config.Text = TB_Reader_Config.Text & vbCrLf

            Get_Duration_Powerburst1(RXString)
            GenStr_Duration_Powerburst1(RXString, Resultstring)
            TB_Reader_Config.Text = TB_Reader_Config.Text & Resultstring & vbCrLf
            Get_Duration_Powerburst2(RXString)
            GenStr_Duration_Powerburst2(RXString, Resultstring)
            TB_Reader_Config.Text = TB_Reader_Config.Text & Resultstring & vbCrLf
            TB_Reader_Config.Text = TB_Reader_Config.Text & vbCrLf

            Get_Downlink_CRC_HDXplus(RXString)
            GenStr_Downlink_CRC_HDXplus(RXString, Resultstring)
            TB_Reader_Config.Text = TB_Reader_Config.Text & Resultstring & vbCrLf
            Get_Uplink_CRC_HDXplus(RXString)
            GenStr_Uplink_CRC_HDXplus(RXString, Resultstring)
            TB_Reader_Config.Text = TB_Reader_Config.Text & Resultstring & vbCrLf
            TB_Reader_Config.Text = TB_Reader_Config.Text & vbCrLf

            Get_Check_RW_DataCRC_ECM(RXString)
            GenStr_Check_RW_DataCRC_ECM(RXString, Resultstring)
            TB_Reader_Config.Text = TB_Reader_Config.Text & Resultstring & vbCrLf
            Get_Check_MPT_DataBCC_ECM(RXString)
            GenStr_Check_MPT_DataBCC_ECM(RXString, Resultstring)
            TB_Reader_Config.Text = TB_Reader_Config.Text & Resultstring & vbCrLf
            TB_Reader_Config.Text = TB_Reader_Config.Text & vbCrLf

            Get_BLC_Auto_SOF_Pattern(RXString)
            GenStr_BLC_Auto_SOF_Pattern(RXString, Resultstring)
            TB_Reader_Config.Text = TB_Reader_Config.Text & Resultstring & vbCrLf
            TB_Reader_Config.Text = TB_Reader_Config.Text & vbCrLf

            Get_Status_SIG_IN0(RXString)
            GenStr_Status_SIG_IN0(RXString, Resultstring)
            TB_Reader_Config.Text = TB_Reader_Config.Text & Resultstring & vbCrLf
            Get_Status_SIG_IN1(RXString)
            GenStr_Status_SIG_IN1(RXString, Resultstring)
            TB_Reader_Config.Text = TB_Reader_Config.Text & Resultstring & vbCrLf
            TB_Reader_Config.Text = TB_Reader_Config.Text & vbCrLf

            Get_Status_SIG_OUT0(RXString)
            GenStr_Status_SIG_OUT0(RXString, Resultstring)
            TB_Reader_Config.Text = TB_Reader_Config.Text & Resultstring & vbCrLf
            Get_Status_SIG_OUT1(RXString)
            GenStr_Status_SIG_OUT1(RXString, Resultstring)
            TB_Reader_Config.Text = TB_Reader_Config.Text & Resultstring & vbCrLf
            TB_Reader_Config.Text = TB_Reader_Config.Text & vbCrLf

            Get_BSP_send_LowBitFreq(RXString)
            GenStr_BSP_send_LowBitFreq(RXString, Resultstring)
            TB_Reader_Config.Text = TB_Reader_Config.Text & Resultstring & vbCrLf
            TB_Reader_Config.Text = TB_Reader_Config.Text & vbCrLf

            Get_Demodulation_Threshold(RXString)
            GenStr_Demodulation_Threshold(RXString, Resultstring)
            TB_Reader_Config.Text = TB_Reader_Config.Text & Resultstring & vbCrLf
            TB_Reader_Config.Text = TB_Reader_Config.Text & vbCrLf

            Get_External_RFM(RXString)
            GenStr_External_RFM(RXString, Resultstring)
            TB_Reader_Config.Text = TB_Reader_Config.Text & Resultstring & vbCrLf

        Else
            TB_Reader_Config.Text = TB_Reader_Config.Text & "Reader Communication Error" & vbCrLf
        End If

    End Sub

    ''' <summary>
    ''' Successive approximation over six trim bits: each bit from 32 down to 1 is set and kept only
    ''' while the low bit frequency stays within 100 of the value measured at trim 0.
    ''' </summary>
    Private Sub Button_Determine_C_Trim_Value_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Determine_C_Trim_Value.Click

        Dim i As Integer
        Dim C_Trim_Value As Long = &H0
        Dim Lowbit_Frequency_1 As Long
        Dim Lowbit_Frequency_2 As Long

        ' Trim 0 gives the reference frequency that every later reading is compared with.
        ECM_Successive_Approximation_C_Trim(0)
        Lowbit_Frequency_1 = Get_Lowbit_Frequency()

        For i = 5 To 0 Step -1
            C_Trim_Value = C_Trim_Value + 2 ^ i

            ECM_Successive_Approximation_C_Trim(C_Trim_Value)
            Lowbit_Frequency_2 = Get_Lowbit_Frequency()

            ' For example, if setting 32 shifts the frequency by 150 it is cleared, and if 16 then
            ' shifts it by 60 it stays, so 24 is tried next; the result lies in 0 to 63.
            If Math.Abs(Lowbit_Frequency_1 - Lowbit_Frequency_2) > 100 Then
                C_Trim_Value = C_Trim_Value - 2 ^ i
            End If

        Next i

        ' Shown in hex without padding, so 24 appears as 18.
        TextBox_Determined_C_Trim_Value.Text = Hex(C_Trim_Value)

    End Sub

    ''' <summary>
    ''' Sends one fixed command carrying Trim_Value as its last data byte; the response lands in a
    ''' local buffer and is not used here.
    ''' </summary>
    Private Sub ECM_Successive_Approximation_C_Trim(ByVal Trim_Value As Integer)

        Dim i As Integer
        Dim BCC As Integer = 0
        Dim CommandString As String
        Dim ByteArray_TX(100) As Byte
        Dim ByteArray_RX(100) As Byte

        ' The fixed part plus the trim pair makes start 01, length 04 and four data bytes,
        ' matching the send handler's length rule: (12 - 4) / 2 = 4.
        CommandString = "0104800336"
        ' PadLeft keeps the trim byte at two digits, so 5 becomes 05.
        CommandString = CommandString & Hex(Trim_Value).PadLeft(2, "0"c)

        ' Same BCC rule as the send handler: the XOR of every byte after the start byte.
        For i = 1 To Len(CommandString)
            BCC = BCC Xor HexToByte(Mid(CommandString, i * 2 + 1, 2))
        Next i

        CommandString = CommandString & Mid(DecToHex(BCC), 3, 2)

        For i = 0 To Len(CommandString) - 2 Step 2
            ByteArray_TX(i / 2) = CLng("&H" & Mid(CommandString, i + 1, 2))
        Next i

        SerialUtil.Send_Receive_Bin_COM(ByteArray_TX, 30, 100, ByteArray_RX)

    End Sub

    ''' <summary>
    ''' Clears only the response log; the TX and config boxes keep their text.
    ''' </summary>
    Private Sub Button_Reader_Clear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Reader_Clear.Click
        TB_Reader_RX.Clear()
    End Sub

End Class
