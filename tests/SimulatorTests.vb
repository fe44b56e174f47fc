''' <summary>
''' The Reader Simulator answering the TX Protocol tab's Send, and the windows the menus open.
''' </summary>
Public Class SimulatorTests

    ''' <summary>
    ''' Uses the Debug form's shared default instance, which is the same instance that the table and
    ''' radio buttons are set on below.
    ''' </summary>
    <Fact>
    Sub SimulatorAnswersSend()
        Dim Form = MainForm()
        Dim Simulator = Global.Microreader.My.MyProject.Forms.Debug
        Form.TabControl_TX_Protocol_Selection.SelectedIndex = 0
        ' Each row pairs a request with its reply, and the stray spaces and line break must be
        ' tolerated: the second row's pair is the one that matches.
        Simulator.TextBox_ReaderSim_Table.Text = "0102000002 010300000003" & vbCrLf & " 0102083238  010320011032 "
        Simulator.RadioButton_ReaderSim_On.Checked = True
        Try
            Click(Form.Button_Send)
            Assert.Equal("0102083238", Simulator.TextBox_ReaderSim_DataFromHost.Text)
            Assert.Equal("010320011032", Form.TB_MR_RX_Data.Text)
            ' The reply 01 03 20 0110 32 splits into length 03, status 20, two data bytes 0110 and
            ' BCC 32.
            Assert.Equal("20", Form.TB_Tab_RX_Status.Text)
            Assert.Equal("SW Version follows", Form.TB_Tab_RX_Statustext.Text)
            Assert.Equal("0110", Form.TB_Tab_RX_Data.Text)
            Assert.Equal("32", Form.TB_Tab_RX_BCC.Text)

            ' With this box checked, the same exchange shows RX error and leaves the status field
            ' empty.
            Form.Legacy_Microreader_LMP1.CheckBox_TX_CommandMode_CMD1_FBCC.Checked = True
            Click(Form.Button_Send)
            Assert.Equal("RX error", Form.TB_MR_RX_Data.Text)
            Assert.Equal("", Form.TB_Tab_RX_Status.Text)
        Finally
            ' Restoring these shared default-instance settings keeps later tests from starting
            ' with the simulator on.
            Form.Legacy_Microreader_LMP1.CheckBox_TX_CommandMode_CMD1_FBCC.Checked = False
            Simulator.RadioButton_ReaderSim_Off.Checked = True
        End Try
    End Sub

    <Fact>
    Sub MenusOpenAboutAndSimulator()
        Dim Form = MainForm()
        Form.AboutToolStripMenuItem.PerformClick()
        Dim About = Global.Microreader.My.MyProject.Forms.AboutBox1
        Assert.True(About.Visible)
        ' The label must show the assembly version with a "Version " prefix.
        Assert.Equal("Version " & GetType(Global.Microreader.Microreader).Assembly.GetName.Version.ToString, About.Label_Version.Text)
        About.OKButton.PerformClick()
        Assert.False(About.Visible)

        ' The designer leaves this menu item disabled, so its handler is called directly.
        CallHandler("ReaderSimulatorToolStripMenuItem_Click")
        Dim Simulator = Global.Microreader.My.MyProject.Forms.Debug
        Assert.True(Simulator.Visible)
        Assert.Equal("Reader Simulator", Simulator.Text)
        Simulator.Hide()
    End Sub

    <Fact>
    Sub FullResponseDisplayDecodes()
        Dim Display As New Global.Microreader.clsECM_Response_Display
        Display.RequestString = "01048003010385"
        ' The BCC 06 equals the XOR of 06 00 00 AA BB CC DD, so it reads as Ok.
        Display.ResponseString = "01060000AABBCCDD06"
        Assert.Equal("03", Display.TextBox_Selected_Device.Text)
        Assert.Equal("01", Display.TextBox_Selected_Command.Text)
        Assert.Equal("Data 32 Bits", Display.Help_Data1.Text)
        Assert.Equal("AABBCCDD", Display.TextBox_Data1.Text)
        Assert.Equal("BCC Ok", Display.Indicator_BCC.Text)

        ' A low bit frequency reply cut short, then raw data without the low bit frequency flag.
        Display.ResponseString = "010300900596"
        Assert.Equal("Length Byte Error", Display.Indicator_LengthByte.Text)
        ' Only the 80 status byte differs from the earlier reply, and the BCC changes from 06 to
        ' 86 to match.
        Display.ResponseString = "01060080AABBCCDD86"
        Assert.Equal("Raw Data", Display.TextBox_SelectionStatus.Text)
        Assert.Equal("AABBCCDD", Display.TextBox_Data1.Text)
    End Sub

End Class
