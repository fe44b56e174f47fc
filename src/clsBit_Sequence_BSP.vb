''' <summary>
''' Builds a hex command string from the form's check boxes, combo boxes and text boxes, and
''' announces each rebuild through BitSequence_Changed. Each handled control event calls
''' GenerateProtocolData, which clears the shared pProtocolDataBytes structure and then fills
''' command fields 1, 2 and 3; field 1 also fills the power-timing and data slots.
''' BuildProtocolString then joins the slots, patches in the length byte and appends an XOR check
''' byte. The clear must come first, because each builder writes only the slots its options need and
''' relies on the rest being empty. Callers read the result through ProtocolString and
''' ProtocolBytes.
''' </summary>
Public Class clsBit_Sequence_BSP
    ''' <summary>
    ''' Raised at the very end of BuildProtocolString, after the length and BCC are in place, so
    ''' handlers always read a finished string.
    ''' </summary>
    Public Event BitSequence_Changed()

    ''' <summary>
    ''' Working copy of every byte slot, rewritten from scratch on each GenerateProtocolData call.
    ''' </summary>
    Private pProtocolDataBytes As structProtocolData
    ''' <summary>
    ''' The structure is returned by value, but its Data member still refers to the same array that
    ''' the next rebuild overwrites.
    ''' </summary>
    Public ReadOnly Property ProtocolBytes() As structProtocolData
        Get
            Return pProtocolDataBytes
        End Get
    End Property

    ''' <summary>
    ''' Concatenation of all filled slots in structure order, including the patched length and the
    ''' trailing BCC.
    ''' </summary>
    Private pProtocolString As String
    Public ReadOnly Property ProtocolString() As String
        Get
            Return pProtocolString
        End Get
    End Property

    ''' <summary>
    ''' Each member holds one byte as two upper-case hex characters, an empty string when the slot
    ''' is not sent, or "??" when its input could not be read. BuildProtocolString joins the members
    ''' in declaration order, then Data(0) to Data(17), then BCC.
    ''' </summary>
    Public Structure structProtocolData
        Dim Start As String
        Dim CmdLength As String
        Dim CmdField1 As String
        Dim CmdField2 As String
        Dim CmdField3 As String
        Dim PowerBurst1 As String
        Dim PowerPause As String
        Dim PowerBurst2 As String
        Dim toffLowLSB As String
        Dim toffLowMSB As String
        Dim tonLowLSB As String
        Dim tonLowMSB As String
        Dim toffHighLSB As String
        Dim toffHighMSB As String
        Dim tonHighLSB As String
        Dim tonHighMSB As String
        Dim DataLenght As String
        Dim Data() As String
        Dim BCC As String
    End Structure

    ''' <summary>
    ''' These texts are both the combo box entries and the Select Case keys in
    ''' Build_Command_Field_3, so editing one string changes the list and the matching together.
    ''' </summary>
    Private Const TXMode_Normal As String = "Normal"
    Private Const TXMode_TX_on_after_downlink As String = "TX on after downlink"
    Private Const TXMode_TX_on_after_uplink As String = "TX on after uplink"

    ''' <summary>
    ''' The same dual role applies here for Build_Command_Field_2, where each entry maps to a
    ''' different bit pattern.
    ''' </summary>
    Private Const PWM As String = "PWM (RW & MPT)"
    Private Const PWM_Auto As String = "PWM (Auto)"
    Private Const PPM As String = "PPM"
    Private Const BLC_HDXplus As String = "BLC (HDX+)"
    Private Const BLC_Auto_SOF_EOF As String = "BLC (Auto) with SOF/EOF"
    Private Const BLC_Auto_SOF As String = "BLC (Auto) with SOF without EOF"

    ''' <summary>
    ''' Fills both combo boxes and selects their first entries.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Me.ComboBox_Cmd_Field_2_DownlinkTiming.Items.Add(PWM)
        Me.ComboBox_Cmd_Field_2_DownlinkTiming.Items.Add(PWM_Auto)
        Me.ComboBox_Cmd_Field_2_DownlinkTiming.Items.Add(PPM)
        Me.ComboBox_Cmd_Field_2_DownlinkTiming.Items.Add(BLC_HDXplus)
        Me.ComboBox_Cmd_Field_2_DownlinkTiming.Items.Add(BLC_Auto_SOF_EOF)
        Me.ComboBox_Cmd_Field_2_DownlinkTiming.Items.Add(BLC_Auto_SOF)
        ' Changing SelectedIndex from -1 raises SelectedIndexChanged, whose handler rebuilds the
        ' sequence. At that moment the field 3 combo is still empty, its Text matches no case, and
        ' CmdField3 comes out "00".
        Me.ComboBox_Cmd_Field_2_DownlinkTiming.SelectedIndex = 0


        Me.ComboBox_Cmd_Field_3_Special_TX_Mode.Items.Add(TXMode_Normal)
        Me.ComboBox_Cmd_Field_3_Special_TX_Mode.Items.Add(TXMode_TX_on_after_downlink)
        Me.ComboBox_Cmd_Field_3_Special_TX_Mode.Items.Add(TXMode_TX_on_after_uplink)
        Me.ComboBox_Cmd_Field_3_Special_TX_Mode.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Joins the slots, then replaces the placeholder length with the real byte count and appends
    ''' the XOR of the bytes after Start.
    ''' </summary>
    Private Sub BuildProtocolString()
        pProtocolString = pProtocolDataBytes.Start _
            & pProtocolDataBytes.CmdLength _
            & pProtocolDataBytes.CmdField1 _
            & pProtocolDataBytes.CmdField2 _
            & pProtocolDataBytes.CmdField3 _
            & pProtocolDataBytes.PowerBurst1 _
            & pProtocolDataBytes.PowerPause _
            & pProtocolDataBytes.PowerBurst2 _
            & pProtocolDataBytes.toffLowLSB _
            & pProtocolDataBytes.toffLowMSB _
            & pProtocolDataBytes.tonLowLSB _
            & pProtocolDataBytes.tonLowMSB _
            & pProtocolDataBytes.toffHighLSB _
            & pProtocolDataBytes.toffHighMSB _
            & pProtocolDataBytes.tonHighLSB _
            & pProtocolDataBytes.tonHighMSB _
            & pProtocolDataBytes.DataLenght

        Dim i As Integer
        ' Only indices 0 to 17 are appended, so Data(18) never reaches the string.
        For i = 0 To 17
            pProtocolString = pProtocolString & pProtocolDataBytes.Data(i)
        Next

        ' Counts the bytes after Start and the length field itself. For the defaults (nothing
        ' checked, PWM, Normal, empty expected RX), the string is "0100808000FF": (12 - 4) \ 2 =
        ' 4, giving "04".
        pProtocolDataBytes.CmdLength = Hex((Len(pProtocolString) - 4) \ 2).PadLeft(2, "0")
        ' Rebuilds the string with the computed length in characters 3 and 4; this relies on Start
        ' and CmdLength each being exactly two characters.
        pProtocolString = Mid(pProtocolString, 1, 2) & pProtocolDataBytes.CmdLength _
        & Mid(pProtocolString, 5, Len(pProtocolString) - 4)

        Dim bcc As Integer = 0
        ' Reading starts at character i * 2 + 1 = 3, so the Start byte is left out of the XOR
        ' while the length byte is included.
        For i = 1 To Len(pProtocolString)
            bcc = bcc Xor HexToByte(Mid(pProtocolString, i * 2 + 1, 2))
        Next

        ' Keeps characters 3 and 4 of the DecToHex result as the check byte.
        pProtocolDataBytes.BCC = Mid(DecToHex(bcc), 3, 2)
        pProtocolString = pProtocolString & pProtocolDataBytes.BCC

        RaiseEvent BitSequence_Changed()
    End Sub

    Private Sub ComboBox_TX_CommandMode_CMD1_Mode_Cmd_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        GenerateProtocolData()
    End Sub

    ''' <summary>
    ''' Order matters: the clear resets every slot that the three builders may leave untouched, and
    ''' the string is built only after all slots are set.
    ''' </summary>
    Private Sub GenerateProtocolData()
        Me.ClearProtocolData()
        Me.Build_Command_Field_1()
        Me.Build_Command_Field_2()
        Me.Build_Command_Field_3()
        Me.BuildProtocolString()
    End Sub

    Private Sub ClearProtocolData()
        ' ReDim with an upper bound of 18 gives indices 0 to 18 and creates the array on the first
        ' call.
        ReDim Preserve pProtocolDataBytes.Data(18)
        ' Start is fixed at "01". CmdLength starts as a two-character placeholder so that
        ' BuildProtocolString can cut it out by position.
        pProtocolDataBytes.Start = "01"
        pProtocolDataBytes.CmdLength = "00"
        pProtocolDataBytes.CmdField1 = ""
        pProtocolDataBytes.CmdField2 = ""
        pProtocolDataBytes.CmdField3 = ""
        pProtocolDataBytes.PowerBurst1 = ""
        pProtocolDataBytes.PowerPause = ""
        pProtocolDataBytes.PowerBurst2 = ""
        pProtocolDataBytes.toffLowLSB = ""
        pProtocolDataBytes.toffLowMSB = ""
        pProtocolDataBytes.tonLowLSB = ""
        pProtocolDataBytes.tonLowMSB = ""
        pProtocolDataBytes.toffHighLSB = ""
        pProtocolDataBytes.toffHighMSB = ""
        pProtocolDataBytes.tonHighLSB = ""
        pProtocolDataBytes.tonHighMSB = ""
        pProtocolDataBytes.DataLenght = ""
        pProtocolDataBytes.BCC = ""

        Dim i As Integer
        For i = 0 To 17
            pProtocolDataBytes.Data(i) = ""
        Next
    End Sub

    ''' <summary>
    ''' Sets the enable state of the burst and data text boxes, fills their slots, and encodes which
    ''' optional parts are present as bits of command field 1.
    ''' </summary>
    Private Sub Build_Command_Field_1()
        Dim CMD1Value As Integer = 0
        Dim DataLenght As Integer

        CMD1Value = 0

        '''''''''''''''''' Power Timing Power Burst 1
        If CheckBox_CMD1_Power_Burst_1.Checked Then
            ' Flag values in field 1: burst 1 adds 8, burst 2 adds 32, data adds 64, and 128 is
            ' always added. Burst 1 with data gives 8 + 64 + 128 = 200, or "C8".
            CMD1Value = CMD1Value + 8
            Textbox_Power_Burst_1_Timing.Enabled = True

            If IsNumeric(Textbox_Power_Burst_1_Timing.Text) AndAlso Textbox_Power_Burst_1_Timing.Text >= 0 Then

                ' Values of 65536 and above cannot fit in two bytes, so both slots become "FF".
                If CUInt(Textbox_Power_Burst_1_Timing.Text) < 65536 Then      ' check maximum value for Power_Pause
                    Dim LSB As Byte
                    Dim MSB As Byte

                    ' For 1000 (&H03E8), LSB = &HE8 and MSB = &H0300 / 256 = 3.
                    LSB = CUInt(Textbox_Power_Burst_1_Timing.Text) And &HFF
                    MSB = (CUInt(Textbox_Power_Burst_1_Timing.Text) And &HFF00) / 256

                    ' The high byte goes into PowerBurst1 and the low byte into the PowerPause
                    ' slot, so the 1000 example gives "03" then "E8" in the string.
                    pProtocolDataBytes.PowerBurst1 = Convert.ToString(MSB, 16).PadLeft(2, "0").ToUpper
                    pProtocolDataBytes.PowerPause = Convert.ToString(LSB, 16).PadLeft(2, "0").ToUpper
                Else
                    pProtocolDataBytes.PowerBurst1 = "FF"
                    pProtocolDataBytes.PowerPause = "FF"
                End If
            Else
                ' "??" stands in the command string in place of a byte when the text is not
                ' numeric or is negative.
                pProtocolDataBytes.PowerBurst1 = "??"
                pProtocolDataBytes.PowerPause = "??"
            End If
        Else
            Textbox_Power_Burst_1_Timing.Enabled = False
            ' When the box is unchecked, the low-byte slot is already empty from
            ' ClearProtocolData, so both bytes drop out of the string.
            pProtocolDataBytes.PowerBurst1 = ""
        End If

        '''''''''''''''''' Power Timing Power Burst 2
        If CheckBox_CMD1_Power_Burst_2.Checked Then
            CMD1Value = CMD1Value + 32
            Textbox_Power_Burst_2_Timing.Enabled = True
            If IsNumeric(Textbox_Power_Burst_2_Timing.Text) AndAlso Textbox_Power_Burst_2_Timing.Text >= 0 Then
                ' The range check uses CInt here, while the byte split below uses CUInt.
                If CInt(Textbox_Power_Burst_2_Timing.Text) < 65536 Then      ' check maximum value for Power_Pause
                    Dim LSB As Byte
                    Dim MSB As Byte

                    LSB = CUInt(Textbox_Power_Burst_2_Timing.Text) And &HFF
                    MSB = (CUInt(Textbox_Power_Burst_2_Timing.Text) And &HFF00) / 256
                    pProtocolDataBytes.PowerBurst2 = Convert.ToString(MSB, 16).PadLeft(2, "0").ToUpper
                    ' Burst 2 places its high byte in PowerBurst2 and its low byte in the
                    ' toffLowLSB slot.
                    pProtocolDataBytes.toffLowLSB = Convert.ToString(LSB, 16).PadLeft(2, "0").ToUpper

                Else
                    pProtocolDataBytes.PowerBurst2 = "FF"
                    pProtocolDataBytes.toffLowLSB = "FF"
                End If
            Else
                pProtocolDataBytes.PowerBurst2 = "??"
                pProtocolDataBytes.toffLowLSB = "??"
            End If
        Else
            Textbox_Power_Burst_2_Timing.Enabled = False
            pProtocolDataBytes.PowerBurst2 = ""
        End If

        '''''''''''''''' Data 
        If Me.CheckBox_CMD1_Data.Checked Then
            Me.TextBox_Data_Data.Enabled = True
            Me.TextBox_Data_TX_Bits.Enabled = True
            Me.TextBox_Data_DataLength.Enabled = True

            CMD1Value = CMD1Value + 64
            ' Two hex digits make one byte, and an odd digit rounds up: "ABC" gives (3 + 1) \ 2 =
            ' 2.
            DataLenght = (Len(Me.TextBox_Data_Data.Text) + 1) \ 2
            Me.TextBox_Data_DataLength.Text = DataLenght


            ' Data(0) carries the TX bit count. It is "00" when empty and "??" when not numeric.
            ' PadLeft only widens, so values above 255 produce more than two digits.
            If Len(Me.TextBox_Data_TX_Bits.Text) = 0 Then
                pProtocolDataBytes.Data(0) = "00"
            ElseIf Not IsNumeric(Me.TextBox_Data_TX_Bits.Text) Then
                pProtocolDataBytes.Data(0) = "??"
            Else
                pProtocolDataBytes.Data(0) = Hex(CLng(Me.TextBox_Data_TX_Bits.Text)).PadLeft(2, "0")
            End If

            ' A single digit becomes one zero-padded byte, so the expected RX count lands in
            ' Data(2).
            If Len(Me.TextBox_Data_Data.Text) = 1 Then
                pProtocolDataBytes.Data(1) = Mid(Me.TextBox_Data_Data.Text, 1, 1).PadLeft(2, "0")
                If Len(Me.TextBox_Expected_RX_Bytes.Text) = 0 Then
                    pProtocolDataBytes.Data(2) = "00"
                ElseIf Not IsNumeric(Me.TextBox_Expected_RX_Bytes.Text) Then
                    pProtocolDataBytes.Data(2) = "??"
                Else
                    pProtocolDataBytes.Data(2) = Hex(Me.TextBox_Expected_RX_Bytes.Text).PadLeft(2, "0")
                End If

            Else
                Dim j As Integer = 1
                ' Walks pairs from the right, so bytes are stored last pair first. "ABCD" gives
                ' Data(1) = "CD" and Data(2) = "AB", with RX in Data(3). Empty text skips the loop
                ' and RX goes into Data(1).
                For i As Integer = Len(Me.TextBox_Data_Data.Text) - 1 To 1 Step -2
                    pProtocolDataBytes.Data(j) = Mid(Me.TextBox_Data_Data.Text, i, 2)
                    j += 1
                    ' Reaching i = 2 means the length is odd. "ABC" stores "BC", then the leftover
                    ' first digit as "0A", and stops before i would go to 0.
                    If i = 2 Then
                        pProtocolDataBytes.Data(j) = Mid(Me.TextBox_Data_Data.Text, 1, 1).PadLeft(2, "0")
                        j = j + 1
                        Exit For
                    End If
                Next

                ' j now points just past the last data byte, so the expected RX count follows the
                ' data directly.
                If Len(Me.TextBox_Expected_RX_Bytes.Text) = 0 Then
                    pProtocolDataBytes.Data(j) = "00"
                ElseIf Not IsNumeric(Me.TextBox_Expected_RX_Bytes.Text) Then
                    pProtocolDataBytes.Data(j) = "??"
                Else
                    pProtocolDataBytes.Data(j) = Hex(Me.TextBox_Expected_RX_Bytes.Text).PadLeft(2, "0")
                End If

            End If
        Else
            Me.TextBox_Data_Data.Enabled = False
            Me.TextBox_Data_TX_Bits.Enabled = False
            Me.TextBox_Data_DataLength.Enabled = False
            ' Without data, Data(0) holds the expected RX count instead, with "FF" when the box is
            ' empty.
            If Len(Me.TextBox_Expected_RX_Bytes.Text) = 0 Then
                pProtocolDataBytes.Data(0) = "FF"
            ElseIf Not IsNumeric(Me.TextBox_Expected_RX_Bytes.Text) Then
                pProtocolDataBytes.Data(0) = "??"
            Else
                pProtocolDataBytes.Data(0) = Hex(Me.TextBox_Expected_RX_Bytes.Text).PadLeft(2, "0")

            End If
        End If

        CMD1Value = CMD1Value + 128
        ' Bit 7 is always set, so this field ranges from "80" to "E8".
        pProtocolDataBytes.CmdField1 = Hex(CMD1Value).PadLeft(2, "0")
    End Sub

    ''' <summary>
    ''' Encodes wireless sync and the downlink timing choice into command field 2.
    ''' </summary>
    Private Sub Build_Command_Field_2()
        Dim CMD2Value As Byte = 0

        If Me.CheckBox_CMD2_Wireless_Sync.Checked Then
            ' The largest possible sum is 2 + 40 + 128 = 170, which stays within Byte.
            CMD2Value = CMD2Value + 2               ' Bit 1 Wireless Sync bit=1 Wireless sync enabled
        End If
        '
        With Me.ComboBox_Cmd_Field_2_DownlinkTiming
            ' The timing choice uses bits 3 to 5: PWM 0, PWM auto 8, PPM 16, BLC HDX+ 24, BLC with
            ' SOF/EOF 32, BLC with SOF only 40. Text matching no entry adds nothing.
            Select Case .Text
                Case PWM
                    ' add nothing
                Case PWM_Auto
                    CMD2Value = CMD2Value + 8
                Case PPM
                    CMD2Value = CMD2Value + 16
                Case BLC_HDXplus
                    CMD2Value = CMD2Value + 16 + 8
                Case BLC_Auto_SOF_EOF
                    CMD2Value = CMD2Value + 32
                Case BLC_Auto_SOF
                    CMD2Value = CMD2Value + 32 + 8
            End Select
        End With
        ' Bit 7 is always set. Sync with PPM gives 2 + 16 + 128 = 146, or "92".
        CMD2Value = CMD2Value + 128
        pProtocolDataBytes.CmdField2 = Hex(CMD2Value).PadLeft(2, "0")
    End Sub

    ''' <summary>
    ''' Encodes the special TX mode in bits 0 and 1, and "send t_on first" in bit 2, into command
    ''' field 3.
    ''' </summary>
    Private Sub Build_Command_Field_3()
        Dim CMD3Value As Byte = 0
        With Me.ComboBox_Cmd_Field_3_Special_TX_Mode
            Select Case .Text
                Case TXMode_Normal
                    ' add nothing
                Case TXMode_TX_on_after_downlink
                    CMD3Value = CMD3Value + 1
                Case TXMode_TX_on_after_uplink
                    CMD3Value = CMD3Value + 2
            End Select
        End With

        If Me.CheckBox_CMD3_Send_t_on_First.Checked Then
            CMD3Value = CMD3Value + 4
        End If

        ' Unlike fields 1 and 2, no 128 is added, so this field ranges from "00" to "06".
        pProtocolDataBytes.CmdField3 = Hex(CMD3Value).PadLeft(2, "0")

    End Sub

    ''' <summary>
    ''' Rebuilds the whole sequence from scratch, like every handler below.
    ''' </summary>
    Private Sub CheckBox_TX_CommandMode_CMD1_FBCC_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        GenerateProtocolData()
    End Sub

    ''' <summary>
    ''' Every handler here discards the old slots and rebuilds them all, so the order in which
    ''' events arrive does not affect the result.
    ''' </summary>
    Private Sub CheckBox_TX_CommandMode_CMD1_Power_Burst_1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox_CMD1_Power_Burst_1.CheckedChanged
        GenerateProtocolData()
    End Sub

    Private Sub CheckBox_TX_CommandMode_CMD1_Power_Pause_Duration_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        GenerateProtocolData()
    End Sub


    Private Sub CheckBox_TX_CommandMode_CMD1_Power_Burst_2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox_CMD1_Power_Burst_2.CheckedChanged
        GenerateProtocolData()
    End Sub

    Private Sub CheckBox_TX_CommandMode_CMD1_Data_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox_CMD1_Data.CheckedChanged
        GenerateProtocolData()
    End Sub

    Private Sub Textbox_TX_CommandMode_Power_Burst_1_Timing_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Textbox_Power_Burst_1_Timing.TextChanged
        GenerateProtocolData()
    End Sub

    Private Sub Textbox_TX_CommandMode_Power_Power_Pause_Duration_Timing_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        GenerateProtocolData()
    End Sub

    Private Sub Textbox_TX_CommandMode_Power_Power_Burst_2_Timing_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Textbox_Power_Burst_2_Timing.TextChanged
        GenerateProtocolData()
    End Sub

    Private Sub CheckBox_TX_CommandMode_CMD2_Special_Write_Timing_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        GenerateProtocolData()
    End Sub

    Private Sub CheckBox_TX_CommandMode_CMD2_Wireless_Sync_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox_CMD2_Wireless_Sync.CheckedChanged
        GenerateProtocolData()
    End Sub

    Private Sub CheckBox_TX_CommandMode_CMD2_DBCC_Calculation_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        GenerateProtocolData()
    End Sub

    Private Sub Textbox_TX_CommandMode_Power_toffLow_Timing_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        GenerateProtocolData()
    End Sub

    Private Sub Textbox_TX_CommandMode_Power_tonLow_Timing_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        GenerateProtocolData()
    End Sub

    Private Sub Textbox_TX_CommandMode_Power_toffHigh_Timing_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        GenerateProtocolData()
    End Sub

    Private Sub Textbox_TX_CommandMode_Power_tonHigh_Timing_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        GenerateProtocolData()
    End Sub

    Private Sub CheckBox_CMD3_Special_TX_MODE_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        GenerateProtocolData()
    End Sub

    Private Sub CheckBox_CMD3_Send_t_on_First_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox_CMD3_Send_t_on_First.CheckedChanged
        GenerateProtocolData()
    End Sub

    Private Sub CheckBox_CMD3_Immo_Pass_Entry_0_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        GenerateProtocolData()
    End Sub

    Private Sub CheckBox_CMD3_Immo_Pass_Entry_1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        GenerateProtocolData()
    End Sub

    Private Sub CheckBox_CMD3_Send_Raw_Data_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        GenerateProtocolData()
    End Sub

    ''' <summary>
    ''' Upper-cases the data text and tints it Tomato when IsHexStr rejects it; the rebuild runs
    ''' only for text that passes.
    ''' </summary>
    Private Sub TextBox_Data_Data_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim pos As Integer = Me.TextBox_Data_Data.SelectionStart
        ' Assigning Text moves the caret, so the position saved above is restored on the next
        ' line.
        Me.TextBox_Data_Data.Text = Me.TextBox_Data_Data.Text.ToUpper
        Me.TextBox_Data_Data.SelectionStart = pos

        If IsHexStr(Me.TextBox_Data_Data.Text) Then
            Me.TextBox_Data_Data.BackColor = SystemColors.Window
            GenerateProtocolData()
        Else
            Me.TextBox_Data_Data.BackColor = Color.Tomato
        End If
    End Sub

    ''' <summary>
    ''' Fires during the constructor as well as on user selection.
    ''' </summary>
    Private Sub ComboBox_Cmd_Field_2_DownlinkTiming_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Cmd_Field_2_DownlinkTiming.SelectedIndexChanged
        GenerateProtocolData()
    End Sub

    Private Sub TextBox_Data_TX_Bits_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Data_TX_Bits.TextChanged
        GenerateProtocolData()
    End Sub

    Private Sub TextBox_Expected_RX_Bytes_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        GenerateProtocolData()
    End Sub


    ''' <summary>
    ''' Rebuilds on every edit, including text that is not hex; the data loop copies characters as
    ''' they stand.
    ''' </summary>
    Private Sub TextBox_Data_Data_TextChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Data_Data.TextChanged
        GenerateProtocolData()
    End Sub

    ''' <summary>
    ''' The expected RX count can sit in Data(0), Data(2) or a later index, depending on the data
    ''' settings, so any change requires a full rebuild.
    ''' </summary>
    Private Sub TextBox_Expected_RX_Bytes_TextChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Expected_RX_Bytes.TextChanged
        GenerateProtocolData()
    End Sub

    ''' <summary>
    ''' Also fires when the constructor selects the first TX mode, which makes this the final
    ''' rebuild of construction.
    ''' </summary>
    Private Sub ComboBox_Cmd_Field_3_Special_TX_Mode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Cmd_Field_3_Special_TX_Mode.SelectedIndexChanged
        GenerateProtocolData()
    End Sub
End Class
