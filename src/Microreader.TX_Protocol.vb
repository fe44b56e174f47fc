Imports System.IO.Ports
Imports System.Management

Partial Public Class Microreader
    Inherits System.Windows.Forms.Form

    Private Sub Microreader_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Try
            ' Exceptions are ignored so that closing the form never fails on the port.
            clsSerialUtil.Port.Close()
        Catch ex As Exception
            'Ignore errors
        End Try
    End Sub

    Private Sub Microreader_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            clsSerialUtil.Port.Close()
        Catch ex As Exception
            'Ignore errors
        End Try
    End Sub

    Private Sub Microreader_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Set first, so the SelectedIndex assignment and UpdateProtocol below get through the
        ' FormLoaded guards in the change handlers.
        FormLoaded = True

        'Setup each of the controls
        TabControl_TX_Protocol_Selection.SelectedIndex = 0

        'Force a repaint so that all the settings come through.
        Legacy_Microreader_LMP1.UpdateProtocol = True

        'Fill all fields now that all custom controls are setup
        FillAllHostProtocolFields()
        ' Needs the combo box to already hold at least one item.
        ComboBox_EMV_SelectCommand.SelectedIndex = 0
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        ' Me.Close raises FormClosing, which closes the port a second time inside its own Try.
        clsSerialUtil.Port.Close()
        Me.Close()
    End Sub

    Private Sub COMPortToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles COMPortToolStripMenuItem.Click
        SerialUtil.ShowDialog()
    End Sub

    '
    ' Header Tab page
    ' 
    Private Sub TB_Data_Disable()
        Dim n As Integer

        ' Indices 0-17 cover all 18 data boxes.
        For n = 0 To 17
            TB_Data_Array(n).Text = ""
            TB_Data_Array(n).Enabled = False
            TB_Data_Array(n).BackColor = SystemColors.Control
        Next
    End Sub

    Private Sub TabControl_TX_Protocol_Selection_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl_TX_Protocol_Selection.SelectedIndexChanged
        ' Change events raised before Load are ignored, so fields are only filled once all custom
        ' controls exist.
        If FormLoaded = False Then Exit Sub

        ' Unload EMV Tab.
        TabPage_TX_Protocol.Controls.Remove(ClsECM_Response_Display_short1)

        ' Not so pretty...
        ' Hides all Legacy Microreader items...
        GroupBox_LMR_Response_Decode.Visible = False

        If TabControl_TX_Protocol_Selection.SelectedIndex = 0 Then
            ' Legacy Tab
            SelectedProtocol = ProtocolType.LegacyMR

            ' Unhide Legacy items...
            GroupBox_LMR_Response_Decode.Visible = True
        End If

        If TabControl_TX_Protocol_Selection.SelectedIndex = 1 Then
            ' Bit Sequence Tab
            SelectedProtocol = ProtocolType.BitSequence

            TabPage_TX_Protocol.Controls.Add(ClsECM_Response_Display_short1)

            ClsECM_Response_Display_short1.Location = New System.Drawing.Point(8, 461)
            ClsECM_Response_Display_short1.Name = "ClsECM_Response_Display_short1"
            ClsECM_Response_Display_short1.Size = New System.Drawing.Size(997, 248)
            ClsECM_Response_Display_short1.TabIndex = 42

        End If

        If TabControl_TX_Protocol_Selection.SelectedIndex = 2 Then
            ' Easy Code Mode Tab
            SelectedProtocol = ProtocolType.EasyCodeMode
            TabPage_TX_Protocol.Controls.Add(ClsECM_Response_Display_short1)

            ClsECM_Response_Display_short1.Location = New System.Drawing.Point(8, 461)
            ClsECM_Response_Display_short1.Name = "ClsECM_Response_Display_short1"
            ClsECM_Response_Display_short1.Size = New System.Drawing.Size(997, 248)
            ClsECM_Response_Display_short1.TabIndex = 42

        End If

        If TabControl_TX_Protocol_Selection.SelectedIndex = 3 Then
            ' Setup Mode Tab
            SelectedProtocol = ProtocolType.SetupMode
        End If

        ' Runs after SelectedProtocol is set, so the text box follows the newly selected tab.
        FillAllHostProtocolFields()

    End Sub

    Private Sub Legacy_Microreader_LMP1_LegacyMicroreader_Changed() Handles Legacy_Microreader_LMP1.LegacyMicroreader_Changed
        If FormLoaded = False Then Exit Sub

        FillAllHostProtocolFields()
    End Sub

    Private Sub Bit_Sequence_BSP1_BitSequence_Changed() Handles Bit_Sequence_BSP1.BitSequence_Changed

        If FormLoaded = False Then Exit Sub

        FillAllHostProtocolFields()

    End Sub

    Private Sub Easy_Code_Mode1_EasyCodeMode_Changed() Handles Easy_Code_Mode1.EasyCodeMode_Changed

        If FormLoaded = False Then Exit Sub

        FillAllHostProtocolFields()

    End Sub

    Private Sub SetupModeChanged() Handles Setup_Mode1.SetupMode_Changed
        If FormLoaded = False Then Exit Sub

        FillAllHostProtocolFields()
    End Sub

    Private Sub FillAllHostProtocolFields()
        Dim ProtocolBytes As Object = Legacy_Microreader_LMP1.ProtocolBytes

        Select Case SelectedProtocol
            Case ProtocolType.LegacyMR
                ProtocolBytes = Legacy_Microreader_LMP1.ProtocolBytes
            Case ProtocolType.BitSequence
                ProtocolBytes = Bit_Sequence_BSP1.ProtocolBytes
            Case ProtocolType.EasyCodeMode
                ProtocolBytes = Easy_Code_Mode1.ProtocolBytes
            Case ProtocolType.SetupMode
                ProtocolBytes = Setup_Mode1.ProtocolBytes
        End Select

        Select Case SelectedProtocol
            Case ProtocolType.LegacyMR
                ' TB_MR_TX_Data is the hex string Button_Send_Click turns into bytes, so it is
                ' refreshed whenever any mode changes.
                TB_MR_TX_Data.Text = Legacy_Microreader_LMP1.ProtocolString
            Case ProtocolType.BitSequence
                TB_MR_TX_Data.Text = Bit_Sequence_BSP1.ProtocolString
            Case ProtocolType.EasyCodeMode
                TB_MR_TX_Data.Text = Easy_Code_Mode1.ProtocolString
            Case ProtocolType.SetupMode
                TB_MR_TX_Data.Text = Setup_Mode1.ProtocolString
        End Select
    End Sub

    Private Sub Button_Send_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Send.Click
        Dim i As Integer
        Dim packet As String = ""
        Dim tx_packet(100) As Byte
        Dim rx_packet() As Byte

        ReDim rx_packet(100)

        ' The buffer holds 101 bytes, so at most 101 whole hex pairs; "??" or "<>" from a
        ' composer box is not sent.
        If Not IsHexFrame(TB_MR_TX_Data.Text) Then
            MessageBox.Show("TX Data must be hex digits, at most 101 bytes.")
            Exit Sub
        End If

        ' Convert textbox string to byte array
        For i = 0 To Len(TB_MR_TX_Data.Text) - 2 Step 2
            ' Each pair of hex digits becomes one byte at index i / 2, so "0102" gives bytes 01
            ' and 02. An odd trailing digit is skipped because the loop stops at Len - 2.
            tx_packet(i / 2) = CLng("&H" & Mid(TB_MR_TX_Data.Text, i + 1, 2))
        Next i

        ' With the simulator on, nothing goes over the serial port.
        If Debug.RadioButton_ReaderSim_On.Checked Then
            Debug.SearchConvertData(TB_MR_TX_Data.Text, TB_MR_RX_Data.Text)
        ElseIf Not SerialUtil.Send_Receive_Bin_COM(tx_packet, 30, 500, rx_packet) Then
            ' No response
            TB_MR_RX_Data.Text = "RX error"

            ' Check for data
        ElseIf rx_packet(0) = 1 Then
            ' Reset the string
            packet = ""

            ' Convert data buffer into string
            For i = 0 To rx_packet(1) + 2 Step 1
                ' A frame is start byte, length byte, that many bytes, then the BCC, so indices 0
                ' to length + 2. Length 03 gives 6 bytes.
                packet = packet & Convert.ToString(rx_packet(i), 16).PadLeft(2, "0"c).ToUpper
            Next i

            ' Send the string to the textbox
            TB_MR_RX_Data.Text = packet

            CheckBCC(TB_MR_RX_Data.Text)
        Else
            TB_MR_RX_Data.Text = "Startbyte (0x01) not detected"
        End If

        ' Transfer response to the Response Tab.
        TB_Tab_RX_RX.Text = TB_MR_RX_Data.Text
        Select Case SelectedProtocol
            Case ProtocolType.LegacyMR
                Decode_RX()
            Case ProtocolType.BitSequence
                ClsECM_Response_Display_short1.ResponseString = TB_MR_RX_Data.Text
            Case ProtocolType.EasyCodeMode
                ClsECM_Response_Display_short1.RequestString = TB_MR_TX_Data.Text
                ClsECM_Response_Display_short1.ResponseString = TB_MR_RX_Data.Text
            Case ProtocolType.SetupMode
                ' Skips the start and length bytes (4 characters) and drops the 2-character BCC,
                ' leaving status plus data. For "0103AABBCCDD", 12 characters, Mid(5, 6) gives
                ' "AABBCC". An error text or a reply shorter than start, length and BCC has none.
                Setup_Mode1.ReturnValues = If(Mid(TB_MR_RX_Data.Text, 1, 2) = "01" And Len(TB_MR_RX_Data.Text) >= 6, Mid(TB_MR_RX_Data.Text, 5, Len(TB_MR_RX_Data.Text) - 6), "")
        End Select

        If CheckBox_Get_Lowbit_Frequency.Checked Then
            TextBox_Low_Bit_Frequency.Text = ""
            Dim Frequency As Long = Get_Lowbit_Frequency()
            ' A failed read has written its error text here, which its 0 must not replace.
            If TextBox_Low_Bit_Frequency.Text = "" Then TextBox_Low_Bit_Frequency.Text = Frequency
        Else
            TextBox_Low_Bit_Frequency.Text = ""
        End If

    End Sub

    Private Sub Button_Xon_Xoff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Xon.Click, Button_Xoff.Click, Button_Reader_Xon.Click, Button_Reader_Xoff.Click
        Dim tx_packet(100) As Byte
        Dim rx_packet(100) As Byte

        ' XON (11 hex) or XOFF (13 hex): Send_Receive_Bin_COM writes it as that one byte. Clicked
        ' while Button_Reader_Send_Click follows a continuous mode, XOFF ends its loop: no further
        ' frame arrives.
        tx_packet(0) = If(sender Is Button_Xon Or sender Is Button_Reader_Xon, 17, 19)
        SerialUtil.Send_Receive_Bin_COM(tx_packet, 1, 100, rx_packet)
    End Sub

    Private Function Get_Lowbit_Frequency() As Long
        Dim i As Integer
        Dim packet As String = ""
        Dim tx_packet(100) As Byte
        Dim rx_packet() As Byte

        ReDim rx_packet(100)

        ' Convert command string to byte array
        For i = 0 To Len("01028341C0") - 2 Step 2
            ' Fixed frame: start byte 01, length 02, two payload bytes, then the last byte.
            tx_packet(i / 2) = CLng("&H" & Mid("01028341C0", i + 1, 2))
        Next i

        If Not SerialUtil.Send_Receive_Bin_COM(tx_packet, 5, 500, rx_packet) Then
            ' No response
            TextBox_Low_Bit_Frequency.Text = "RX error"

            ' Check for data
        ElseIf rx_packet(0) = 1 Then
            ' Reset the string
            packet = ""

            ' Convert data buffer into string
            For i = 0 To rx_packet(1) + 2 Step 1
                packet = packet & Convert.ToString(rx_packet(i), 16).PadLeft(2, "0"c).ToUpper
            Next i

            CheckBCC(packet)
        Else
            TextBox_Low_Bit_Frequency.Text = "Startbyte (0x01) not detected"
        End If

        ' More than 11 characters means at least six bytes, so characters 5-10 exist.
        If Len(packet) > 11 Then
            ' Characters 5-10 are the three bytes after start and length, read as one 24-bit
            ' value. "0104001F40..." gives &H001F40 = 8000. Shorter or failed replies return the
            ' Long default, 0.
            Return CLng("&h" & Mid(packet, 5, 6))
        End If

    End Function

    ' Decode_RX()
    ' Decodes an answer written in hex code
    Private Sub Decode_RX()
        'declare variables
        Dim i As Integer, int_length As Integer, int_stsbyte As Integer

        ' Clear all values
        TB_Tab_RX_Start.Text = ""
        TB_Tab_RX_Length.Text = ""
        TB_Tab_RX_Status.Text = ""
        TB_Tab_RX_Data.Text = ""
        TB_Tab_RX_BCC.Text = ""

        ' Check for valid values on RX. If <8 then not a valid answer
        If Len(TB_Tab_RX_RX.Text) >= 8 And TB_Tab_RX_RX.Text <> "RX error" And TB_Tab_RX_RX.Text <> "Startbyte (0x01) not detected" Then
            ' Fill data values
            TB_Tab_RX_Start.Text = Mid(TB_Tab_RX_RX.Text, 1, 2)
            TB_Tab_RX_Length.Text = Mid(TB_Tab_RX_RX.Text, 3, 2)
            ' Convert length from Hex to Dec
            int_length = CLng("&H" & TB_Tab_RX_Length.Text)
            TB_Tab_RX_Status.Text = Mid(TB_Tab_RX_RX.Text, 5, 2)
            ' Get Data fields
            For i = 0 To (int_length - 2)
                ' The length byte counts the status byte plus the data bytes, so there are
                ' int_length - 1 data bytes starting at character 7. For length 03, data is
                ' characters 7-10, and after the loop i = 2 puts the BCC at 7 + 4 = 11.
                TB_Tab_RX_Data.Text = TB_Tab_RX_Data.Text + Mid(TB_Tab_RX_RX.Text, 7 + i * 2, 2)
            Next i
            ' Get BCC
            TB_Tab_RX_BCC.Text = Mid(TB_Tab_RX_RX.Text, 7 + i * 2, 2)
            ' Decode statusbyte
            If Len(TB_Tab_RX_Status.Text) > 0 Then
                ' Convert Statusbyte from Hex to Dec
                int_stsbyte = CLng("&h" & TB_Tab_RX_Status.Text)
                ' Check type of Transponder of the Statusbyte
                ' and fill the string
                If int_stsbyte = 3 Then
                    TB_Tab_RX_Statustext.Text = "No Read"
                Else
                    Select Case int_stsbyte And 3
                        Case 0 : TB_Tab_RX_Statustext.Text = "RO Transponder"
                        Case 1 : TB_Tab_RX_Statustext.Text = "R/W Transponder"
                        Case 2 : TB_Tab_RX_Statustext.Text = "MPT/SAMPT Transponder"
                        Case 3 : TB_Tab_RX_Statustext.Text = "Other"
                    End Select
                    ' Bit value 32 replaces the transponder type text.
                    If int_stsbyte And 32 Then TB_Tab_RX_Statustext.Text = "SW Version follows"
                End If
                ' Check other status bits and
                ' fill the checkboxes (OK if checked)
                If int_stsbyte And 4 Then
                    CheckBox_Tab_RX_Startbyte.Checked = True
                Else
                    CheckBox_Tab_RX_Startbyte.Checked = False
                End If
                If int_stsbyte And 8 Then
                    CheckBox_Tab_RX_DBCC_OK.Checked = True
                Else
                    CheckBox_Tab_RX_DBCC_OK.Checked = False
                End If
                If int_stsbyte And 16 Then
                    CheckBox_Tab_RX_FBCC_OK.Checked = True
                Else
                    CheckBox_Tab_RX_FBCC_OK.Checked = False
                End If
            End If
        End If
    End Sub

End Class
