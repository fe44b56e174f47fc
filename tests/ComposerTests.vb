''' <summary>
''' The frame each composer tab shows in TX Data, as the form joins the tabs.
''' </summary>
Public Class ComposerTests

    <Fact>
    Sub LegacyFrame()
        ' MainForm shows the form once and then returns the same instance, so the settings left by
        ' one test carry into the next; that is why this test puts back the boxes it changes.
        Dim Form = MainForm()
        Form.TabControl_TX_Protocol_Selection.SelectedIndex = 0
        ' Length 02 counts the bytes 08 and 32, and the BCC is 02 Xor 08 Xor 32 = 38.
        Assert.Equal("0102083238", Form.TB_MR_TX_Data.Text)
        With Form.Legacy_Microreader_LMP1
            .ComboBox_TX_CommandMode_CMD1_Mode_Cmd.SelectedItem = "Send SW version"
            ' Only the command byte changes, from 08 to 0B, so the BCC becomes 02 Xor 0B Xor 32 =
            ' 3B.
            Assert.Equal("01020B323B", Form.TB_MR_TX_Data.Text)
            .ComboBox_TX_CommandMode_CMD1_Mode_Cmd.SelectedItem = "Single"
            ' A negative timing is no byte; a fraction is dropped.
            .Textbox_TX_CommandMode_Power_Burst_1_Timing.Text = "-5"
            ' The BCC 0A equals 02 Xor 08, the same result as if the ?? byte were 00.
            Assert.Equal("010208??0A", Form.TB_MR_TX_Data.Text)
            .Textbox_TX_CommandMode_Power_Burst_1_Timing.Text = "1.5"
            ' 1.5 gives the byte 01, and 02 Xor 08 Xor 01 = 0B.
            Assert.Equal("010208010B", Form.TB_MR_TX_Data.Text)
            .Textbox_TX_CommandMode_Power_Burst_1_Timing.Text = "50"
            .CheckBox_TX_CommandMode_CMD1_Cmd1_Expansion.Checked = True
            .CheckBox_TX_CommandMode_CMD2_Special_Write_Timing.Checked = True
            .Textbox_TX_CommandMode_Power_toffLow_Timing.Text = "300.5"
            ' With the expansion the command byte reads 88, and the 50 of power burst 1 stays 32;
            ' 300.5 drops to 300 = 012C, written low byte first as 2C01.
            Assert.Contains("8801322C01", Form.TB_MR_TX_Data.Text)
            .CheckBox_TX_CommandMode_CMD2_Special_Write_Timing.Checked = False
            ' Both boxes are unchecked again so that later tests start from the plain frame
            ' 0102083238.
            .CheckBox_TX_CommandMode_CMD1_Cmd1_Expansion.Checked = False
        End With
        ' A frame read right after construction has no field 2.
        Assert.Equal("0102083238", New Global.Microreader.clsLegacy_Microreader_LMP().ProtocolString)
    End Sub

    <Fact>
    Sub BitSequenceFrame()
        Dim Form = MainForm()
        Form.TabControl_TX_Protocol_Selection.SelectedIndex = 1
        ' Length 06 counts the six bytes 88 80 00 00 32 0D, and XORing them with 06 gives the BCC
        ' 31.
        Assert.Equal("010688800000320D31", Form.TB_MR_TX_Data.Text)
        With Form.Bit_Sequence_BSP1
            .CheckBox_CMD1_Data.Checked = True
            .TextBox_Data_TX_Bits.Text = "16"
            .TextBox_Data_Data.Text = "ABCD"
            ' Checking data turns the first byte into C8 and adds the bit count 16 = 10 and the
            ' data ABCD with its bytes swapped, as CDAB; the length grows to 09.
            Assert.Equal("0109C88000003210CDAB0D08", Form.TB_MR_TX_Data.Text)
            ' Text that is no number, or a negative time, stands as "??".
            .TextBox_Data_TX_Bits.Text = "x"
            ' The BCC 18 is the previous 08 Xor 10, so the ?? byte is left out of it.
            Assert.Equal("0109C880000032??CDAB0D18", Form.TB_MR_TX_Data.Text)
            .CheckBox_CMD1_Data.Checked = False
            Dim Expected As String = .TextBox_Expected_RX_Bytes.Text
            .TextBox_Expected_RX_Bytes.Text = "x"
            ' The expected byte count is the byte before the BCC; as ?? it drops out of the BCC,
            ' giving 06 Xor 88 Xor 80 Xor 32 = 3C.
            Assert.Equal("01068880000032??3C", Form.TB_MR_TX_Data.Text)
            .TextBox_Expected_RX_Bytes.Text = Expected
            .Textbox_Power_Burst_1_Timing.Text = "-5"
            ' The bytes 00 32 of burst 1 become ????, and the BCC falls to 06 Xor 88 Xor 80 Xor 0D
            ' = 03.
            Assert.Equal("0106888000????0D03", Form.TB_MR_TX_Data.Text)
            .Textbox_Power_Burst_1_Timing.Text = "50"
            .CheckBox_CMD1_Power_Burst_2.Checked = True
            .Textbox_Power_Burst_2_Timing.Text = "-5"
            ' Burst 2 turns the first byte into A8 and adds two bytes, here ????, which raises the
            ' length to 08.
            Assert.Equal("0108A880000032????0D1F", Form.TB_MR_TX_Data.Text)
            .CheckBox_CMD1_Power_Burst_2.Checked = False
        End With
    End Sub

    <Fact>
    Sub EasyCodeFrame()
        Dim Form = MainForm()
        Form.TabControl_TX_Protocol_Selection.SelectedIndex = 2
        ' Length 03 counts 80 00 00, and the BCC is 03 Xor 80 = 83.
        Assert.Equal("010380000083", Form.TB_MR_TX_Data.Text)
        With Form.Easy_Code_Mode1
            .ComboBox_Device.SelectedIndex = 4
            .ComboBox_Command.SelectedIndex = 1
            .TextBox_Param1.Text = "3"
            ' Device index 4 gives 03 and command index 1 gives 01, and the block number 3 adds a
            ' fourth byte: 04 Xor 80 Xor 03 Xor 01 Xor 03 = 85.
            Assert.Equal("01048003010385", Form.TB_MR_TX_Data.Text)
            ' A block number that is no number counts as 0, as an empty box does.
            .TextBox_Param1.Text = "x"
            Assert.Equal("01048003010086", Form.TB_MR_TX_Data.Text)
            .ComboBox_Command.SelectedItem = "Read Multi Block"
            .TextBox_Param1.Text = ""
            ' Read Multi Block puts 03 in the command byte and the empty box gives 00, so the BCC
            ' is 84.
            Assert.Equal("01048003030084", Form.TB_MR_TX_Data.Text)
            .ComboBox_Device.SelectedIndex = 0
        End With
    End Sub

    <Fact>
    Sub SetupModeFrame()
        Dim Form = MainForm()
        Form.TabControl_TX_Protocol_Selection.SelectedIndex = 3
        With Form.Setup_Mode1
            .ComboBox_Parameter.SelectedIndex = 0
            ' Parameter 00 is not in QueryWithFF, so an empty value sends no value byte: 02 Xor 83
            ' Xor 00 = 81.
            Assert.Equal("0102830081", Form.TB_MR_TX_Data.Text)
            ' Queried with FF, as Reader_Status.Get_Downlink_CRC_HDXplus sends it.
            .ComboBox_Parameter.SelectedItem = "20 Downlink CRC HDX+"
            ' 03 Xor 83 Xor 20 Xor FF = 5F.
            Assert.Equal("01038320FF5F", Form.TB_MR_TX_Data.Text)
            .ComboBox_Parameter.SelectedItem = "40 Serial Port Speed"
            .TextBox_Value.Text = "6"
            ' The single digit 6 is padded to 06, and the BCC is 03 Xor 83 Xor 40 Xor 06 = C6.
            Assert.Equal("0103834006C6", Form.TB_MR_TX_Data.Text)
            .TextBox_Value.Text = "6X"
            Assert.Equal(Drawing.Color.Tomato, .TextBox_Value.BackColor)
            ' Text that is not hex skips BuildProtocolString, so the frame stays the last valid
            ' one.
            Assert.Equal("0103834006C6", Form.TB_MR_TX_Data.Text)
            .TextBox_Value.Text = ""
        End With
    End Sub

End Class
