''' <summary>
''' Builds a reader command frame as hex text from a device list, a command list, parameter boxes
''' and three mode radio buttons, and raises EasyCodeMode_Changed so other objects can read
''' ProtocolBytes or ProtocolString. Every UI change ends in GenOutputData. The device handler
''' refills the command list, and the command handler sets the command code and shows the boxes that
''' command needs. GenOutputData resets the shared pProtocolDataBytes record, fills the command
''' fields and two-digit data slots, then calls BuildProtocolString, which inserts the length byte
''' and appends an XOR check byte.
''' </summary>
Public Class clsEasy_Code_Mode

#Region "Events"
    ' define delegate
    Public Delegate Sub EasyCodeMode_ChangedEventHandler()
    ' declare event
    Public Event EasyCodeMode_Changed As EasyCodeMode_ChangedEventHandler

    ''' <summary>
    ''' Returns the record last filled by GenOutputData and BuildProtocolString. Because it is a
    ''' Structure, the caller gets a copy of its fields, but Data still refers to the same array,
    ''' which the next regeneration clears and refills.
    ''' </summary>
    Public ReadOnly Property ProtocolBytes As structProtocolData
        Get
            Return pProtocolDataBytes
        End Get
    End Property
    ''' <summary>
    ''' The whole frame as hex text, two characters per byte: start byte, length byte, command
    ''' fields, data bytes and the trailing check byte. It is rebuilt on every call to
    ''' GenOutputData.
    ''' </summary>
    Public ReadOnly Property ProtocolString As String
        Get
            Return pProtocolString
        End Get
    End Property

    Private Delegate Sub EasyCodeModeUpdateEventHandler()
    ''' <summary>
    ''' Any assignment raises EasyCodeModeUpdate; the Boolean value itself is ignored.
    ''' </summary>
    Public WriteOnly Property UpdateProtocol As Boolean
        Set(value As Boolean)
            RaiseEvent EasyCodeModeUpdate()
        End Set
    End Property
    Private Event EasyCodeModeUpdate As EasyCodeModeUpdateEventHandler

#End Region


#Region "Variable declarations"

    ''' <summary>
    ''' Read in GenOutputData, where True adds 64 to the device code written into CmdField2.
    ''' </summary>
    Private Send_Raw_Data As Boolean  'True = send Command Data in Raw Data format, False = send Command Data in Easy Code Mode
    ''' <summary>
    ''' Each string is both the text shown in a combo box and the key that the Select Case blocks
    ''' and the Param TextChanged handlers compare against the combo text, so changing one changes
    ''' both the display and the matching.
    ''' </summary>
    Const RO_Transponder As String = "Read Only Transponder"
    Const RW_Transponder As String = "Read Write Transponder"
    Const OTP_Transponder As String = "TMS37124 OTP Transponder"
    Const MPT_Transponder As String = "MPT 16/17 Transponder"
    Const HDXplus_Transponder As String = "HDX+Transponder"
    Const PaLFI_Transponder As String = "PaLFI Transponder"
    Const RepeatAsRawData As String = "Repeat Last Response as Raw Data"

    'Commands
    Const Charge_Only_Read As String = "Charge Only Read"
    Const General_Read As String = "General Read"
    Const Selective_Read As String = "Selective Read"
    Const Read_Multi_Block As String = "Read Multi Block"
    Const Selective_Read_Multi_Block As String = "Selective Read Multi Block"

    Const Read_UID As String = "Read UID"
    Const Read_Config As String = "Read_Config"

    Const Program As String = "Program"
    Const Selective_Program As String = "Selective Program"
    Const Program_Multi_Blocks As String = "Program Multi Blocks"
    Const Selective_Program_Multi_Blocks As String = "Selective Program Multi Blocks"
    Const Program_and_calc_CRC As String = "Program (CRC by Reader)"
    Const Write_Config As String = "Write Config"
    Const Write_AID As String = "Write AID"
    Const Write_TI_RW As String = "Write R/W Transponder"
    Const Write_C_Trim As String = "Write C-Trim"
    Const Lock As String = "Lock"
    Const Selective_Lock As String = "Selective Lock"
    Const Protect As String = "Protect"
    Const Selective_Protect As String = "Selective Protect"
    Const MSP_Access As String = "MSP Access"
    Const Battery_Check As String = "Battery Check"
    Const Battery_Charge As String = "Battery Charge"
    Const Successive_Approx_C_Trim As String = "Successive Approximation C-Triming"
    Const Stay_Quiet As String = "Stay Quiet"

    ''' <summary>
    ''' One field per frame byte, each held as two hex characters. BuildProtocolString joins them in
    ''' declaration order, then Data slots 0 to 17, then BCC. Fields left empty add nothing, so only
    ''' the fields GenOutputData fills reach the frame.
    ''' </summary>
    Public Structure structProtocolData
        Public Start As String
        Public CmdLength As String
        Public CmdField1 As String
        Public CmdField2 As String
        Public CmdField3 As String
        Public PowerBurst1 As String
        Public PowerPause As String
        Public PowerBurst2 As String
        Public toffLowLSB As String
        Public toffLowMSB As String
        Public tonLowLSB As String
        Public tonLowMSB As String
        Public toffHighLSB As String
        Public toffHighMSB As String
        Public tonHighLSB As String
        Public tonHighMSB As String
        Public DataLenght As String
        Public Data As String()
        Public BCC As String
    End Structure

    ''' <summary>
    ''' Shared by ClearProtocolData, GenOutputData and BuildProtocolString; each regeneration
    ''' rebuilds it from scratch rather than editing the previous frame.
    ''' </summary>
    Private pProtocolDataBytes As structProtocolData

    Private pProtocolString As String

    ''' <summary>
    ''' Set per command by ComboBox_Command_SelectedIndexChanged as two command-field bytes plus the
    ''' bytes GenOutputData appends. For example, HDX+ Selective Read has 1 command byte + 6 UID
    ''' bytes + 1 block byte = 8, plus 2 gives 10. The frame's own length byte is counted from the
    ''' built text in BuildProtocolString.
    ''' </summary>
    Private CmdLength As Integer
    ''' <summary>
    ''' Device number chosen by the device handler and written as hex into CmdField2; 17 becomes
    ''' "11".
    ''' </summary>
    Private Device_Code As Integer
    Private CmdData As String
    ''' <summary>
    ''' Command number chosen by the command handler; it becomes the first data byte, so 18 becomes
    ''' "12".
    ''' </summary>
    Private Device_Command As Integer
    ''' <summary>
    ''' 0, 1 or 2 from the mode radio buttons; GenOutputData adds 128, giving CmdField1 "80", "81"
    ''' or "82".
    ''' </summary>
    Private CommandMode As Integer
    ''' <summary>
    ''' Set by the device handler for every entry except the repeat entry, which leaves the earlier
    ''' device in place. The command handler and GenOutputData branch on it.
    ''' </summary>
    Private SelectedDevice As String
    ''' <summary>
    ''' Copy of the command list text, compared against the command constants in GenOutputData; the
    ''' "dont care" entry matches none of them.
    ''' </summary>
    Private SelectedCommand As String
    Private SavedRawDataCheckedState As Boolean

#End Region

    Public ReadOnly Property DeviceCode() As Integer
        Get
            Return Device_Code
        End Get
    End Property
    Public ReadOnly Property DeviceCommand() As Integer
        Get
            Return Device_Command
        End Get
    End Property
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ComboBox_Device.Items.Add(RO_Transponder)
        ComboBox_Device.Items.Add(RW_Transponder)
        ComboBox_Device.Items.Add(OTP_Transponder)
        ComboBox_Device.Items.Add(MPT_Transponder)
        ComboBox_Device.Items.Add(HDXplus_Transponder)
        ComboBox_Device.Items.Add(PaLFI_Transponder)
        ComboBox_Device.Items.Add(RepeatAsRawData)
        ' Selecting index 0 raises ComboBox_Device_SelectedIndexChanged, which fills the command
        ' list, runs the command handler and builds a frame before the constructor goes on.
        ComboBox_Device.SelectedIndex = 0

        ' These assignments run after the selection above has already built a frame, so they only
        ' reach the frame at the next regeneration.
        CommandMode = 0
        Device_Code = 0
        Device_Command = 0
        SavedRawDataCheckedState = False
    End Sub
    Private Property CheckBox_SendRawData As Object

    ''' <summary>
    ''' Resets the record before each regeneration. ReDim Preserve gives Data slots 0 to 18,
    ''' creating the array on the first call. Slots 0 to 17, the ones BuildProtocolString reads, are
    ''' emptied so bytes from a longer earlier command cannot linger. CmdLength "00" is only a
    ''' placeholder that BuildProtocolString replaces.
    ''' </summary>
    Private Sub ClearProtocolData()

        ReDim Preserve pProtocolDataBytes.Data(18)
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
        For i As Integer = 0 To 17
            pProtocolDataBytes.Data(i) = ""
        Next

    End Sub

    ''' <summary>
    ''' Joins the record into pProtocolString, then replaces the length byte and appends the check
    ''' byte. Traced for Charge Only Read on the first device in single mode: "01", "00", "80", "00"
    ''' and data "00" give "0100800000", ten characters.
    ''' </summary>
    Private Sub BuildProtocolString()
        Dim i As Integer
        Dim BCC As Integer

        'Command Frame
        pProtocolString = pProtocolDataBytes.Start & pProtocolDataBytes.CmdLength & pProtocolDataBytes.CmdField1 & pProtocolDataBytes.CmdField2 & pProtocolDataBytes.CmdField3 & pProtocolDataBytes.PowerBurst1 & pProtocolDataBytes.PowerPause & pProtocolDataBytes.PowerBurst2 & pProtocolDataBytes.toffLowLSB & pProtocolDataBytes.toffLowMSB & pProtocolDataBytes.tonLowLSB & pProtocolDataBytes.tonLowMSB & pProtocolDataBytes.toffHighLSB & pProtocolDataBytes.toffHighMSB & pProtocolDataBytes.tonHighLSB & pProtocolDataBytes.tonHighMSB & pProtocolDataBytes.DataLenght
        For i = 0 To 17
            pProtocolString += pProtocolDataBytes.Data(i)
        Next
        ' The length is the count of bytes after the start and length bytes: (10 - 4) \ 2 = 3,
        ' written as "03". ProtocolString returns pProtocolString, so this reads the text just
        ' built.
        pProtocolDataBytes.CmdLength = Hex((Len(ProtocolString) - 4) \ 2).PadLeft(2, "0")
        ' Keeps characters 1 and 2 (the start byte), inserts the new length, and appends
        ' everything from character 5, giving "0103800000" in the example.
        pProtocolString = Mid(pProtocolString, 1, 2) & pProtocolDataBytes.CmdLength & Mid(pProtocolString, 5, Len(pProtocolString) - 4)
        ' BCC is the XOR of the two-character pairs that Utility.HexToByte reads from character 3
        ' onward, so the start byte is left out and the length byte is included.
        BCC = 0
        For i = 1 To Len(ProtocolString)
            BCC = BCC Xor Utility.HexToByte(Mid(ProtocolString, i * 2 + 1, 2))
        Next
        ' Takes characters three and four of the text Utility.DecToHex returns as the check byte,
        ' then appends it to close the frame.
        pProtocolDataBytes.BCC = Mid(Utility.DecToHex(BCC), 3, 2)
        pProtocolString += pProtocolDataBytes.BCC

        ' Handlers are notified here and again at the end of GenOutputData, so they run twice per
        ' regeneration and see the same finished frame both times.
        RaiseEvent EasyCodeMode_Changed()

    End Sub

    ''' <summary>
    ''' Each Fill_ method clears and refills the command list and selects its first item. That
    ''' selection raises ComboBox_Command_SelectedIndexChanged, which sets the command code, shows
    ''' the boxes for SelectedDevice and regenerates the frame. The read-only device offers Charge
    ''' Only Read alone.
    ''' </summary>
    Private Sub Fill_RO_Command_Selection()

        ComboBox_Command.Items.Clear()
        ComboBox_Command.Items.Add(Charge_Only_Read)
        ComboBox_Command.SelectedIndex = 0

    End Sub
    ''' <summary>
    ''' RW and OTP offer the same three commands; their frames still differ through Device_Code (1
    ''' or 17).
    ''' </summary>
    Private Sub Fill_RW_Command_Selection()

        ComboBox_Command.Items.Clear()
        ComboBox_Command.Items.Add(Charge_Only_Read)
        ComboBox_Command.Items.Add(Program)
        ComboBox_Command.Items.Add(Program_and_calc_CRC)
        ComboBox_Command.SelectedIndex = 0

    End Sub
    Private Sub Fill_OTP_Command_Selection()

        ComboBox_Command.Items.Clear()
        ComboBox_Command.Items.Add(Charge_Only_Read)
        ComboBox_Command.Items.Add(Program)
        ComboBox_Command.Items.Add(Program_and_calc_CRC)
        ComboBox_Command.SelectedIndex = 0

    End Sub
    ''' <summary>
    ''' On this device, General Read and Lock each take one decimal page number.
    ''' </summary>
    Private Sub Fill_MPT_Command_Selection()

        ComboBox_Command.Items.Clear()
        ComboBox_Command.Items.Add(Charge_Only_Read)
        ComboBox_Command.Items.Add(General_Read)
        ComboBox_Command.Items.Add(Program)
        ComboBox_Command.Items.Add(Program_and_calc_CRC)
        ComboBox_Command.Items.Add(Lock)
        ComboBox_Command.SelectedIndex = 0

    End Sub
    ''' <summary>
    ''' HDX+ has the longest list, nineteen commands, and is the only device offering the
    ''' multi-block, UID, config and trim commands.
    ''' </summary>
    Private Sub Fill_HDXplus_Command_Selection()

        ComboBox_Command.Items.Clear()
        ComboBox_Command.Items.Add(Charge_Only_Read)
        ComboBox_Command.Items.Add(General_Read)
        ComboBox_Command.Items.Add(Selective_Read)
        ComboBox_Command.Items.Add(Read_Multi_Block)
        ComboBox_Command.Items.Add(Selective_Read_Multi_Block)
        ComboBox_Command.Items.Add(Read_UID)
        ComboBox_Command.Items.Add(Read_Config)
        ComboBox_Command.Items.Add(Program)
        ComboBox_Command.Items.Add(Selective_Program)
        ComboBox_Command.Items.Add(Program_Multi_Blocks)
        ComboBox_Command.Items.Add(Selective_Program_Multi_Blocks)
        ComboBox_Command.Items.Add(Write_Config)
        ComboBox_Command.Items.Add(Write_AID)
        ComboBox_Command.Items.Add(Write_TI_RW)
        ComboBox_Command.Items.Add(Write_C_Trim)
        ComboBox_Command.Items.Add(Lock)
        ComboBox_Command.Items.Add(Selective_Lock)
        ComboBox_Command.Items.Add(Successive_Approx_C_Trim)
        ComboBox_Command.Items.Add(Stay_Quiet)
        ComboBox_Command.SelectedIndex = 0

    End Sub
    ''' <summary>
    ''' PaLFI has no Charge Only Read, so the list opens on General Read, and its page box appears
    ''' at once.
    ''' </summary>
    Private Sub Fill_PaLFI_Command_Selection()

        ComboBox_Command.Items.Clear()
        ComboBox_Command.Items.Add(General_Read)
        ComboBox_Command.Items.Add(Selective_Read)
        ComboBox_Command.Items.Add(Program)
        ComboBox_Command.Items.Add(Selective_Program)
        ComboBox_Command.Items.Add(Lock)
        ComboBox_Command.Items.Add(Selective_Lock)
        ComboBox_Command.Items.Add(Protect)
        ComboBox_Command.Items.Add(Selective_Protect)
        ComboBox_Command.Items.Add(MSP_Access)
        ComboBox_Command.Items.Add(Battery_Check)
        ComboBox_Command.Items.Add(Battery_Charge)
        ComboBox_Command.SelectedIndex = 0

    End Sub
    ''' <summary>
    ''' The single "dont care" item matches no command constant. The command handler falls into Case
    ''' Else (code 0, length 3), and GenOutputData adds no parameters, so the data is just "00".
    ''' </summary>
    Private Sub Fill_Repeat_Command_Selection()

        ComboBox_Command.Items.Clear()
        ComboBox_Command.Items.Add("dont care")
        ComboBox_Command.SelectedIndex = 0

    End Sub
    ''' <summary>
    ''' Each radio button's CheckedChanged calls this, and that event fires both for the button
    ''' losing its check and for the one gaining it, so the frame is rebuilt each time. The buttons
    ''' are tested in a fixed order; if none is checked, CommandMode keeps its previous value.
    ''' </summary>
    Private Sub Command_Mode()

        If RadioButton_Mode_Single.Checked = True Then
            CommandMode = 0
        ElseIf RadioButton_Mode_NormalCont.Checked = True Then
            CommandMode = 1
        ElseIf RadioButton_Mode_ContLine.Checked = True Then
            CommandMode = 2
        End If

        GenOutputData()

    End Sub
    ''' <summary>
    ''' Maps the device text to Device_Code and refills the command list. SelectedDevice is assigned
    ''' before the Fill_ call because the selection made by that call runs the command handler,
    ''' which reads SelectedDevice to decide which boxes to show.
    ''' </summary>
    Private Sub ComboBox_Device_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_Device.SelectedIndexChanged

        Select Case ComboBox_Device.Text
            Case RO_Transponder
                Device_Code = 0
                SelectedDevice = RO_Transponder
                Fill_RO_Command_Selection()
            Case RW_Transponder
                Device_Code = 1
                SelectedDevice = RW_Transponder
                Fill_RW_Command_Selection()
            Case OTP_Transponder
                Device_Code = 17
                SelectedDevice = OTP_Transponder
                Fill_OTP_Command_Selection()
            Case MPT_Transponder
                Device_Code = 2
                SelectedDevice = MPT_Transponder
                Fill_MPT_Command_Selection()
            Case HDXplus_Transponder
                Device_Code = 3
                SelectedDevice = HDXplus_Transponder
                Fill_HDXplus_Command_Selection()
            Case PaLFI_Transponder
                Device_Code = 7
                SelectedDevice = PaLFI_Transponder
                Fill_PaLFI_Command_Selection()
            ' Sets only Device_Code 47 ("2F"); SelectedDevice keeps the device chosen before, and
            ' the command handler and GenOutputData still read it.
            Case RepeatAsRawData
                Device_Code = 47
                Fill_Repeat_Command_Selection()
        End Select

        ' Rebuilds once more after the command handler's own rebuild, so the frame reflects the
        ' final state even if the refill raised no selection change.
        GenOutputData()

    End Sub
    ''' <summary>
    ''' Sets Device_Command and CmdLength for the chosen command and shows only the boxes that
    ''' command uses on SelectedDevice. MaxLength follows the field: a hex field gets one character
    ''' per 4 bits, so 48 bits gives 12. A decimal page or block field gets 2, so at most 99, which
    ''' is "63" in hex and still fits the two-digit slot.
    ''' </summary>
    Private Sub ComboBox_Command_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_Command.SelectedIndexChanged

        SelectedCommand = ComboBox_Command.Text
        ' Hides all five boxes and resets them to "0" before the cases below show the needed ones.
        ' Each reset raises a TextChanged handler, which regenerates while Device_Command still
        ' holds the previous command's code.
        DisableParamFields()
        Select Case SelectedCommand
            Case Charge_Only_Read
                Device_Command = 0
                CmdLength = 3
            Case General_Read
                Device_Command = 1
                If SelectedDevice = MPT_Transponder Then
                    TextBox_Param1.Visible = True
                    TextBox_Param1.MaxLength = 2
                    Help_Param1.Visible = True
                    Help_Param1.Text = "Page Number (decimal)"
                    CmdLength = 4
                End If
                If SelectedDevice = PaLFI_Transponder Then
                    TextBox_Param1.Visible = True
                    TextBox_Param1.MaxLength = 2
                    Help_Param1.Visible = True
                    Help_Param1.Text = "Page Number (decimal)"
                    CmdLength = 4
                End If
                If SelectedDevice = HDXplus_Transponder Then
                    TextBox_Param1.Visible = True
                    TextBox_Param1.MaxLength = 2
                    Help_Param1.Visible = True
                    Help_Param1.Text = "Block Number (decimal)"
                    CmdLength = 4
                End If
            ' HDX+ selects by a 48-bit UID (12 hex digits) and PaLFI by an 8-bit address; both
            ' then take a decimal block or page number. HDX+ gives 1 + 6 + 1 = 8 bytes plus 2,
            ' which is 10; PaLFI gives 1 + 1 + 1 = 3 plus 2, which is 5.
            Case Selective_Read
                Device_Command = 2
                If SelectedDevice = HDXplus_Transponder Then
                    TextBox_Param1.Visible = True
                    TextBox_Param1.MaxLength = 12
                    Help_Param1.Visible = True
                    Help_Param1.Text = "UID hex (48 bits)"
                    TextBox_Param2.Visible = True
                    TextBox_Param2.MaxLength = 2
                    Help_Param2.Visible = True
                    Help_Param2.Text = "Block Number (decimal)"
                    CmdLength = 10
                End If
                If SelectedDevice = PaLFI_Transponder Then
                    TextBox_Param1.Visible = True
                    TextBox_Param1.MaxLength = 2
                    Help_Param1.Visible = True
                    Help_Param1.Text = "Selective Address hex (8 bits)"
                    TextBox_Param2.Visible = True
                    TextBox_Param2.MaxLength = 2
                    Help_Param2.Visible = True
                    Help_Param2.Text = "Page Nummber (decimal)"
                    CmdLength = 5
                End If

            Case Read_Multi_Block
                Device_Command = 3
                If SelectedDevice = HDXplus_Transponder Then
                    TextBox_Param1.Visible = True
                    TextBox_Param1.MaxLength = 2
                    Help_Param1.Visible = True
                    Help_Param1.Text = "First Block Nr. (decimal)"
                    CmdLength = 4
                End If
            Case Selective_Read_Multi_Block
                Device_Command = 4
                If SelectedDevice = HDXplus_Transponder Then
                    TextBox_Param1.Visible = True
                    TextBox_Param1.MaxLength = 12
                    Help_Param1.Visible = True
                    Help_Param1.Text = "UID hex (48 bits)"
                    TextBox_Param2.Visible = True
                    TextBox_Param2.MaxLength = 2
                    Help_Param2.Visible = True
                    Help_Param2.Text = "First Block Nr. (decimal)"
                    CmdLength = 10
                End If
            Case Read_UID
                Device_Command = 5
                CmdLength = 3
            Case Read_Config
                Device_Command = 6
                CmdLength = 3
            ' The data width per device sets both MaxLength and the padding in GenOutputData: 80
            ' bits (20 digits) for RW, OTP and MPT, 32 bits (8) for HDX+, and 40 bits (10) for
            ' PaLFI. For RW: command 1 + keyword 1 + password 1 + ID 10 = 13 bytes, plus 2 gives
            ' 15.
            Case Program
                Device_Command = 17
                If SelectedDevice = RW_Transponder Then
                    TextBox_Param1.Visible = True
                    TextBox_Param1.MaxLength = 2
                    Help_Param1.Visible = True
                    Help_Param1.Text = "Keyword hex (8 bits)"
                    TextBox_Param2.Visible = True
                    TextBox_Param2.MaxLength = 2
                    Help_Param2.Visible = True
                    Help_Param2.Text = "Password hex (8 bits)"
                    TextBox_Param3.Visible = True
                    TextBox_Param3.MaxLength = 20
                    Help_Param3.Visible = True
                    Help_Param3.Text = "ID hex (80 bits)or(16 + 64 bits)"
                    CmdLength = 15
                End If
                If SelectedDevice = OTP_Transponder Then
                    TextBox_Param1.Visible = True
                    TextBox_Param1.MaxLength = 2
                    Help_Param1.Visible = True
                    Help_Param1.Text = "Keyword hex (8 bits)"
                    TextBox_Param2.Visible = True
                    TextBox_Param2.MaxLength = 2
                    Help_Param2.Visible = True
                    Help_Param2.Text = "Password hex (8 bits)"
                    TextBox_Param3.Visible = True
                    TextBox_Param3.MaxLength = 20
                    Help_Param3.Visible = True
                    Help_Param3.Text = "ID hex (80 bits)or(16 + 64 bits)"
                    CmdLength = 15
                End If
                If SelectedDevice = MPT_Transponder Then
                    TextBox_Param1.Visible = True
                    TextBox_Param1.MaxLength = 2
                    Help_Param1.Visible = True
                    Help_Param1.Text = "Page Number (decimal)"
                    TextBox_Param2.Visible = True
                    TextBox_Param2.MaxLength = 20
                    Help_Param2.Visible = True
                    Help_Param2.Text = "Write Data hex (80 bits)"
                    CmdLength = 14
                End If
                If SelectedDevice = HDXplus_Transponder Then
                    TextBox_Param1.Visible = True
                    TextBox_Param1.MaxLength = 2
                    Help_Param1.Visible = True
                    Help_Param1.Text = "Block Number (decimal)"
                    TextBox_Param2.Visible = True
                    TextBox_Param2.MaxLength = 8
                    Help_Param2.Visible = True
                    Help_Param2.Text = "Write Data hex (32 bits)"
                    CmdLength = 8
                End If

                ' The 40-bit width is the starting point; TextBox_Param1_TextChanged narrows it to
                ' 8 bits once page 1 or 2 is typed.
                If SelectedDevice = PaLFI_Transponder Then
                    TextBox_Param1.Visible = True
                    TextBox_Param1.MaxLength = 2
                    Help_Param1.Visible = True
                    Help_Param1.Text = "Page Number (decimal)"
                    TextBox_Param2.Visible = True
                    TextBox_Param2.MaxLength = 10
                    Help_Param2.Visible = True
                    Help_Param2.Text = "Write Data hex (40 bits)"
                    CmdLength = 9
                End If

            Case Selective_Program
                Device_Command = 18
                If SelectedDevice = HDXplus_Transponder Then
                    TextBox_Param1.Visible = True
                    TextBox_Param1.MaxLength = 12
                    Help_Param1.Visible = True
                    Help_Param1.Text = "UID hex (48 bits)"
                    TextBox_Param2.Visible = True
                    TextBox_Param2.MaxLength = 2
                    Help_Param2.Visible = True
                    Help_Param2.Text = "Block Number (decimal)"
                    TextBox_Param3.Visible = True
                    TextBox_Param3.MaxLength = 8
                    Help_Param3.Visible = True
                    Help_Param3.Text = "Write Data hex (32 bits)"
                    CmdLength = 14
                End If
                ' Here the page is in Param2, so TextBox_Param2_TextChanged adjusts the width of
                ' Param3 instead.
                If SelectedDevice = PaLFI_Transponder Then
                    TextBox_Param1.Visible = True
                    TextBox_Param1.MaxLength = 2
                    Help_Param1.Visible = True
                    Help_Param1.Text = "Selective Address hex (8 bits)"
                    TextBox_Param2.Visible = True
                    TextBox_Param2.MaxLength = 2
                    Help_Param2.Visible = True
                    Help_Param2.Text = "Page Number (decimal)"
                    TextBox_Param3.Visible = True
                    TextBox_Param3.MaxLength = 10
                    Help_Param3.Visible = True
                    Help_Param3.Text = "Write Data hex (40 bits)"
                    CmdLength = 10
                End If

            Case Program_Multi_Blocks
                Device_Command = 19
                If SelectedDevice = HDXplus_Transponder Then
                    TextBox_Param1.Visible = True
                    TextBox_Param1.MaxLength = 2
                    Help_Param1.Visible = True
                    Help_Param1.Text = "First Block Nr. (decimal)"
                    TextBox_Param2.Visible = True
                    TextBox_Param2.MaxLength = 8
                    Help_Param2.Visible = True
                    Help_Param2.Text = "Data First Block hex (32 bits)"
                    TextBox_Param3.Visible = True
                    TextBox_Param3.MaxLength = 8
                    Help_Param3.Visible = True
                    Help_Param3.Text = "Data Second Block hex (32 bits)"
                    CmdLength = 12
                End If
            Case Selective_Program_Multi_Blocks
                ' The HDX+ layout is command 1 + UID 6 + first block 1 + two 4-byte blocks = 16
                ' bytes, plus 2 gives 18.
                If SelectedDevice = HDXplus_Transponder Then
                    TextBox_Param1.Visible = True
                    TextBox_Param1.MaxLength = 12
                    Help_Param1.Visible = True
                    Help_Param1.Text = "UID hex (48 bits)"
                    TextBox_Param2.Visible = True
                    TextBox_Param2.MaxLength = 2
                    Help_Param2.Visible = True
                    Help_Param2.Text = "First Block Nr. (decimal)"
                    TextBox_Param3.Visible = True
                    TextBox_Param3.MaxLength = 8
                    Help_Param3.Visible = True
                    Help_Param3.Text = "Data First Block hex (32 bits)"
                    TextBox_Param4.Visible = True
                    TextBox_Param4.MaxLength = 8
                    Help_Param4.Visible = True
                    Help_Param4.Text = "Data Second Block hex (32 bits)"
                    CmdLength = 18
                End If
                ' Assigned after the If, so the code is 20 whatever device is selected.
                Device_Command = 20
            ' Same boxes as Program for RW, OTP and MPT, but with 64-bit data (16 digits). For RW:
            ' 1 + 1 + 1 + 8 = 11 bytes, plus 2 gives 13.
            Case Program_and_calc_CRC
                Device_Command = 21
                If SelectedDevice = RW_Transponder Then
                    TextBox_Param1.Visible = True
                    TextBox_Param1.MaxLength = 2
                    Help_Param1.Visible = True
                    Help_Param1.Text = "Keyword hex (8 bits)"
                    TextBox_Param2.Visible = True
                    TextBox_Param2.MaxLength = 2
                    Help_Param2.Visible = True
                    Help_Param2.Text = "Password hex (8 bits)"
                    TextBox_Param3.Visible = True
                    TextBox_Param3.MaxLength = 16
                    Help_Param3.Visible = True
                    Help_Param3.Text = "ID hex (64 bits)"
                    CmdLength = 13
                End If
                If SelectedDevice = OTP_Transponder Then
                    TextBox_Param1.Visible = True
                    TextBox_Param1.MaxLength = 2
                    Help_Param1.Visible = True
                    Help_Param1.Text = "Keyword hex (8 bits)"
                    TextBox_Param2.Visible = True
                    TextBox_Param2.MaxLength = 2
                    Help_Param2.Visible = True
                    Help_Param2.Text = "Password hex (8 bits)"
                    TextBox_Param3.Visible = True
                    TextBox_Param3.MaxLength = 16
                    Help_Param3.Visible = True
                    Help_Param3.Text = "ID hex (64 bits)"
                    CmdLength = 13
                End If
                If SelectedDevice = MPT_Transponder Then
                    TextBox_Param1.Visible = True
                    TextBox_Param1.MaxLength = 2
                    Help_Param1.Visible = True
                    Help_Param1.Text = "Page Number (decimal)"
                    TextBox_Param2.Visible = True
                    TextBox_Param2.MaxLength = 16
                    Help_Param2.Visible = True
                    Help_Param2.Text = "Write Data hex (64 bits)"
                    CmdLength = 12
                End If

            Case Write_Config
                Device_Command = 22
                If SelectedDevice = HDXplus_Transponder Then
                    TextBox_Param1.Visible = True
                    TextBox_Param1.MaxLength = 2
                    Help_Param1.Visible = True
                    Help_Param1.Text = "Config. Byte 1 hex (8 bits)"
                    TextBox_Param2.Visible = True
                    TextBox_Param2.MaxLength = 2
                    Help_Param2.Visible = True
                    Help_Param2.Text = "Config. Byte 2 hex (8 bits)"
                    CmdLength = 5
                End If
            Case Write_AID
                Device_Command = 23
                If SelectedDevice = HDXplus_Transponder Then
                    TextBox_Param1.Visible = True
                    TextBox_Param1.MaxLength = 16
                    Help_Param1.Visible = True
                    Help_Param1.Text = "AID hex (64 bits)"
                    CmdLength = 11
                End If
            Case Write_TI_RW
                Device_Command = 24
                If SelectedDevice = HDXplus_Transponder Then
                    TextBox_Param1.Visible = True
                    TextBox_Param1.MaxLength = 20
                    Help_Param1.Visible = True
                    Help_Param1.Text = "Write Data hex (80 bits)"
                    CmdLength = 13
                End If
            Case Write_C_Trim
                Device_Command = 25
                If SelectedDevice = HDXplus_Transponder Then
                    TextBox_Param1.Visible = True
                    TextBox_Param1.MaxLength = 2
                    Help_Param1.Visible = True
                    Help_Param1.Text = "Trimm Value hex (8 bits)"
                    CmdLength = 4
                End If
            ' Uses the same box layout and padding as Write C-Trim; only the command code differs,
            ' 54 ("36") instead of 25 ("19").
            Case Successive_Approx_C_Trim
                Device_Command = 54
                If SelectedDevice = HDXplus_Transponder Then
                    TextBox_Param1.Visible = True
                    TextBox_Param1.MaxLength = 2
                    Help_Param1.Visible = True
                    Help_Param1.Text = "Trimm Value hex (8 bits)"
                    CmdLength = 4
                End If
            Case Stay_Quiet
                Device_Command = 55
                If SelectedDevice = HDXplus_Transponder Then
                    TextBox_Param1.Visible = True
                    TextBox_Param1.MaxLength = 12
                    Help_Param1.Visible = True
                    Help_Param1.Text = "UID hex (48 bits)"
                    CmdLength = 9
                End If

            ' MPT, HDX+ and PaLFI all take one decimal field here, with CmdLength 4: command byte
            ' plus one page byte, plus 2.
            Case Lock
                Device_Command = 32
                If SelectedDevice = MPT_Transponder Or SelectedDevice = HDXplus_Transponder Then
                    TextBox_Param1.Visible = True
                    TextBox_Param1.MaxLength = 2
                    Help_Param1.Visible = True
                    Help_Param1.Text = "Page Number (decimal)"
                    CmdLength = 4
                End If
                If SelectedDevice = PaLFI_Transponder Then
                    TextBox_Param1.Visible = True
                    TextBox_Param1.MaxLength = 2
                    Help_Param1.Visible = True
                    Help_Param1.Text = "Page Number (decimal)"
                    CmdLength = 4
                End If
            Case Selective_Lock
                Device_Command = 34
                If SelectedDevice = HDXplus_Transponder Then
                    TextBox_Param1.Visible = True
                    TextBox_Param1.MaxLength = 12
                    Help_Param1.Visible = True
                    Help_Param1.Text = "UID hex (48 bits)"
                    TextBox_Param2.Visible = True
                    TextBox_Param2.MaxLength = 2
                    Help_Param2.Visible = True
                    Help_Param2.Text = "Block Number (decimal)"
                    CmdLength = 10
                End If
                If SelectedDevice = PaLFI_Transponder Then
                    TextBox_Param1.Visible = True
                    TextBox_Param1.MaxLength = 2
                    Help_Param1.Visible = True
                    Help_Param1.Text = "Selective Address hex (8 bits)"
                    TextBox_Param2.Visible = True
                    TextBox_Param2.MaxLength = 2
                    Help_Param2.Visible = True
                    Help_Param2.Text = "Page Number (decimal)"
                    CmdLength = 5
                End If

            Case Protect
                Device_Command = 35
                If SelectedDevice = PaLFI_Transponder Then
                    TextBox_Param1.Visible = True
                    TextBox_Param1.MaxLength = 2
                    Help_Param1.Visible = True
                    Help_Param1.Text = "Page Number (decimal)"
                    CmdLength = 4
                End If
            Case Selective_Protect
                Device_Command = 36
                If SelectedDevice = PaLFI_Transponder Then
                    TextBox_Param1.Visible = True
                    TextBox_Param1.MaxLength = 2
                    Help_Param1.Visible = True
                    Help_Param1.Text = "Selective Address hex (8 bits)"
                    TextBox_Param2.Visible = True
                    TextBox_Param2.MaxLength = 2
                    Help_Param2.Visible = True
                    Help_Param2.Text = "Page Number (decimal)"
                    CmdLength = 5
                End If

            ' Battery Check and Battery Charge take no parameters, so the data is the command byte
            ' alone and the length is 3.
            Case Battery_Check
                Device_Command = 51
                CmdLength = 3
            Case Battery_Charge
                Device_Command = 52
                CmdLength = 3
            ' The data is 48 bits (12 hex digits). The access time is decimal milliseconds, up to
            ' 9999 with MaxLength 4, which GenOutputData turns into at most four hex digits,
            ' "270F".
            Case MSP_Access
                Device_Command = 53
                If SelectedDevice = PaLFI_Transponder Then
                    TextBox_Param1.Visible = True
                    TextBox_Param1.MaxLength = 12
                    Help_Param1.Visible = True
                    Help_Param1.Text = "Data hex (48 bits)"
                    TextBox_Param2.Visible = True
                    TextBox_Param2.MaxLength = 4
                    Help_Param2.Visible = True
                    Help_Param2.Text = "MSP Access Time [ms]"
                    CmdLength = 8
                End If

            ' Reached by the repeat entry's "dont care" item; the command byte becomes "00".
            Case Else
                Device_Command = 0
                CmdLength = 3
        End Select

        GenOutputData()

    End Sub
    ''' <summary>
    ''' Keeps the width of the PaLFI Program data box in step with the page typed into Param1, then
    ''' regenerates.
    ''' </summary>
    Private Sub TextBox_Param1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox_Param1.TextChanged

        ' An empty box leaves the data field as it is.
        If ComboBox_Command.Text = Program And ComboBox_Device.Text = PaLFI_Transponder And Len(TextBox_Param1.Text) > 0 Then
            ' Val reads the leading digits, so text that is no number counts as 0. The page-1/2
            ' rule must stay in step with the PaLFI Program branch in GenOutputData.
            If Val(TextBox_Param1.Text) = 1 Or Val(TextBox_Param1.Text) = 2 Then
                TextBox_Param2.MaxLength = 2
                Help_Param2.Text = "Write Data hex (8 bits)"
                ' The message only warns. The longer text stays in the box, because MaxLength does
                ' not shorten existing text, and GenOutputData still reads it, because PadLeft
                ' pads but never truncates.
                If Len(TextBox_Param2.Text) > 2 Then
                    MessageBox.Show("Page 1 and 2 are only programmable with 8 bits of data.")
                End If
            Else
                TextBox_Param2.MaxLength = 10
                Help_Param2.Text = "Write Data hex (40 bits)"
            End If
        End If

        GenOutputData()

    End Sub
    ''' <summary>
    ''' Applies the page-1/2 rule for PaLFI Selective Program, where the page sits in Param2 and the
    ''' data in Param3; it must stay in step with the Selective_Program PaLFI branch in
    ''' GenOutputData.
    ''' </summary>
    Private Sub TextBox_Param2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox_Param2.TextChanged

        If ComboBox_Command.Text = Selective_Program And ComboBox_Device.Text = PaLFI_Transponder And Len(TextBox_Param2.Text) > 0 Then
            If Val(TextBox_Param2.Text) = 1 Or Val(TextBox_Param2.Text) = 2 Then
                TextBox_Param3.MaxLength = 2
                Help_Param3.Text = "Write Data hex (8 bits)"
                If Len(TextBox_Param3.Text) > 2 Then
                    MessageBox.Show("Page 1 and 2 are only programmable with 8 bits of data.")
                End If
            Else
                TextBox_Param3.MaxLength = 10
                Help_Param3.Text = "Write Data hex (40 bits)"
            End If
        End If

        GenOutputData()
    End Sub

    ''' <summary>
    ''' Param3 to Param5 have no width rules; any edit just regenerates the frame.
    ''' </summary>
    Private Sub TextBox_Param3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox_Param3.TextChanged

        GenOutputData()

    End Sub

    Private Sub TextBox_Param4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox_Param4.TextChanged

        GenOutputData()

    End Sub

    Private Sub TextBox_Param5_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox_Param5.TextChanged

        GenOutputData()

    End Sub

    ''' <summary>
    ''' All three radio handlers defer to Command_Mode, which reads every button rather than the
    ''' sender.
    ''' </summary>
    Private Sub RadioButton_Mode_Single_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton_Mode_Single.CheckedChanged

        Command_Mode()

    End Sub

    Private Sub RadioButton_Mode_NormalCont_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton_Mode_NormalCont.CheckedChanged

        Command_Mode()

    End Sub

    Private Sub RadioButton_Mode_ContLine_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton_Mode_ContLine.CheckedChanged

        Command_Mode()

    End Sub

    ''' <summary>
    ''' Rebuilds the whole frame from current state: the parameter text, CommandMode, Device_Code,
    ''' Device_Command, SelectedCommand and SelectedDevice. It clears the record and writes
    ''' CmdField1 as CommandMode + 128 ("80", "81" or "82") and then CmdField2. It builds CmdData as
    ''' hex text starting with the command byte, splits it into two-character Data slots and calls
    ''' BuildProtocolString. Every UI handler ends here, so it must cope with any combination,
    ''' including a command not offered for the device.
    ''' </summary>
    Private Sub GenOutputData()

        Dim i As Integer
        Dim Param1 As String
        Dim Param2 As String
        Dim Param3 As String
        Dim Param4 As String

        ' Empty boxes become "0". Val then gives 0 for decimal fields, and padded hex fields
        ' become all zeros.
        If Len(TextBox_Param1.Text) = 0 Then
            Param1 = "0"
        Else
            Param1 = TextBox_Param1.Text
        End If
        If Len(TextBox_Param2.Text) = 0 Then
            Param2 = "0"
        Else
            Param2 = TextBox_Param2.Text
        End If
        If Len(TextBox_Param3.Text) = 0 Then
            Param3 = "0"
        Else
            Param3 = TextBox_Param3.Text
        End If
        If Len(TextBox_Param4.Text) = 0 Then
            Param4 = "0"
        Else
            Param4 = TextBox_Param4.Text
        End If

        ' Generator Data
        ClearProtocolData()

        'Command Frame
        pProtocolDataBytes.CmdField1 = Hex(CommandMode + 128).PadLeft(2, "0")

        ' With Send_Raw_Data True, 64 is added: HDX+ code 3 becomes 67, written "43" instead of
        ' "03".
        If Send_Raw_Data = True Then
            pProtocolDataBytes.CmdField2 = Hex(Device_Code + 64).PadLeft(2, "0")
        Else
            pProtocolDataBytes.CmdField2 = Hex(Device_Code).PadLeft(2, "0")
        End If

        ' Hex gives no leading zero, so PadLeft supplies it: command 5 becomes "05".
        CmdData = Hex(Device_Command).PadLeft(2, "0")
        ' Commands with an empty Case, and text matching no Case such as "dont care", send the
        ' command byte alone. Decimal fields go through Val and Hex; hex fields are used as typed
        ' and only left-padded with zeros to their width.
        Select Case SelectedCommand
            Case Charge_Only_Read
            Case General_Read
                If SelectedDevice = MPT_Transponder Or SelectedDevice = HDXplus_Transponder Then
                    ' Val reads the decimal text and Hex() converts it: "12" becomes "C", padded
                    ' to "0C". Text that is no number counts from its leading digits, or as 0.
                    CmdData += Hex(Val(Param1)).PadLeft(2, "0")
                End If
                If SelectedDevice = PaLFI_Transponder Then
                    CmdData += Hex(Val(Param1)).PadLeft(2, "0")
                End If
            Case Selective_Read
                If SelectedDevice = HDXplus_Transponder Then
                    ' A UID of "ABC" pads to "000000000ABC" and block "5" to "05", adding 14
                    ' characters, seven bytes.
                    CmdData += Param1.PadLeft(12, "0") & Hex(Val(Param2)).PadLeft(2, "0")
                End If
                If SelectedDevice = PaLFI_Transponder Then
                    CmdData += Param1.PadLeft(2, "0") & Hex(Val(Param2)).PadLeft(2, "0")
                End If
            Case Read_Multi_Block
                If SelectedDevice = HDXplus_Transponder Then
                    CmdData += Hex(Val(Param1)).PadLeft(2, "0")
                End If
            Case Selective_Read_Multi_Block
                If SelectedDevice = HDXplus_Transponder Then
                    CmdData += Param1.PadLeft(12, "0") & Hex(Val(Param2)).PadLeft(2, "0")
                End If
            Case Read_UID
            Case Read_Config
            Case Program
                ' Keyword, password and ID are taken as typed hex; an empty ID becomes "0" and
                ' then twenty zeros.
                If SelectedDevice = RW_Transponder Then
                    CmdData += Param1.PadLeft(2, "0") & Param2.PadLeft(2, "0") & Param3.PadLeft(20, "0")
                End If
                If SelectedDevice = OTP_Transponder Then
                    CmdData += Param1.PadLeft(2, "0") & Param2.PadLeft(2, "0") & Param3.PadLeft(20, "0")
                End If
                ' Page "12" becomes "0C"; the data pads to 20 digits, 10 bytes.
                If SelectedDevice = MPT_Transponder Then
                    CmdData += Hex(Val(Param1)).PadLeft(2, "0") & Param2.PadLeft(20, "0")
                End If
                If SelectedDevice = HDXplus_Transponder Then
                    CmdData += Hex(Val(Param1)).PadLeft(2, "0") & Param2.PadLeft(8, "0")
                End If
                If SelectedDevice = PaLFI_Transponder Then
                    ' Val(Param1) is compared as a number, so "01" also counts as page 1. Pages
                    ' 1 and 2 take one data byte; all other pages take five.
                    If Val(Param1) = 1 Or Val(Param1) = 2 Then
                        CmdData += Hex(Val(Param1)).PadLeft(2, "0") & Param2.PadLeft(2, "0")
                    Else
                        CmdData += Hex(Val(Param1)).PadLeft(2, "0") & Param2.PadLeft(10, "0")
                    End If
                End If
            Case Selective_Program
                If SelectedDevice = HDXplus_Transponder Then
                    CmdData += Param1.PadLeft(12, "0") & Hex(Val(Param2)).PadLeft(2, "0") & Param3.PadLeft(8, "0")
                End If
                ' Same page rule as Program, but the page is in Param2 and the address in Param1;
                ' page "2" gives the address, "02" and one data byte.
                If SelectedDevice = PaLFI_Transponder Then
                    If Val(Param2) = 1 Or Val(Param2) = 2 Then
                        CmdData += Param1.PadLeft(2, "0") & Hex(Val(Param2)).PadLeft(2, "0") & Param3.PadLeft(2, "0")
                    Else
                        CmdData += Param1.PadLeft(2, "0") & Hex(Val(Param2)).PadLeft(2, "0") & Param3.PadLeft(10, "0")
                    End If
                End If
            Case Program_Multi_Blocks
                If SelectedDevice = HDXplus_Transponder Then
                    CmdData += Hex(Val(Param1)).PadLeft(2, "0") & Param2.PadLeft(8, "0") & Param3.PadLeft(8, "0")
                End If
            Case Selective_Program_Multi_Blocks
                If SelectedDevice = HDXplus_Transponder Then
                    ' UID, first block and two 32-bit blocks make 12 + 2 + 8 + 8 = 30 characters
                    ' after the command byte: 16 bytes in all, within the 18 data slots.
                    CmdData += Param1.PadLeft(12, "0") & Hex(Val(Param2)).PadLeft(2, "0") & Param3.PadLeft(8, "0") & Param4.PadLeft(8, "0")
                End If
            Case Program_and_calc_CRC
                If SelectedDevice = RW_Transponder Then
                    CmdData += Param1.PadLeft(2, "0") & Param2.PadLeft(2, "0") & Param3.PadLeft(16, "0")
                End If
                If SelectedDevice = OTP_Transponder Then
                    CmdData += Param1.PadLeft(2, "0") & Param2.PadLeft(2, "0") & Param3.PadLeft(16, "0")
                End If
                If SelectedDevice = MPT_Transponder Then
                    CmdData += Hex(Val(Param1)).PadLeft(2, "0") & Param2.PadLeft(16, "0")
                End If
            Case Write_Config
                If SelectedDevice = HDXplus_Transponder Then
                    CmdData += Param1.PadLeft(2, "0") & Param2.PadLeft(2, "0")
                End If
            Case Write_AID
                If SelectedDevice = HDXplus_Transponder Then
                    CmdData += Param1.PadLeft(16, "0")
                End If
            Case Write_TI_RW
                If SelectedDevice = HDXplus_Transponder Then
                    CmdData += Param1.PadLeft(20, "0")
                End If
            Case Write_C_Trim
                If SelectedDevice = HDXplus_Transponder Then
                    CmdData += Param1.PadLeft(2, "0")
                End If
            Case Successive_Approx_C_Trim
                If SelectedDevice = HDXplus_Transponder Then
                    CmdData += Param1.PadLeft(2, "0")
                End If
            Case Stay_Quiet
                If SelectedDevice = HDXplus_Transponder Then
                    CmdData += Param1.PadLeft(12, "0")
                End If
            Case Lock
                If SelectedDevice = MPT_Transponder Or SelectedDevice = HDXplus_Transponder Then
                    CmdData += Hex(Val(Param1)).PadLeft(2, "0")
                End If
                If SelectedDevice = PaLFI_Transponder Then
                    CmdData += Hex(Val(Param1)).PadLeft(2, "0")
                End If
            Case Selective_Lock
                If SelectedDevice = HDXplus_Transponder Then
                    CmdData += Param1.PadLeft(12, "0") & Hex(Val(Param2)).PadLeft(2, "0")
                End If
                If SelectedDevice = PaLFI_Transponder Then
                    CmdData += Param1.PadLeft(2, "0") & Hex(Val(Param2)).PadLeft(2, "0")
                End If
            Case Protect
                If SelectedDevice = PaLFI_Transponder Then
                    CmdData += Hex(Val(Param1)).PadLeft(2, "0")
                End If
            Case Selective_Protect
                If SelectedDevice = PaLFI_Transponder Then
                    CmdData += Param1.PadLeft(2, "0") & Hex(Val(Param2)).PadLeft(2, "0")
                End If

            Case Battery_Check
            Case Battery_Charge
            Case MSP_Access
                If SelectedDevice = PaLFI_Transponder Then
                    ' A time of "1000" gives Hex "3E8", padded to "03E8".
                    CmdData += Param1.PadLeft(12, "0") & Hex(Val(Param2)).PadLeft(4, "0")
                End If
        End Select
        ' Copies CmdData into Data two characters at a time. CInt rounds a half to even, so an odd
        ' length behaves unevenly: 5 characters give slots 0 to 2 with a one-character last slot,
        ' while 3 characters fill slot 0 only.
        For i = 0 To CInt(Len(CmdData) / 2 - 1)
            pProtocolDataBytes.Data(i) = Mid(CmdData, i * 2 + 1, 2)
        Next
        BuildProtocolString()

        ' raise custom event to send output data to other object
        RaiseEvent EasyCodeMode_Changed()

    End Sub

    ''' <summary>
    ''' Hides and resets all five parameter boxes and clears their help text. MaxLength is left as
    ''' it was, since each command branch sets the values it needs. Every Text assignment raises
    ''' that box's TextChanged handler and so a regeneration. The "0" text makes an unfilled hex
    ''' field pad to all zeros and a decimal field read as 0.
    ''' </summary>
    Private Sub DisableParamFields()

        Help_Param1.Text = ""
        Help_Param1.Visible = False
        TextBox_Param1.Text = "0"
        TextBox_Param1.Visible = False
        Help_Param2.Text = ""
        Help_Param2.Visible = False
        TextBox_Param2.Text = "0"
        TextBox_Param2.Visible = False
        Help_Param3.Text = ""
        Help_Param3.Visible = False
        TextBox_Param3.Text = "0"
        TextBox_Param3.Visible = False
        Help_Param4.Text = ""
        Help_Param4.Visible = False
        TextBox_Param4.Text = "0"
        TextBox_Param4.Visible = False
        Help_Param5.Text = ""
        Help_Param5.Visible = False
        TextBox_Param5.Text = "0"
        TextBox_Param5.Visible = False

    End Sub

End Class
