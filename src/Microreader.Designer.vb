Partial Class Microreader
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Microreader))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.COMPortToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ReaderSimulatorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CloseCOMPortToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TabControl_Main = New System.Windows.Forms.TabControl
        Me.TabPage_TX_Protocol = New System.Windows.Forms.TabPage
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Button_Determine_C_Trim_Value = New System.Windows.Forms.Button
        Me.TextBox_Determined_C_Trim_Value = New System.Windows.Forms.TextBox
        Me.GroupBox_Low_Bit_Frequency = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.CheckBox_Get_Lowbit_Frequency = New System.Windows.Forms.CheckBox
        Me.TextBox_Low_Bit_Frequency = New System.Windows.Forms.TextBox
        Me.GroupBox_LMR_Response_Decode = New System.Windows.Forms.GroupBox
        Me.TB_Tab_RX_Start = New System.Windows.Forms.TextBox
        Me.Label84 = New System.Windows.Forms.Label
        Me.TB_Tab_RX_RX = New System.Windows.Forms.TextBox
        Me.TB_Tab_RX_Statustext = New System.Windows.Forms.TextBox
        Me.TB_Tab_RX_Length = New System.Windows.Forms.TextBox
        Me.CheckBox_Tab_RX_FBCC_OK = New System.Windows.Forms.CheckBox
        Me.TB_Tab_RX_Status = New System.Windows.Forms.TextBox
        Me.CheckBox_Tab_RX_DBCC_OK = New System.Windows.Forms.CheckBox
        Me.TB_Tab_RX_Data = New System.Windows.Forms.TextBox
        Me.CheckBox_Tab_RX_Startbyte = New System.Windows.Forms.CheckBox
        Me.TB_Tab_RX_BCC = New System.Windows.Forms.TextBox
        Me.Label83 = New System.Windows.Forms.Label
        Me.Label78 = New System.Windows.Forms.Label
        Me.Label82 = New System.Windows.Forms.Label
        Me.Label79 = New System.Windows.Forms.Label
        Me.Label81 = New System.Windows.Forms.Label
        Me.Label80 = New System.Windows.Forms.Label
        Me.TabControl_TX_Protocol_Selection = New System.Windows.Forms.TabControl
        Me.TabPage_TX_Protocol_LegacyMicroreader = New System.Windows.Forms.TabPage
        Me.TabPage_TX_Protocol_BitSequence = New System.Windows.Forms.TabPage
        Me.TabPage_TX_Protocol_EasyCodeMode = New System.Windows.Forms.TabPage
        Me.TabPage_TX_Protocol_SetupMode = New System.Windows.Forms.TabPage
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Button_Xon = New System.Windows.Forms.Button
        Me.Button_Xoff = New System.Windows.Forms.Button
        Me.Button_Send = New System.Windows.Forms.Button
        Me.TB_MR_RX_Data = New System.Windows.Forms.TextBox
        Me.TB_MR_TX_Data = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.TabPage_Reader_Debug = New System.Windows.Forms.TabPage
        Me.Button_Reader_Xon = New System.Windows.Forms.Button
        Me.Button_Reader_Xoff = New System.Windows.Forms.Button
        Me.Button_Reader_Clear = New System.Windows.Forms.Button
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.CB_Reader_AddBCC = New System.Windows.Forms.CheckBox
        Me.CB_Reader_Calc_Length = New System.Windows.Forms.CheckBox
        Me.TB_Reader_RX = New System.Windows.Forms.TextBox
        Me.TB_Reader_TX = New System.Windows.Forms.TextBox
        Me.TB_Reader_Command = New System.Windows.Forms.TextBox
        Me.Button_Reader_Send = New System.Windows.Forms.Button
        Me.TabPage_Script = New System.Windows.Forms.TabPage
        Me.Button_TabPage_Script_Clear_In = New System.Windows.Forms.Button
        Me.Button_TabPage_Script_Clear_Out = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Button_TabPage_Script_Execute = New System.Windows.Forms.Button
        Me.TB_Script_Out = New System.Windows.Forms.TextBox
        Me.TB_Script_In = New System.Windows.Forms.TextBox
        Me.TabPage_Reader_Status = New System.Windows.Forms.TabPage
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Button_Read_Reader_Status_from_XML = New System.Windows.Forms.Button
        Me.Label9 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Button_Restore_Reader_Status_to_XML = New System.Windows.Forms.Button
        Me.Label7 = New System.Windows.Forms.Label
        Me.Button_Write_Reader_Status_to_XML = New System.Windows.Forms.Button
        Me.Button_Get_Reader_Status = New System.Windows.Forms.Button
        Me.TB_Reader_Config = New System.Windows.Forms.TextBox
        Me.TabPage1_EMV = New System.Windows.Forms.TabPage
        Me.Label17 = New System.Windows.Forms.Label
        Me.ComboBox_EMV_SelectCommand = New System.Windows.Forms.ComboBox
        Me.CheckBox_EMV_FirstResponseReference = New System.Windows.Forms.CheckBox
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.CB_EMV_Reader_StopOnError = New System.Windows.Forms.CheckBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.TB_EMV_LoopCount = New System.Windows.Forms.TextBox
        Me.TB_EMV_ErrorCount = New System.Windows.Forms.TextBox
        Me.CB_EMV_Reader_Continuous = New System.Windows.Forms.CheckBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.TB_EMV_Reader_RX_Reference = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.TB_EMV_Reader_RX = New System.Windows.Forms.TextBox
        Me.TB_EMV_Reader_Command = New System.Windows.Forms.TextBox
        Me.Button_EMV_Reader_Send = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.Legacy_Microreader_LMP1 = New clsLegacy_Microreader_LMP
        Me.Bit_Sequence_BSP1 = New clsBit_Sequence_BSP
        Me.Easy_Code_Mode1 = New clsEasy_Code_Mode
        Me.Setup_Mode1 = New clsSetup_Mode
        Me.MenuStrip1.SuspendLayout()
        Me.TabControl_Main.SuspendLayout()
        Me.TabPage_TX_Protocol.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox_Low_Bit_Frequency.SuspendLayout()
        Me.GroupBox_LMR_Response_Decode.SuspendLayout()
        Me.TabControl_TX_Protocol_Selection.SuspendLayout()
        Me.TabPage_TX_Protocol_LegacyMicroreader.SuspendLayout()
        Me.TabPage_TX_Protocol_BitSequence.SuspendLayout()
        Me.TabPage_TX_Protocol_EasyCodeMode.SuspendLayout()
        Me.TabPage_TX_Protocol_SetupMode.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage_Reader_Debug.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage_Script.SuspendLayout()
        Me.TabPage_Reader_Status.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.TabPage1_EMV.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripMenuItem2, Me.AboutToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1016, 24)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExitToolStripMenuItem})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(46, 20)
        Me.ToolStripMenuItem1.Text = "Datei"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(92, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.COMPortToolStripMenuItem, Me.ReaderSimulatorToolStripMenuItem, Me.CloseCOMPortToolStripMenuItem})
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(72, 20)
        Me.ToolStripMenuItem2.Text = "Configure"
        '
        'COMPortToolStripMenuItem
        '
        Me.COMPortToolStripMenuItem.Name = "COMPortToolStripMenuItem"
        Me.COMPortToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.COMPortToolStripMenuItem.Text = "COM Port"
        '
        'ReaderSimulatorToolStripMenuItem
        '
        Me.ReaderSimulatorToolStripMenuItem.Enabled = False
        Me.ReaderSimulatorToolStripMenuItem.Name = "ReaderSimulatorToolStripMenuItem"
        Me.ReaderSimulatorToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.ReaderSimulatorToolStripMenuItem.Text = "Debug"
        '
        'CloseCOMPortToolStripMenuItem
        '
        Me.CloseCOMPortToolStripMenuItem.Name = "CloseCOMPortToolStripMenuItem"
        Me.CloseCOMPortToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.CloseCOMPortToolStripMenuItem.Text = "Close COM Port"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(52, 20)
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'TabControl_Main
        '
        Me.TabControl_Main.Controls.Add(Me.TabPage_TX_Protocol)
        Me.TabControl_Main.Controls.Add(Me.TabPage_Reader_Debug)
        Me.TabControl_Main.Controls.Add(Me.TabPage_Script)
        Me.TabControl_Main.Controls.Add(Me.TabPage_Reader_Status)
        Me.TabControl_Main.Controls.Add(Me.TabPage1_EMV)
        Me.TabControl_Main.Location = New System.Drawing.Point(0, 27)
        Me.TabControl_Main.Name = "TabControl_Main"
        Me.TabControl_Main.SelectedIndex = 0
        Me.TabControl_Main.Size = New System.Drawing.Size(1016, 741)
        Me.TabControl_Main.TabIndex = 2
        '
        'TabPage_TX_Protocol
        '
        Me.TabPage_TX_Protocol.Controls.Add(Me.GroupBox2)
        Me.TabPage_TX_Protocol.Controls.Add(Me.GroupBox_Low_Bit_Frequency)
        Me.TabPage_TX_Protocol.Controls.Add(Me.GroupBox_LMR_Response_Decode)
        Me.TabPage_TX_Protocol.Controls.Add(Me.TabControl_TX_Protocol_Selection)
        Me.TabPage_TX_Protocol.Controls.Add(Me.GroupBox1)
        Me.TabPage_TX_Protocol.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_TX_Protocol.Name = "TabPage_TX_Protocol"
        Me.TabPage_TX_Protocol.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_TX_Protocol.Size = New System.Drawing.Size(1008, 715)
        Me.TabPage_TX_Protocol.TabIndex = 0
        Me.TabPage_TX_Protocol.Text = "TX Protocol"
        Me.TabPage_TX_Protocol.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Button_Determine_C_Trim_Value)
        Me.GroupBox2.Controls.Add(Me.TextBox_Determined_C_Trim_Value)
        Me.GroupBox2.Location = New System.Drawing.Point(635, 162)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(362, 82)
        Me.GroupBox2.TabIndex = 44
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "C-Trim Value TMS37190"
        '
        'Button_Determine_C_Trim_Value
        '
        Me.Button_Determine_C_Trim_Value.Location = New System.Drawing.Point(27, 34)
        Me.Button_Determine_C_Trim_Value.Name = "Button_Determine_C_Trim_Value"
        Me.Button_Determine_C_Trim_Value.Size = New System.Drawing.Size(177, 23)
        Me.Button_Determine_C_Trim_Value.TabIndex = 4
        Me.Button_Determine_C_Trim_Value.Text = "Determine current C-Trim Value"
        Me.Button_Determine_C_Trim_Value.UseVisualStyleBackColor = True
        '
        'TextBox_Determined_C_Trim_Value
        '
        Me.TextBox_Determined_C_Trim_Value.Location = New System.Drawing.Point(230, 36)
        Me.TextBox_Determined_C_Trim_Value.Name = "TextBox_Determined_C_Trim_Value"
        Me.TextBox_Determined_C_Trim_Value.ReadOnly = True
        Me.TextBox_Determined_C_Trim_Value.Size = New System.Drawing.Size(70, 20)
        Me.TextBox_Determined_C_Trim_Value.TabIndex = 3
        Me.TextBox_Determined_C_Trim_Value.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GroupBox_Low_Bit_Frequency
        '
        Me.GroupBox_Low_Bit_Frequency.Controls.Add(Me.Label3)
        Me.GroupBox_Low_Bit_Frequency.Controls.Add(Me.CheckBox_Get_Lowbit_Frequency)
        Me.GroupBox_Low_Bit_Frequency.Controls.Add(Me.TextBox_Low_Bit_Frequency)
        Me.GroupBox_Low_Bit_Frequency.Location = New System.Drawing.Point(634, 28)
        Me.GroupBox_Low_Bit_Frequency.Name = "GroupBox_Low_Bit_Frequency"
        Me.GroupBox_Low_Bit_Frequency.Size = New System.Drawing.Size(364, 106)
        Me.GroupBox_Low_Bit_Frequency.TabIndex = 43
        Me.GroupBox_Low_Bit_Frequency.TabStop = False
        Me.GroupBox_Low_Bit_Frequency.Text = "Low Bit Frequency"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(202, 37)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(20, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Hz"
        '
        'CheckBox_Get_Lowbit_Frequency
        '
        Me.CheckBox_Get_Lowbit_Frequency.AutoSize = True
        Me.CheckBox_Get_Lowbit_Frequency.Location = New System.Drawing.Point(57, 72)
        Me.CheckBox_Get_Lowbit_Frequency.Name = "CheckBox_Get_Lowbit_Frequency"
        Me.CheckBox_Get_Lowbit_Frequency.Size = New System.Drawing.Size(235, 17)
        Me.CheckBox_Get_Lowbit_Frequency.TabIndex = 1
        Me.CheckBox_Get_Lowbit_Frequency.Text = "Get Low Bit Frequency after each Command"
        Me.CheckBox_Get_Lowbit_Frequency.UseVisualStyleBackColor = True
        '
        'TextBox_Low_Bit_Frequency
        '
        Me.TextBox_Low_Bit_Frequency.Location = New System.Drawing.Point(126, 34)
        Me.TextBox_Low_Bit_Frequency.Name = "TextBox_Low_Bit_Frequency"
        Me.TextBox_Low_Bit_Frequency.ReadOnly = True
        Me.TextBox_Low_Bit_Frequency.Size = New System.Drawing.Size(70, 20)
        Me.TextBox_Low_Bit_Frequency.TabIndex = 0
        Me.TextBox_Low_Bit_Frequency.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GroupBox_LMR_Response_Decode
        '
        Me.GroupBox_LMR_Response_Decode.Controls.Add(Me.TB_Tab_RX_Start)
        Me.GroupBox_LMR_Response_Decode.Controls.Add(Me.Label84)
        Me.GroupBox_LMR_Response_Decode.Controls.Add(Me.TB_Tab_RX_RX)
        Me.GroupBox_LMR_Response_Decode.Controls.Add(Me.TB_Tab_RX_Statustext)
        Me.GroupBox_LMR_Response_Decode.Controls.Add(Me.TB_Tab_RX_Length)
        Me.GroupBox_LMR_Response_Decode.Controls.Add(Me.CheckBox_Tab_RX_FBCC_OK)
        Me.GroupBox_LMR_Response_Decode.Controls.Add(Me.TB_Tab_RX_Status)
        Me.GroupBox_LMR_Response_Decode.Controls.Add(Me.CheckBox_Tab_RX_DBCC_OK)
        Me.GroupBox_LMR_Response_Decode.Controls.Add(Me.TB_Tab_RX_Data)
        Me.GroupBox_LMR_Response_Decode.Controls.Add(Me.CheckBox_Tab_RX_Startbyte)
        Me.GroupBox_LMR_Response_Decode.Controls.Add(Me.TB_Tab_RX_BCC)
        Me.GroupBox_LMR_Response_Decode.Controls.Add(Me.Label83)
        Me.GroupBox_LMR_Response_Decode.Controls.Add(Me.Label78)
        Me.GroupBox_LMR_Response_Decode.Controls.Add(Me.Label82)
        Me.GroupBox_LMR_Response_Decode.Controls.Add(Me.Label79)
        Me.GroupBox_LMR_Response_Decode.Controls.Add(Me.Label81)
        Me.GroupBox_LMR_Response_Decode.Controls.Add(Me.Label80)
        Me.GroupBox_LMR_Response_Decode.Location = New System.Drawing.Point(8, 459)
        Me.GroupBox_LMR_Response_Decode.Name = "GroupBox_LMR_Response_Decode"
        Me.GroupBox_LMR_Response_Decode.Size = New System.Drawing.Size(990, 250)
        Me.GroupBox_LMR_Response_Decode.TabIndex = 42
        Me.GroupBox_LMR_Response_Decode.TabStop = False
        Me.GroupBox_LMR_Response_Decode.Text = "LPM Response Decode"
        '
        'TB_Tab_RX_Start
        '
        Me.TB_Tab_RX_Start.Location = New System.Drawing.Point(155, 102)
        Me.TB_Tab_RX_Start.Name = "TB_Tab_RX_Start"
        Me.TB_Tab_RX_Start.Size = New System.Drawing.Size(48, 20)
        Me.TB_Tab_RX_Start.TabIndex = 1
        '
        'Label84
        '
        Me.Label84.AutoSize = True
        Me.Label84.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label84.Location = New System.Drawing.Point(226, 158)
        Me.Label84.Name = "Label84"
        Me.Label84.Size = New System.Drawing.Size(26, 13)
        Me.Label84.TabIndex = 19
        Me.Label84.Text = "--->"
        '
        'TB_Tab_RX_RX
        '
        Me.TB_Tab_RX_RX.Location = New System.Drawing.Point(155, 38)
        Me.TB_Tab_RX_RX.Name = "TB_Tab_RX_RX"
        Me.TB_Tab_RX_RX.Size = New System.Drawing.Size(254, 20)
        Me.TB_Tab_RX_RX.TabIndex = 0
        '
        'TB_Tab_RX_Statustext
        '
        Me.TB_Tab_RX_Statustext.Location = New System.Drawing.Point(254, 154)
        Me.TB_Tab_RX_Statustext.Name = "TB_Tab_RX_Statustext"
        Me.TB_Tab_RX_Statustext.Size = New System.Drawing.Size(155, 20)
        Me.TB_Tab_RX_Statustext.TabIndex = 18
        '
        'TB_Tab_RX_Length
        '
        Me.TB_Tab_RX_Length.Location = New System.Drawing.Point(155, 128)
        Me.TB_Tab_RX_Length.Name = "TB_Tab_RX_Length"
        Me.TB_Tab_RX_Length.Size = New System.Drawing.Size(48, 20)
        Me.TB_Tab_RX_Length.TabIndex = 2
        '
        'CheckBox_Tab_RX_FBCC_OK
        '
        Me.CheckBox_Tab_RX_FBCC_OK.AutoSize = True
        Me.CheckBox_Tab_RX_FBCC_OK.Location = New System.Drawing.Point(642, 157)
        Me.CheckBox_Tab_RX_FBCC_OK.Name = "CheckBox_Tab_RX_FBCC_OK"
        Me.CheckBox_Tab_RX_FBCC_OK.Size = New System.Drawing.Size(68, 17)
        Me.CheckBox_Tab_RX_FBCC_OK.TabIndex = 17
        Me.CheckBox_Tab_RX_FBCC_OK.Text = "FBCC ok"
        Me.CheckBox_Tab_RX_FBCC_OK.UseVisualStyleBackColor = True
        '
        'TB_Tab_RX_Status
        '
        Me.TB_Tab_RX_Status.Location = New System.Drawing.Point(155, 154)
        Me.TB_Tab_RX_Status.Name = "TB_Tab_RX_Status"
        Me.TB_Tab_RX_Status.Size = New System.Drawing.Size(48, 20)
        Me.TB_Tab_RX_Status.TabIndex = 3
        '
        'CheckBox_Tab_RX_DBCC_OK
        '
        Me.CheckBox_Tab_RX_DBCC_OK.AutoSize = True
        Me.CheckBox_Tab_RX_DBCC_OK.Location = New System.Drawing.Point(556, 156)
        Me.CheckBox_Tab_RX_DBCC_OK.Name = "CheckBox_Tab_RX_DBCC_OK"
        Me.CheckBox_Tab_RX_DBCC_OK.Size = New System.Drawing.Size(70, 17)
        Me.CheckBox_Tab_RX_DBCC_OK.TabIndex = 16
        Me.CheckBox_Tab_RX_DBCC_OK.Text = "DBCC ok"
        Me.CheckBox_Tab_RX_DBCC_OK.UseVisualStyleBackColor = True
        '
        'TB_Tab_RX_Data
        '
        Me.TB_Tab_RX_Data.Location = New System.Drawing.Point(155, 180)
        Me.TB_Tab_RX_Data.Name = "TB_Tab_RX_Data"
        Me.TB_Tab_RX_Data.Size = New System.Drawing.Size(254, 20)
        Me.TB_Tab_RX_Data.TabIndex = 4
        '
        'CheckBox_Tab_RX_Startbyte
        '
        Me.CheckBox_Tab_RX_Startbyte.AutoSize = True
        Me.CheckBox_Tab_RX_Startbyte.Location = New System.Drawing.Point(428, 156)
        Me.CheckBox_Tab_RX_Startbyte.Name = "CheckBox_Tab_RX_Startbyte"
        Me.CheckBox_Tab_RX_Startbyte.Size = New System.Drawing.Size(113, 17)
        Me.CheckBox_Tab_RX_Startbyte.TabIndex = 15
        Me.CheckBox_Tab_RX_Startbyte.Text = "Startbyte detected"
        Me.CheckBox_Tab_RX_Startbyte.UseVisualStyleBackColor = True
        '
        'TB_Tab_RX_BCC
        '
        Me.TB_Tab_RX_BCC.Location = New System.Drawing.Point(155, 206)
        Me.TB_Tab_RX_BCC.Name = "TB_Tab_RX_BCC"
        Me.TB_Tab_RX_BCC.Size = New System.Drawing.Size(48, 20)
        Me.TB_Tab_RX_BCC.TabIndex = 5
        '
        'Label83
        '
        Me.Label83.AutoSize = True
        Me.Label83.Location = New System.Drawing.Point(79, 209)
        Me.Label83.Name = "Label83"
        Me.Label83.Size = New System.Drawing.Size(28, 13)
        Me.Label83.TabIndex = 14
        Me.Label83.Text = "BCC"
        '
        'Label78
        '
        Me.Label78.AutoSize = True
        Me.Label78.Location = New System.Drawing.Point(79, 105)
        Me.Label78.Name = "Label78"
        Me.Label78.Size = New System.Drawing.Size(49, 13)
        Me.Label78.TabIndex = 9
        Me.Label78.Text = "Startbyte"
        '
        'Label82
        '
        Me.Label82.AutoSize = True
        Me.Label82.Location = New System.Drawing.Point(79, 183)
        Me.Label82.Name = "Label82"
        Me.Label82.Size = New System.Drawing.Size(30, 13)
        Me.Label82.TabIndex = 13
        Me.Label82.Text = "Data"
        '
        'Label79
        '
        Me.Label79.AutoSize = True
        Me.Label79.Location = New System.Drawing.Point(79, 41)
        Me.Label79.Name = "Label79"
        Me.Label79.Size = New System.Drawing.Size(72, 13)
        Me.Label79.TabIndex = 10
        Me.Label79.Text = "RX from COM"
        '
        'Label81
        '
        Me.Label81.AutoSize = True
        Me.Label81.Location = New System.Drawing.Point(79, 157)
        Me.Label81.Name = "Label81"
        Me.Label81.Size = New System.Drawing.Size(37, 13)
        Me.Label81.TabIndex = 12
        Me.Label81.Text = "Status"
        '
        'Label80
        '
        Me.Label80.AutoSize = True
        Me.Label80.Location = New System.Drawing.Point(79, 131)
        Me.Label80.Name = "Label80"
        Me.Label80.Size = New System.Drawing.Size(40, 13)
        Me.Label80.TabIndex = 11
        Me.Label80.Text = "Length"
        '
        'TabControl_TX_Protocol_Selection
        '
        Me.TabControl_TX_Protocol_Selection.Controls.Add(Me.TabPage_TX_Protocol_LegacyMicroreader)
        Me.TabControl_TX_Protocol_Selection.Controls.Add(Me.TabPage_TX_Protocol_BitSequence)
        Me.TabControl_TX_Protocol_Selection.Controls.Add(Me.TabPage_TX_Protocol_EasyCodeMode)
        Me.TabControl_TX_Protocol_Selection.Controls.Add(Me.TabPage_TX_Protocol_SetupMode)
        Me.TabControl_TX_Protocol_Selection.Location = New System.Drawing.Point(8, 13)
        Me.TabControl_TX_Protocol_Selection.Name = "TabControl_TX_Protocol_Selection"
        Me.TabControl_TX_Protocol_Selection.SelectedIndex = 0
        Me.TabControl_TX_Protocol_Selection.Size = New System.Drawing.Size(620, 440)
        Me.TabControl_TX_Protocol_Selection.TabIndex = 41
        '
        'TabPage_TX_Protocol_LegacyMicroreader
        '
        Me.TabPage_TX_Protocol_LegacyMicroreader.Controls.Add(Me.Legacy_Microreader_LMP1)
        Me.TabPage_TX_Protocol_LegacyMicroreader.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_TX_Protocol_LegacyMicroreader.Name = "TabPage_TX_Protocol_LegacyMicroreader"
        Me.TabPage_TX_Protocol_LegacyMicroreader.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_TX_Protocol_LegacyMicroreader.Size = New System.Drawing.Size(612, 414)
        Me.TabPage_TX_Protocol_LegacyMicroreader.TabIndex = 3
        Me.TabPage_TX_Protocol_LegacyMicroreader.Text = "Legacy Microreader LMP"
        Me.TabPage_TX_Protocol_LegacyMicroreader.UseVisualStyleBackColor = True
        '
        'TabPage_TX_Protocol_BitSequence
        '
        Me.TabPage_TX_Protocol_BitSequence.Controls.Add(Me.Bit_Sequence_BSP1)
        Me.TabPage_TX_Protocol_BitSequence.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_TX_Protocol_BitSequence.Name = "TabPage_TX_Protocol_BitSequence"
        Me.TabPage_TX_Protocol_BitSequence.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_TX_Protocol_BitSequence.Size = New System.Drawing.Size(612, 414)
        Me.TabPage_TX_Protocol_BitSequence.TabIndex = 4
        Me.TabPage_TX_Protocol_BitSequence.Text = "Bit Sequence BSP"
        Me.TabPage_TX_Protocol_BitSequence.UseVisualStyleBackColor = True
        '
        'TabPage_TX_Protocol_EasyCodeMode
        '
        Me.TabPage_TX_Protocol_EasyCodeMode.Controls.Add(Me.Easy_Code_Mode1)
        Me.TabPage_TX_Protocol_EasyCodeMode.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_TX_Protocol_EasyCodeMode.Name = "TabPage_TX_Protocol_EasyCodeMode"
        Me.TabPage_TX_Protocol_EasyCodeMode.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_TX_Protocol_EasyCodeMode.Size = New System.Drawing.Size(612, 414)
        Me.TabPage_TX_Protocol_EasyCodeMode.TabIndex = 1
        Me.TabPage_TX_Protocol_EasyCodeMode.Text = "Easy Code Mode ECM"
        Me.TabPage_TX_Protocol_EasyCodeMode.UseVisualStyleBackColor = True
        '
        'TabPage_TX_Protocol_SetupMode
        '
        Me.TabPage_TX_Protocol_SetupMode.Controls.Add(Me.Setup_Mode1)
        Me.TabPage_TX_Protocol_SetupMode.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_TX_Protocol_SetupMode.Name = "TabPage_TX_Protocol_SetupMode"
        Me.TabPage_TX_Protocol_SetupMode.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_TX_Protocol_SetupMode.Size = New System.Drawing.Size(612, 414)
        Me.TabPage_TX_Protocol_SetupMode.TabIndex = 2
        Me.TabPage_TX_Protocol_SetupMode.Text = "Setup Mode SM"
        Me.TabPage_TX_Protocol_SetupMode.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Button_Xon)
        Me.GroupBox1.Controls.Add(Me.Button_Xoff)
        Me.GroupBox1.Controls.Add(Me.Button_Send)
        Me.GroupBox1.Controls.Add(Me.TB_MR_RX_Data)
        Me.GroupBox1.Controls.Add(Me.TB_MR_TX_Data)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Location = New System.Drawing.Point(634, 271)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(364, 178)
        Me.GroupBox1.TabIndex = 34
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Microreader Communication"
        '
        'Button_Xon
        '
        Me.Button_Xon.Location = New System.Drawing.Point(267, 134)
        Me.Button_Xon.Name = "Button_Xon"
        Me.Button_Xon.Size = New System.Drawing.Size(34, 23)
        Me.Button_Xon.TabIndex = 35
        Me.Button_Xon.Text = "Xon"
        Me.Button_Xon.UseVisualStyleBackColor = True
        '
        'Button_Xoff
        '
        Me.Button_Xoff.Location = New System.Drawing.Point(307, 134)
        Me.Button_Xoff.Name = "Button_Xoff"
        Me.Button_Xoff.Size = New System.Drawing.Size(34, 23)
        Me.Button_Xoff.TabIndex = 34
        Me.Button_Xoff.Text = "Xoff"
        Me.Button_Xoff.UseVisualStyleBackColor = True
        '
        'Button_Send
        '
        Me.Button_Send.Location = New System.Drawing.Point(104, 134)
        Me.Button_Send.Name = "Button_Send"
        Me.Button_Send.Size = New System.Drawing.Size(101, 23)
        Me.Button_Send.TabIndex = 33
        Me.Button_Send.Text = "Send Protocol Data"
        Me.Button_Send.UseVisualStyleBackColor = True
        '
        'TB_MR_RX_Data
        '
        Me.TB_MR_RX_Data.Location = New System.Drawing.Point(28, 91)
        Me.TB_MR_RX_Data.Name = "TB_MR_RX_Data"
        Me.TB_MR_RX_Data.Size = New System.Drawing.Size(313, 20)
        Me.TB_MR_RX_Data.TabIndex = 3
        Me.TB_MR_RX_Data.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TB_MR_TX_Data
        '
        Me.TB_MR_TX_Data.Location = New System.Drawing.Point(29, 46)
        Me.TB_MR_TX_Data.Name = "TB_MR_TX_Data"
        Me.TB_MR_TX_Data.Size = New System.Drawing.Size(312, 20)
        Me.TB_MR_TX_Data.TabIndex = 2
        Me.TB_MR_TX_Data.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(26, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(84, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "TX Data (binary)"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(25, 75)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(85, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "RX Data (binary)"
        '
        'TabPage_Reader_Debug
        '
        Me.TabPage_Reader_Debug.Controls.Add(Me.Button_Reader_Xon)
        Me.TabPage_Reader_Debug.Controls.Add(Me.Button_Reader_Xoff)
        Me.TabPage_Reader_Debug.Controls.Add(Me.Button_Reader_Clear)
        Me.TabPage_Reader_Debug.Controls.Add(Me.Label25)
        Me.TabPage_Reader_Debug.Controls.Add(Me.Label24)
        Me.TabPage_Reader_Debug.Controls.Add(Me.Label23)
        Me.TabPage_Reader_Debug.Controls.Add(Me.Label13)
        Me.TabPage_Reader_Debug.Controls.Add(Me.PictureBox1)
        Me.TabPage_Reader_Debug.Controls.Add(Me.CB_Reader_AddBCC)
        Me.TabPage_Reader_Debug.Controls.Add(Me.CB_Reader_Calc_Length)
        Me.TabPage_Reader_Debug.Controls.Add(Me.TB_Reader_RX)
        Me.TabPage_Reader_Debug.Controls.Add(Me.TB_Reader_TX)
        Me.TabPage_Reader_Debug.Controls.Add(Me.TB_Reader_Command)
        Me.TabPage_Reader_Debug.Controls.Add(Me.Button_Reader_Send)
        Me.TabPage_Reader_Debug.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_Reader_Debug.Name = "TabPage_Reader_Debug"
        Me.TabPage_Reader_Debug.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_Reader_Debug.Size = New System.Drawing.Size(1008, 715)
        Me.TabPage_Reader_Debug.TabIndex = 2
        Me.TabPage_Reader_Debug.Text = "Reader"
        Me.TabPage_Reader_Debug.UseVisualStyleBackColor = True
        '
        'Button_Reader_Xon
        '
        Me.Button_Reader_Xon.Location = New System.Drawing.Point(858, 623)
        Me.Button_Reader_Xon.Name = "Button_Reader_Xon"
        Me.Button_Reader_Xon.Size = New System.Drawing.Size(34, 23)
        Me.Button_Reader_Xon.TabIndex = 37
        Me.Button_Reader_Xon.Text = "Xon"
        Me.Button_Reader_Xon.UseVisualStyleBackColor = True
        '
        'Button_Reader_Xoff
        '
        Me.Button_Reader_Xoff.Location = New System.Drawing.Point(898, 623)
        Me.Button_Reader_Xoff.Name = "Button_Reader_Xoff"
        Me.Button_Reader_Xoff.Size = New System.Drawing.Size(34, 23)
        Me.Button_Reader_Xoff.TabIndex = 36
        Me.Button_Reader_Xoff.Text = "Xoff"
        Me.Button_Reader_Xoff.UseVisualStyleBackColor = True
        '
        'Button_Reader_Clear
        '
        Me.Button_Reader_Clear.Location = New System.Drawing.Point(716, 541)
        Me.Button_Reader_Clear.Name = "Button_Reader_Clear"
        Me.Button_Reader_Clear.Size = New System.Drawing.Size(89, 23)
        Me.Button_Reader_Clear.TabIndex = 11
        Me.Button_Reader_Clear.Text = "Clear Window"
        Me.Button_Reader_Clear.UseVisualStyleBackColor = True
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(298, 361)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(155, 13)
        Me.Label25.TabIndex = 10
        Me.Label25.Text = "Binary Communication Protocoll"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(181, 507)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(114, 13)
        Me.Label24.TabIndex = 9
        Me.Label24.Text = "Received from Reader"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(181, 428)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(82, 13)
        Me.Label23.TabIndex = 8
        Me.Label23.Text = "Send to Reader"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(181, 402)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(92, 13)
        Me.Label13.TabIndex = 7
        Me.Label13.Text = "Reader Command"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(301, 44)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(375, 284)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 6
        Me.PictureBox1.TabStop = False
        '
        'CB_Reader_AddBCC
        '
        Me.CB_Reader_AddBCC.AutoSize = True
        Me.CB_Reader_AddBCC.Location = New System.Drawing.Point(858, 401)
        Me.CB_Reader_AddBCC.Name = "CB_Reader_AddBCC"
        Me.CB_Reader_AddBCC.Size = New System.Drawing.Size(69, 17)
        Me.CB_Reader_AddBCC.TabIndex = 5
        Me.CB_Reader_AddBCC.Text = "Add BCC"
        Me.CB_Reader_AddBCC.UseVisualStyleBackColor = True
        '
        'CB_Reader_Calc_Length
        '
        Me.CB_Reader_Calc_Length.AutoSize = True
        Me.CB_Reader_Calc_Length.Location = New System.Drawing.Point(716, 401)
        Me.CB_Reader_Calc_Length.Name = "CB_Reader_Calc_Length"
        Me.CB_Reader_Calc_Length.Size = New System.Drawing.Size(106, 17)
        Me.CB_Reader_Calc_Length.TabIndex = 4
        Me.CB_Reader_Calc_Length.Text = "Calculate Length"
        Me.CB_Reader_Calc_Length.UseVisualStyleBackColor = True
        '
        'TB_Reader_RX
        '
        Me.TB_Reader_RX.Location = New System.Drawing.Point(301, 504)
        Me.TB_Reader_RX.Multiline = True
        Me.TB_Reader_RX.Name = "TB_Reader_RX"
        Me.TB_Reader_RX.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TB_Reader_RX.Size = New System.Drawing.Size(375, 142)
        Me.TB_Reader_RX.TabIndex = 3
        Me.TB_Reader_RX.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TB_Reader_TX
        '
        Me.TB_Reader_TX.Location = New System.Drawing.Point(301, 425)
        Me.TB_Reader_TX.Name = "TB_Reader_TX"
        Me.TB_Reader_TX.ReadOnly = True
        Me.TB_Reader_TX.Size = New System.Drawing.Size(375, 20)
        Me.TB_Reader_TX.TabIndex = 2
        Me.TB_Reader_TX.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TB_Reader_Command
        '
        Me.TB_Reader_Command.Location = New System.Drawing.Point(301, 399)
        Me.TB_Reader_Command.Name = "TB_Reader_Command"
        Me.TB_Reader_Command.Size = New System.Drawing.Size(375, 20)
        Me.TB_Reader_Command.TabIndex = 1
        Me.TB_Reader_Command.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Button_Reader_Send
        '
        Me.Button_Reader_Send.Location = New System.Drawing.Point(716, 623)
        Me.Button_Reader_Send.Name = "Button_Reader_Send"
        Me.Button_Reader_Send.Size = New System.Drawing.Size(89, 23)
        Me.Button_Reader_Send.TabIndex = 0
        Me.Button_Reader_Send.Text = "Send"
        Me.Button_Reader_Send.UseVisualStyleBackColor = True
        '
        'TabPage_Script
        '
        Me.TabPage_Script.Controls.Add(Me.Button_TabPage_Script_Clear_In)
        Me.TabPage_Script.Controls.Add(Me.Button_TabPage_Script_Clear_Out)
        Me.TabPage_Script.Controls.Add(Me.Label5)
        Me.TabPage_Script.Controls.Add(Me.Label4)
        Me.TabPage_Script.Controls.Add(Me.Button_TabPage_Script_Execute)
        Me.TabPage_Script.Controls.Add(Me.TB_Script_Out)
        Me.TabPage_Script.Controls.Add(Me.TB_Script_In)
        Me.TabPage_Script.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_Script.Name = "TabPage_Script"
        Me.TabPage_Script.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_Script.Size = New System.Drawing.Size(1008, 715)
        Me.TabPage_Script.TabIndex = 4
        Me.TabPage_Script.Text = "Script"
        Me.TabPage_Script.UseVisualStyleBackColor = True
        '
        'Button_TabPage_Script_Clear_In
        '
        Me.Button_TabPage_Script_Clear_In.Location = New System.Drawing.Point(200, 644)
        Me.Button_TabPage_Script_Clear_In.Name = "Button_TabPage_Script_Clear_In"
        Me.Button_TabPage_Script_Clear_In.Size = New System.Drawing.Size(100, 23)
        Me.Button_TabPage_Script_Clear_In.TabIndex = 6
        Me.Button_TabPage_Script_Clear_In.Text = "Clear"
        Me.Button_TabPage_Script_Clear_In.UseVisualStyleBackColor = True
        '
        'Button_TabPage_Script_Clear_Out
        '
        Me.Button_TabPage_Script_Clear_Out.Location = New System.Drawing.Point(703, 644)
        Me.Button_TabPage_Script_Clear_Out.Name = "Button_TabPage_Script_Clear_Out"
        Me.Button_TabPage_Script_Clear_Out.Size = New System.Drawing.Size(108, 23)
        Me.Button_TabPage_Script_Clear_Out.TabIndex = 5
        Me.Button_TabPage_Script_Clear_Out.Text = "Clear"
        Me.Button_TabPage_Script_Clear_Out.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(551, 48)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(69, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Script Output"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(66, 48)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(61, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Script Input"
        '
        'Button_TabPage_Script_Execute
        '
        Me.Button_TabPage_Script_Execute.Location = New System.Drawing.Point(456, 644)
        Me.Button_TabPage_Script_Execute.Name = "Button_TabPage_Script_Execute"
        Me.Button_TabPage_Script_Execute.Size = New System.Drawing.Size(100, 23)
        Me.Button_TabPage_Script_Execute.TabIndex = 2
        Me.Button_TabPage_Script_Execute.Text = "Execute Script"
        Me.Button_TabPage_Script_Execute.UseVisualStyleBackColor = True
        '
        'TB_Script_Out
        '
        Me.TB_Script_Out.Location = New System.Drawing.Point(554, 74)
        Me.TB_Script_Out.Multiline = True
        Me.TB_Script_Out.Name = "TB_Script_Out"
        Me.TB_Script_Out.Size = New System.Drawing.Size(368, 540)
        Me.TB_Script_Out.TabIndex = 1
        '
        'TB_Script_In
        '
        Me.TB_Script_In.Location = New System.Drawing.Point(69, 74)
        Me.TB_Script_In.Multiline = True
        Me.TB_Script_In.Name = "TB_Script_In"
        Me.TB_Script_In.Size = New System.Drawing.Size(387, 540)
        Me.TB_Script_In.TabIndex = 0
        '
        'TabPage_Reader_Status
        '
        Me.TabPage_Reader_Status.Controls.Add(Me.GroupBox4)
        Me.TabPage_Reader_Status.Controls.Add(Me.GroupBox3)
        Me.TabPage_Reader_Status.Controls.Add(Me.TB_Reader_Config)
        Me.TabPage_Reader_Status.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_Reader_Status.Name = "TabPage_Reader_Status"
        Me.TabPage_Reader_Status.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_Reader_Status.Size = New System.Drawing.Size(1008, 715)
        Me.TabPage_Reader_Status.TabIndex = 3
        Me.TabPage_Reader_Status.Text = " Reader Configuration"
        Me.TabPage_Reader_Status.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Button_Read_Reader_Status_from_XML)
        Me.GroupBox4.Controls.Add(Me.Label9)
        Me.GroupBox4.Location = New System.Drawing.Point(774, 215)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(216, 87)
        Me.GroupBox4.TabIndex = 10
        Me.GroupBox4.TabStop = False
        '
        'Button_Read_Reader_Status_from_XML
        '
        Me.Button_Read_Reader_Status_from_XML.Location = New System.Drawing.Point(73, 43)
        Me.Button_Read_Reader_Status_from_XML.Name = "Button_Read_Reader_Status_from_XML"
        Me.Button_Read_Reader_Status_from_XML.Size = New System.Drawing.Size(75, 20)
        Me.Button_Read_Reader_Status_from_XML.TabIndex = 3
        Me.Button_Read_Reader_Status_from_XML.Text = "Display"
        Me.Button_Read_Reader_Status_from_XML.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(47, 23)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(125, 13)
        Me.Label9.TabIndex = 8
        Me.Label9.Text = "Display Configuration File"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.Button_Restore_Reader_Status_to_XML)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.Button_Write_Reader_Status_to_XML)
        Me.GroupBox3.Controls.Add(Me.Button_Get_Reader_Status)
        Me.GroupBox3.Location = New System.Drawing.Point(774, 353)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(216, 279)
        Me.GroupBox3.TabIndex = 9
        Me.GroupBox3.TabStop = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(37, 205)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(150, 13)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "Get Configuration from Reader"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(29, 37)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(166, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Save Reader Configuration to File"
        '
        'Button_Restore_Reader_Status_to_XML
        '
        Me.Button_Restore_Reader_Status_to_XML.Enabled = False
        Me.Button_Restore_Reader_Status_to_XML.Location = New System.Drawing.Point(75, 143)
        Me.Button_Restore_Reader_Status_to_XML.Name = "Button_Restore_Reader_Status_to_XML"
        Me.Button_Restore_Reader_Status_to_XML.Size = New System.Drawing.Size(75, 23)
        Me.Button_Restore_Reader_Status_to_XML.TabIndex = 4
        Me.Button_Restore_Reader_Status_to_XML.Text = "Restore"
        Me.Button_Restore_Reader_Status_to_XML.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(18, 121)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(189, 13)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Restore Reader Configuration from File"
        '
        'Button_Write_Reader_Status_to_XML
        '
        Me.Button_Write_Reader_Status_to_XML.Location = New System.Drawing.Point(75, 59)
        Me.Button_Write_Reader_Status_to_XML.Name = "Button_Write_Reader_Status_to_XML"
        Me.Button_Write_Reader_Status_to_XML.Size = New System.Drawing.Size(75, 23)
        Me.Button_Write_Reader_Status_to_XML.TabIndex = 2
        Me.Button_Write_Reader_Status_to_XML.Text = "Save"
        Me.Button_Write_Reader_Status_to_XML.UseVisualStyleBackColor = True
        '
        'Button_Get_Reader_Status
        '
        Me.Button_Get_Reader_Status.Location = New System.Drawing.Point(75, 227)
        Me.Button_Get_Reader_Status.Name = "Button_Get_Reader_Status"
        Me.Button_Get_Reader_Status.Size = New System.Drawing.Size(75, 23)
        Me.Button_Get_Reader_Status.TabIndex = 0
        Me.Button_Get_Reader_Status.Text = "Get"
        Me.Button_Get_Reader_Status.UseVisualStyleBackColor = True
        '
        'TB_Reader_Config
        '
        Me.TB_Reader_Config.Location = New System.Drawing.Point(26, 16)
        Me.TB_Reader_Config.Multiline = True
        Me.TB_Reader_Config.Name = "TB_Reader_Config"
        Me.TB_Reader_Config.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TB_Reader_Config.Size = New System.Drawing.Size(731, 617)
        Me.TB_Reader_Config.TabIndex = 1
        '
        'TabPage1_EMV
        '
        Me.TabPage1_EMV.Controls.Add(Me.Label17)
        Me.TabPage1_EMV.Controls.Add(Me.ComboBox_EMV_SelectCommand)
        Me.TabPage1_EMV.Controls.Add(Me.CheckBox_EMV_FirstResponseReference)
        Me.TabPage1_EMV.Controls.Add(Me.GroupBox6)
        Me.TabPage1_EMV.Controls.Add(Me.GroupBox5)
        Me.TabPage1_EMV.Controls.Add(Me.Label15)
        Me.TabPage1_EMV.Controls.Add(Me.TB_EMV_Reader_RX_Reference)
        Me.TabPage1_EMV.Controls.Add(Me.Label11)
        Me.TabPage1_EMV.Controls.Add(Me.Label14)
        Me.TabPage1_EMV.Controls.Add(Me.PictureBox2)
        Me.TabPage1_EMV.Controls.Add(Me.TB_EMV_Reader_RX)
        Me.TabPage1_EMV.Controls.Add(Me.TB_EMV_Reader_Command)
        Me.TabPage1_EMV.Controls.Add(Me.Button_EMV_Reader_Send)
        Me.TabPage1_EMV.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1_EMV.Name = "TabPage1_EMV"
        Me.TabPage1_EMV.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1_EMV.Size = New System.Drawing.Size(1008, 715)
        Me.TabPage1_EMV.TabIndex = 5
        Me.TabPage1_EMV.Text = "EMV"
        Me.TabPage1_EMV.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(114, 420)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(96, 13)
        Me.Label17.TabIndex = 36
        Me.Label17.Text = "Select default Cmd"
        '
        'ComboBox_EMV_SelectCommand
        '
        Me.ComboBox_EMV_SelectCommand.FormattingEnabled = True
        Me.ComboBox_EMV_SelectCommand.Items.AddRange(New Object() {"User defined", "Charge only read", "HDX+ read page 3"})
        Me.ComboBox_EMV_SelectCommand.Location = New System.Drawing.Point(233, 417)
        Me.ComboBox_EMV_SelectCommand.Name = "ComboBox_EMV_SelectCommand"
        Me.ComboBox_EMV_SelectCommand.Size = New System.Drawing.Size(375, 21)
        Me.ComboBox_EMV_SelectCommand.TabIndex = 35
        '
        'CheckBox_EMV_FirstResponseReference
        '
        Me.CheckBox_EMV_FirstResponseReference.AutoSize = True
        Me.CheckBox_EMV_FirstResponseReference.Checked = True
        Me.CheckBox_EMV_FirstResponseReference.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_EMV_FirstResponseReference.Location = New System.Drawing.Point(233, 586)
        Me.CheckBox_EMV_FirstResponseReference.Name = "CheckBox_EMV_FirstResponseReference"
        Me.CheckBox_EMV_FirstResponseReference.Size = New System.Drawing.Size(172, 17)
        Me.CheckBox_EMV_FirstResponseReference.TabIndex = 33
        Me.CheckBox_EMV_FirstResponseReference.Text = "Use first response as reference"
        Me.CheckBox_EMV_FirstResponseReference.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Label12)
        Me.GroupBox6.Location = New System.Drawing.Point(116, 93)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(332, 214)
        Me.GroupBox6.TabIndex = 32
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Help"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(34, 32)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(273, 156)
        Me.Label12.TabIndex = 31
        Me.Label12.Text = resources.GetString("Label12.Text")
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.CB_EMV_Reader_StopOnError)
        Me.GroupBox5.Controls.Add(Me.Label16)
        Me.GroupBox5.Controls.Add(Me.Label10)
        Me.GroupBox5.Controls.Add(Me.TB_EMV_LoopCount)
        Me.GroupBox5.Controls.Add(Me.TB_EMV_ErrorCount)
        Me.GroupBox5.Controls.Add(Me.CB_EMV_Reader_Continuous)
        Me.GroupBox5.Location = New System.Drawing.Point(689, 390)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(190, 211)
        Me.GroupBox5.TabIndex = 30
        Me.GroupBox5.TabStop = False
        '
        'CB_EMV_Reader_StopOnError
        '
        Me.CB_EMV_Reader_StopOnError.AutoSize = True
        Me.CB_EMV_Reader_StopOnError.Location = New System.Drawing.Point(45, 58)
        Me.CB_EMV_Reader_StopOnError.Name = "CB_EMV_Reader_StopOnError"
        Me.CB_EMV_Reader_StopOnError.Size = New System.Drawing.Size(88, 17)
        Me.CB_EMV_Reader_StopOnError.TabIndex = 30
        Me.CB_EMV_Reader_StopOnError.Text = "Stop on Error"
        Me.CB_EMV_Reader_StopOnError.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(45, 146)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(60, 13)
        Me.Label16.TabIndex = 29
        Me.Label16.Text = "Error Count"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(45, 93)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(62, 13)
        Me.Label10.TabIndex = 28
        Me.Label10.Text = "Loop Count"
        '
        'TB_EMV_LoopCount
        '
        Me.TB_EMV_LoopCount.Location = New System.Drawing.Point(48, 108)
        Me.TB_EMV_LoopCount.Name = "TB_EMV_LoopCount"
        Me.TB_EMV_LoopCount.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TB_EMV_LoopCount.Size = New System.Drawing.Size(100, 20)
        Me.TB_EMV_LoopCount.TabIndex = 27
        Me.TB_EMV_LoopCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TB_EMV_ErrorCount
        '
        Me.TB_EMV_ErrorCount.Location = New System.Drawing.Point(48, 161)
        Me.TB_EMV_ErrorCount.Name = "TB_EMV_ErrorCount"
        Me.TB_EMV_ErrorCount.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TB_EMV_ErrorCount.Size = New System.Drawing.Size(100, 20)
        Me.TB_EMV_ErrorCount.TabIndex = 26
        Me.TB_EMV_ErrorCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'CB_EMV_Reader_Continuous
        '
        Me.CB_EMV_Reader_Continuous.AutoSize = True
        Me.CB_EMV_Reader_Continuous.Location = New System.Drawing.Point(45, 31)
        Me.CB_EMV_Reader_Continuous.Name = "CB_EMV_Reader_Continuous"
        Me.CB_EMV_Reader_Continuous.Size = New System.Drawing.Size(109, 17)
        Me.CB_EMV_Reader_Continuous.TabIndex = 25
        Me.CB_EMV_Reader_Continuous.Text = "Continuous Mode"
        Me.CB_EMV_Reader_Continuous.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(113, 554)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(112, 13)
        Me.Label15.TabIndex = 24
        Me.Label15.Text = "Compare Response to"
        '
        'TB_EMV_Reader_RX_Reference
        '
        Me.TB_EMV_Reader_RX_Reference.Location = New System.Drawing.Point(233, 551)
        Me.TB_EMV_Reader_RX_Reference.Name = "TB_EMV_Reader_RX_Reference"
        Me.TB_EMV_Reader_RX_Reference.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TB_EMV_Reader_RX_Reference.Size = New System.Drawing.Size(375, 20)
        Me.TB_EMV_Reader_RX_Reference.TabIndex = 23
        Me.TB_EMV_Reader_RX_Reference.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(113, 522)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(93, 13)
        Me.Label11.TabIndex = 21
        Me.Label11.Text = "Reader Response"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(113, 449)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(92, 13)
        Me.Label14.TabIndex = 19
        Me.Label14.Text = "Reader Command"
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(504, 55)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(375, 284)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox2.TabIndex = 18
        Me.PictureBox2.TabStop = False
        '
        'TB_EMV_Reader_RX
        '
        Me.TB_EMV_Reader_RX.Location = New System.Drawing.Point(233, 519)
        Me.TB_EMV_Reader_RX.Name = "TB_EMV_Reader_RX"
        Me.TB_EMV_Reader_RX.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TB_EMV_Reader_RX.Size = New System.Drawing.Size(375, 20)
        Me.TB_EMV_Reader_RX.TabIndex = 15
        Me.TB_EMV_Reader_RX.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TB_EMV_Reader_Command
        '
        Me.TB_EMV_Reader_Command.Location = New System.Drawing.Point(233, 446)
        Me.TB_EMV_Reader_Command.Name = "TB_EMV_Reader_Command"
        Me.TB_EMV_Reader_Command.Size = New System.Drawing.Size(375, 20)
        Me.TB_EMV_Reader_Command.TabIndex = 13
        Me.TB_EMV_Reader_Command.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Button_EMV_Reader_Send
        '
        Me.Button_EMV_Reader_Send.Location = New System.Drawing.Point(748, 620)
        Me.Button_EMV_Reader_Send.Name = "Button_EMV_Reader_Send"
        Me.Button_EMV_Reader_Send.Size = New System.Drawing.Size(89, 23)
        Me.Button_EMV_Reader_Send.TabIndex = 12
        Me.Button_EMV_Reader_Send.Text = "Start"
        Me.Button_EMV_Reader_Send.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Legacy_Microreader_LMP1
        '
        Me.Legacy_Microreader_LMP1.Location = New System.Drawing.Point(24, 13)
        Me.Legacy_Microreader_LMP1.Name = "Legacy_Microreader_LMP1"
        Me.Legacy_Microreader_LMP1.Size = New System.Drawing.Size(569, 450)
        Me.Legacy_Microreader_LMP1.TabIndex = 0
        '
        'Bit_Sequence_BSP1
        '
        Me.Bit_Sequence_BSP1.Location = New System.Drawing.Point(24, 13)
        Me.Bit_Sequence_BSP1.Name = "Bit_Sequence_BSP1"
        Me.Bit_Sequence_BSP1.Size = New System.Drawing.Size(569, 450)
        Me.Bit_Sequence_BSP1.TabIndex = 0
        '
        'Easy_Code_Mode1
        '
        Me.Easy_Code_Mode1.Location = New System.Drawing.Point(24, 20)
        Me.Easy_Code_Mode1.Name = "Easy_Code_Mode1"
        Me.Easy_Code_Mode1.Size = New System.Drawing.Size(569, 348)
        Me.Easy_Code_Mode1.TabIndex = 0
        '
        'Setup_Mode1
        '
        Me.Setup_Mode1.Location = New System.Drawing.Point(24, 14)
        Me.Setup_Mode1.Name = "Setup_Mode1"
        Me.Setup_Mode1.Size = New System.Drawing.Size(569, 402)
        Me.Setup_Mode1.TabIndex = 0
        '
        'Microreader
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1016, 766)
        Me.Controls.Add(Me.TabControl_Main)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Microreader"
        Me.Text = "Mircoreader MRD2 Binary Protocol Debugger"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.TabControl_Main.ResumeLayout(False)
        Me.TabPage_TX_Protocol.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox_Low_Bit_Frequency.ResumeLayout(False)
        Me.GroupBox_Low_Bit_Frequency.PerformLayout()
        Me.GroupBox_LMR_Response_Decode.ResumeLayout(False)
        Me.GroupBox_LMR_Response_Decode.PerformLayout()
        Me.TabControl_TX_Protocol_Selection.ResumeLayout(False)
        Me.TabPage_TX_Protocol_LegacyMicroreader.ResumeLayout(False)
        Me.TabPage_TX_Protocol_BitSequence.ResumeLayout(False)
        Me.TabPage_TX_Protocol_EasyCodeMode.ResumeLayout(False)
        Me.TabPage_TX_Protocol_SetupMode.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage_Reader_Debug.ResumeLayout(False)
        Me.TabPage_Reader_Debug.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage_Script.ResumeLayout(False)
        Me.TabPage_Script.PerformLayout()
        Me.TabPage_Reader_Status.ResumeLayout(False)
        Me.TabPage_Reader_Status.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.TabPage1_EMV.ResumeLayout(False)
        Me.TabPage1_EMV.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
