Imports Microreader

''' <summary>
''' The tabs and menus that talk to the reader, with the stand-in reader answering on COM1.
''' </summary>
Public Class SerialTests

    Private Shared Function Display() As clsECM_Response_Display_short
        ' The designer field is cast to the short response display so that its boxes and
        ' indicators can be read.
        Return CType(MainForm().ClsECM_Response_Display_short1, clsECM_Response_Display_short)
    End Function

    <Fact>
    Sub StoredPortIsReadBackAndBaudRateSet()
        Dim Dialog = MainForm().SerialUtil
        Try
            ' This entry is written as the port list shows it, with the port name in parentheses.
            Dialog.CB_Comport.Items.Add("USB Serial Port (COM3)")
            Dialog.CB_Comport.SelectedIndex = 0
            ' Selecting it stores only the name inside the parentheses, COM3, in the registry.
            Assert.Equal("COM3", My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microreader_MRD2", "Port", Nothing))
            clsSerialUtil.Port.PortName = "COM1"
            ' Constructing clsSerialUtil reads the stored name back into the shared Port,
            ' replacing the COM1 set just before.
            Dim Restarted As New clsSerialUtil
            Assert.Equal("COM3", clsSerialUtil.Port.PortName)
            Dialog.CB_Baudrate.SelectedItem = "115200"
            ' The baud rate box sets the shared port at once.
            Assert.Equal(115200, clsSerialUtil.Port.BaudRate)
        Finally
            Dialog.CB_Baudrate.SelectedItem = "9600"
            Dialog.CB_Comport.Items.Clear()
            ' The registry and the port go back to COM1, where the reader answers.
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microreader_MRD2", "Port", "COM1")
            clsSerialUtil.Port.PortName = "COM1"
        End Try
    End Sub

    <Fact>
    Sub LegacySendIsDecoded()
        Dim Form = MainForm()
        Form.TabControl_TX_Protocol_Selection.SelectedIndex = 0
        ' On the Legacy tab, Send transmits the composer's frame 0102083238.
        Click(Form.Button_Send)
        Dim Answer As String = Form.TB_MR_RX_Data.Text
        ' The answer starts with the start byte 01, the length 0B and then 1C.
        Assert.StartsWith("010B1C", Answer)
        Assert.Equal("RO Transponder", Form.TB_Tab_RX_Statustext.Text)
        Assert.True(Form.CheckBox_Tab_RX_Startbyte.Checked And Form.CheckBox_Tab_RX_DBCC_OK.Checked And Form.CheckBox_Tab_RX_FBCC_OK.Checked)
        ' Skipping the six characters of 01, 0B and 1C, the next 20 characters are ten data bytes;
        ' together with 1C they are the 11 bytes that 0B counts, and the BCC follows.
        Assert.Equal(Mid(Answer, 7, 20), Form.TB_Tab_RX_Data.Text)
        ' The BCC box shows the last byte of the answer.
        Assert.Equal(Right(Answer, 2), Form.TB_Tab_RX_BCC.Text)
    End Sub

    <Fact>
    Sub BitSequenceSendIsDecoded()
        Dim Form = MainForm()
        Form.TabControl_TX_Protocol_Selection.SelectedIndex = 1
        Click(Form.Button_Send)
        ' The answer has length 0F, and its first byte after the length is 00.
        Assert.StartsWith("010F0080", Form.TB_MR_RX_Data.Text)
        Assert.Equal("Raw Data", Display.TextBox_SelectionStatus.Text)
        ' The first data box shows 26 hex characters, which is 13 bytes.
        Assert.Equal(26, Display.TextBox_Data1.Text.Length)
        Assert.Equal("BCC Ok", Display.Indicator_BCC.Text)
    End Sub

    <Fact>
    Sub EasyCodeProgramThenRead()
        Dim Form = MainForm()
        Form.TabControl_TX_Protocol_Selection.SelectedIndex = 2
        With Form.Easy_Code_Mode1
            .ComboBox_Device.SelectedItem = "HDX+Transponder"
            .ComboBox_Command.SelectedItem = "Program"
            .TextBox_Param1.Text = "3"
            .TextBox_Param2.Text = "CAFEBABE"
            Click(Form.Button_Send)
            ' The answer holds two zero bytes: length 02, and the BCC is 02 Xor 00 Xor 00 = 02.
            Assert.Equal("0102000002", Form.TB_MR_RX_Data.Text)
            Assert.Equal("No Error", Display.TextBox_Status2_Description.Text)

            .ComboBox_Command.SelectedItem = "General Read"
            .TextBox_Param1.Text = "3"
            Click(Form.Button_Send)
            Assert.Equal("Data 32 Bits", Display.Help_Data1.Text)
            ' Reading block 3 gives back the CAFEBABE programmed above, shown as 32 data bits.
            Assert.Equal("CAFEBABE", Display.TextBox_Data1.Text)
            Assert.Equal("Length Byte Ok", Display.Indicator_LengthByte.Text)
            ' Device index 0 is put back for later tests.
            .ComboBox_Device.SelectedIndex = 0
        End With
    End Sub

    <Fact>
    Sub SetupModeSendShowsReturnValues()
        Dim Form = MainForm()
        Form.TabControl_TX_Protocol_Selection.SelectedIndex = 3
        Form.Setup_Mode1.ComboBox_Parameter.SelectedIndex = 0
        Click(Form.Button_Send)
        ' The reader answers parameter 00 with 01 0A, and the BCC is 02 Xor 01 Xor 0A = 09.
        Assert.Equal("0102010A09", Form.TB_MR_RX_Data.Text)
        ' The return values are the answer without 01, 02 and the BCC 09.
        Assert.Equal("010A", Form.Setup_Mode1.TextBox_ReturnValues.Text)

        ' No answer, and an answer too short for a frame, have no return values.
        Dim Simulator = Global.Microreader.My.MyProject.Forms.Debug
        Try
            ' This frame is typed over the composer's frame with the BCC 80 where 81 is right, so
            ' the reader gives no answer.
            Form.TB_MR_TX_Data.Text = "0102830080"
            Click(Form.Button_Send)
            Assert.Equal("", Form.Setup_Mode1.TextBox_ReturnValues.Text)
            ' The simulator table pairs a request with the answer to give, and 0101 is only two
            ' bytes.
            Simulator.TextBox_ReaderSim_Table.Text = "0102830080 0101"
            Simulator.RadioButton_ReaderSim_On.Checked = True
            Click(Form.Button_Send)
            Assert.Equal("", Form.Setup_Mode1.TextBox_ReturnValues.Text)
        Finally
            Simulator.RadioButton_ReaderSim_Off.Checked = True
            ' The TX box gets the composer's frame back.
            Form.TB_MR_TX_Data.Text = Form.Setup_Mode1.ProtocolString
        End Try
    End Sub

    <Fact>
    Sub ReaderTabCalculatesLengthAndBCC()
        Dim Form = MainForm()
        ' The command has length 00 and no BCC; the two boxes checked below fill both in.
        Form.TB_Reader_Command.Text = "01008300"
        Form.CB_Reader_Calc_Length.Checked = True
        Form.CB_Reader_AddBCC.Checked = True
        Click(Form.Button_Reader_Send)
        ' The length becomes 02 for 83 00, and the BCC 02 Xor 83 Xor 00 = 81 is appended.
        Assert.Equal("0102830081", Form.TB_Reader_TX.Text)
        ' Each answer goes into the log followed by a CrLf.
        Assert.Equal("0102010A09" & vbCrLf, Form.TB_Reader_RX.Text)
        Click(Form.Button_Reader_Clear)
        Assert.Equal("", Form.TB_Reader_RX.Text)

        ' The X makes the command no hex string, so the send is refused with a message and nothing
        ' is logged.
        Form.TB_Reader_Command.Text = "0100830X"
        Assert.Equal({"TX Data must be hex digits, at most 101 bytes."}, MessagesOf(Sub() Click(Form.Button_Reader_Send)))
        Assert.Equal("", Form.TB_Reader_RX.Text)
    End Sub

    <Fact>
    Sub ScriptSendsFramesAndDelays()
        Dim Form = MainForm()
        ' The script sends two frames with a 50 delay between them.
        Form.TB_Script_In.Text = "0102830081" & vbCrLf & "<DLY 50>" & vbCrLf & "0102830180"
        Click(Form.Button_TabPage_Script_Execute)
        ' There is one output line for each input line, with Delay for the delay line; the last
        ' empty entry follows the closing CrLf.
        Assert.Equal({"0102010A09", "Delay", "0102020101", ""}, Form.TB_Script_Out.Lines)
        Click(Form.Button_TabPage_Script_Clear_Out)
        Click(Form.Button_TabPage_Script_Clear_In)
        ' Both clear buttons empty their boxes.
        Assert.Equal("", Form.TB_Script_Out.Text & Form.TB_Script_In.Text)

        ' A line that is no hex frame stops the script.
        Form.TB_Script_In.Text = "0102830081" & vbCrLf & "01 02 83 01 80" & vbCrLf & "0102830180"
        ' The spaces make the second line no hex string.
        Assert.Equal({"TX Data must be hex digits, at most 101 bytes."}, MessagesOf(Sub() Click(Form.Button_TabPage_Script_Execute)))
        ' Only the first line was answered, and the third was never sent.
        Assert.Equal({"0102010A09", ""}, Form.TB_Script_Out.Lines)
    End Sub

    ''' <summary>
    ''' A line sends its own bytes only: here the bytes after a short line's frame would be the
    ''' XOFF that an earlier, longer line left in the buffer, and the reader would fall silent.
    ''' </summary>
    <Fact>
    Sub ScriptSendsOnlyTheLinesBytes()
        Dim Form = MainForm()
        ' The first frame fills six buffer bytes, 01 03 83 45 13 D6. The four bytes of 01010001
        ' overwrite only 01 03 83 45, which leaves 13, the XOFF character, right after them.
        Form.TB_Script_In.Text = "0103834513D6" & vbCrLf & "01010001" & vbCrLf & "0102830081" & vbCrLf & "0103834564F5"
        Click(Form.Button_TabPage_Script_Execute)
        Assert.Equal("0102010A09", Form.TB_Script_Out.Lines(2))
    End Sub

    <Fact>
    Sub EmvSingleAndStopOnError()
        Dim Form = MainForm()
        Form.ComboBox_EMV_SelectCommand.SelectedItem = "Charge only read"
        ' This EMV command is the same frame as the Legacy tab's default.
        Assert.Equal("0102083238", Form.TB_EMV_Reader_Command.Text)
        Form.CheckBox_EMV_FirstResponseReference.Checked = True
        Form.TB_EMV_Reader_Command.Text = "0102O83238"
        ' A letter O in place of a zero is refused with the message, and the loop counter stays
        ' empty.
        Assert.Equal({"TX Data must be hex digits, at most 101 bytes."}, MessagesOf(Sub() Click(Form.Button_EMV_Reader_Send)))
        Assert.Equal("", Form.TB_EMV_LoopCount.Text)
        Form.TB_EMV_Reader_Command.Text = "0102083238"
        Click(Form.Button_EMV_Reader_Send)
        Assert.StartsWith("010B1C", Form.TB_EMV_Reader_RX.Text)
        ' With the first response as reference, the answer is copied into the reference box, which
        ' turns light green because the answer matches it.
        Assert.Equal(Form.TB_EMV_Reader_RX.Text, Form.TB_EMV_Reader_RX_Reference.Text)
        Assert.Equal(Drawing.Color.LightGreen, Form.TB_EMV_Reader_RX_Reference.BackColor)
        ' One loop has run.
        Assert.Equal("1", Form.TB_EMV_LoopCount.Text)

        Form.CheckBox_EMV_FirstResponseReference.Checked = False
        ' The real answer does not match this reference.
        Form.TB_EMV_Reader_RX_Reference.Text = "0102000002"
        Form.CB_EMV_Reader_Continuous.Checked = True
        Form.CB_EMV_Reader_StopOnError.Checked = True
        Try
            Click(Form.Button_EMV_Reader_Send)
            ' With stop on error, the continuous run ends after its first loop. The test then sees
            ' one loop, one error, a red reference box and the button back at Start.
            Assert.Equal("1", Form.TB_EMV_LoopCount.Text)
            Assert.Equal("1", Form.TB_EMV_ErrorCount.Text)
            Assert.Equal(Drawing.Color.Tomato, Form.TB_EMV_Reader_RX_Reference.BackColor)
            Assert.Equal("Start", Form.Button_EMV_Reader_Send.Text)
        Finally
            ' Both boxes are switched off again so that later sends run once.
            Form.CB_EMV_Reader_Continuous.Checked = False
            Form.CB_EMV_Reader_StopOnError.Checked = False
        End Try
    End Sub

    <Fact>
    Sub NoAnswerAndBCCError()
        Dim Form = MainForm()
        Form.TabControl_TX_Protocol_Selection.SelectedIndex = 0
        ' A frame whose BCC is wrong gets no answer from the reader.
        Form.TB_MR_TX_Data.Text = "0102083239"
        ' The wrong BCC 39, where 38 is right, gets no answer.
        Click(Form.Button_Send)
        ' With no answer the RX box shows this text, and the status box stays empty.
        Assert.Equal("Startbyte (0x01) not detected", Form.TB_MR_RX_Data.Text)
        Assert.Equal("", Form.TB_Tab_RX_Status.Text)
        Form.Legacy_Microreader_LMP1.UpdateProtocol = True

        ' An empty timing box puts "??" in the frame, which is not sent.
        Form.Legacy_Microreader_LMP1.Textbox_TX_CommandMode_Power_Burst_1_Timing.Text = ""
        Form.TB_MR_RX_Data.Clear()
        Assert.Equal({"TX Data must be hex digits, at most 101 bytes."}, MessagesOf(Sub() Click(Form.Button_Send)))
        Assert.Equal("", Form.TB_MR_RX_Data.Text)
        ' The box goes back to 50, which gives the byte 32 of the default frame.
        Form.Legacy_Microreader_LMP1.Textbox_TX_CommandMode_Power_Burst_1_Timing.Text = "50"

        ' CheckBCC is private, so it is found by reflection and given a whole answer as hex text.
        Dim CheckBCC = GetType(Global.Microreader.Microreader).GetMethod("CheckBCC", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        ' The right BCC for 0102010A is 09, so 08 brings the error message and 09 brings none.
        Assert.Equal({"Reader Response BCC Error."}, MessagesOf(Sub() CheckBCC.Invoke(Form, {"0102010A08"})))
        Assert.Empty(MessagesOf(Sub() CheckBCC.Invoke(Form, {"0102010A09"})))
    End Sub

    <Fact>
    Sub AnswersWithoutStartByteOrWithWrongBCC()
        Dim Form = MainForm()
        Dim Simulator = Global.Microreader.My.MyProject.Forms.Debug
        Form.TabControl_TX_Protocol_Selection.SelectedIndex = 2
        Form.Easy_Code_Mode1.ComboBox_Device.SelectedIndex = 0
        Simulator.RadioButton_ReaderSim_On.Checked = True
        Try
            ' This answer starts with 02 in place of the start byte 01.
            Simulator.TextBox_ReaderSim_Table.Text = "010380000083 020C0000BBBB3412CDAB7856341205"
            Click(Form.Button_Send)
            Assert.Equal("Start Byte Error", Display.Indicator_Startbyte.Text)
            ' The RX box turns red on this error, as it does on the BCC error below.
            Assert.Equal(Drawing.Color.Tomato, Display.TextBox_RX_from_Reader.BackColor)

            ' The start byte is right, but the BCC 05 does not match the XOR of the bytes from the
            ' length on, which is 44.
            Simulator.TextBox_ReaderSim_Table.Text = "010380000083 010C0000BBBB3412CDAB7856341205"
            Click(Form.Button_Send)
            Assert.Equal("BCC Error", Display.Indicator_BCC.Text)
            ' Despite the BCC error the data is still split out: the eight bytes after 0000BBBB.
            Assert.Equal("3412CDAB78563412", Display.TextBox_Data2.Text)
            Assert.Equal(Drawing.Color.Tomato, Display.TextBox_RX_from_Reader.BackColor)

            ' Low bit frequency and raw data, cut short after one frequency byte.
            Simulator.TextBox_ReaderSim_Table.Text = "010380000083 010300900596"
            Click(Form.Button_Send)
            ' The frame holds fewer bytes than low bit frequency with raw data needs, and the
            ' display reports this as a length byte error.
            Assert.Equal("Length Byte Error", Display.Indicator_LengthByte.Text)
        Finally
            ' The simulator is switched off so that later sends get the normal answers again.
            Simulator.RadioButton_ReaderSim_Off.Checked = True
        End Try
    End Sub

    <Fact>
    Sub CloseComPortAndExit()
        Dim Form = MainForm()
        Click(Form.Button_Send)
        ' Send leaves the port open.
        Assert.True(clsSerialUtil.Port.IsOpen)
        Form.CloseCOMPortToolStripMenuItem.PerformClick()
        Assert.False(clsSerialUtil.Port.IsOpen)
        ' A port that cannot be opened is no frame read.
        clsSerialUtil.Port.PortName = "COM9"
        Try
            ' Nothing can be opened on COM9, so Receive_Bin_COM shows the message and returns
            ' False.
            Assert.Contains("Can not open COM Port!", MessagesOf(Sub() Assert.False(Form.SerialUtil.Receive_Bin_COM(New Byte(100) {}))))
        Finally
            clsSerialUtil.Port.PortName = "COM1"
        End Try
        ' Send opens COM1 again before Exit is tested.
        Click(Form.Button_Send)
        Form.ExitToolStripMenuItem.PerformClick()
        Assert.False(clsSerialUtil.Port.IsOpen)
        ' Exit closes the port and disposes the form; My.Forms then hands later callers of
        ' MainForm a new instance.
        Assert.True(Form.IsDisposed)
    End Sub

    <Fact>
    Sub XoffPausesAContinuousModeAndXonResumesIt()
        Dim Form = MainForm()
        ' Frame(100) has 101 elements, the most the TX check allows for a frame.
        Dim Frame(100) As Byte
        Form.TabControl_TX_Protocol_Selection.SelectedIndex = 0
        Form.Legacy_Microreader_LMP1.ComboBox_TX_CommandMode_CMD1_Mode_Cmd.SelectedItem = "Cont. Normal Mode"
        Try
            Click(Form.Button_Send)
            ' In continuous mode the reader keeps sending, so a read without a new send still
            ' finds a frame.
            Assert.True(Form.SerialUtil.Receive_Bin_COM(Frame))
            Click(Form.Button_Xoff)
            ' While XOFF is in effect, nothing arrives.
            Assert.False(Form.SerialUtil.Receive_Bin_COM(Frame))
            Click(Form.Button_Xon)
            Assert.True(Form.SerialUtil.Receive_Bin_COM(Frame))
            ' After XON the frames flow again, and byte 2 is 1C, as in the single answers that
            ' start with 010B1C.
            Assert.Equal(&H1C, Frame(2))
        Finally
            Form.Legacy_Microreader_LMP1.ComboBox_TX_CommandMode_CMD1_Mode_Cmd.SelectedItem = "Single"
            ' The command goes back to Single and is sent, so that the reader leaves continuous
            ' mode.
            Click(Form.Button_Send)
        End Try
    End Sub

    <Fact>
    Sub ReaderTabLogsAContinuousModeUntilXoff()
        Dim Form = MainForm()
        ' The command byte is 09 where the single frame has 08, and the BCC 39 already fits, so
        ' length and BCC are not recalculated.
        Form.TB_Reader_Command.Text = "0102093239"
        Form.CB_Reader_Calc_Length.Checked = False
        Form.CB_Reader_AddBCC.Checked = False
        Form.TB_Reader_RX.Clear()
        Dim Ticks As Integer
        Try
            ' Should the button fail, the fourth tick sends XOFF itself, so that the loop ends.
            WithTimer(Sub() Click(Form.Button_Reader_Send),
                      Sub()
                          Ticks += 1
                          ' The timer ticks once a second inside the send loop, and its first tick
                          ' clicks the XOFF button.
                          If Ticks = 1 Then Form.Button_Reader_Xoff.PerformClick()
                          ' 19 is the XOFF character, sent straight to the port.
                          If Ticks = 4 Then Form.SerialUtil.Send_Receive_Bin_COM({19, 0, 0}, 1, 0, New Byte(100) {})
                      End Sub, 1000)
            ' The loop must end within three ticks, so the fourth tick's fallback never runs.
            Assert.InRange(Ticks, 1, 3)
            Dim Frames = Form.TB_Reader_RX.Lines.Where(Function(Line) Line.StartsWith("010B1C")).Count
            ' Between three and eight answer frames are logged before XOFF stops them.
            Assert.InRange(Frames, 3, 8)
        Finally
            ' XON lets the held answers out, and the plain frame 0102083238 ends the continuous
            ' mode.
            Form.Button_Reader_Xon.PerformClick()
            Form.TB_Reader_Command.Text = "0102083238"
            Click(Form.Button_Reader_Send)
        End Try
    End Sub

End Class
