' Builds a hexadecimal command frame for a microreader from the settings on this control and
' exposes it as ProtocolString. The constructor, the UpdateProtocol setter and every checkbox,
' combo and timing textbox handler run GenerateProtocolData. That method clears the shared
' pProtocolDataBytes record, fills it through Build_Command_Field_1 and Build_Command_Field_2,
' then has BuildProtocolString join the parts, patch in the length byte, append the XOR check byte
' and raise LegacyMicroreader_Changed. The order matters: the string step reads parts the builders
' have just written, and clearing first keeps parts from an earlier setting out of the new frame.
' Parts left empty are omitted, while bad input is written into the frame as the text markers "??"
' or "<>".
Option Explicit On


Public Class clsLegacy_Microreader_LMP

    ''' <summary>
    ''' Each part is held as hex text, normally two digits per byte. BuildProtocolString joins them
    ''' in the declared order, with Data entries 0 to 17 after DataLenght and BCC last; a part left
    ''' as an empty string adds nothing to the frame.
    ''' </summary>
    Public Structure structProtocolData
        'definition of hex string order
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
        Public Data() As String
        Public BCC As String
    End Structure

    ''' <summary>
    ''' Shared working record: ClearProtocolData resets it, the field builders fill it, and
    ''' BuildProtocolString reads it and writes CmdLength and BCC back into it.
    ''' </summary>
    Dim pProtocolDataBytes As structProtocolData
    ''' <summary>
    ''' Passes through partial states while BuildProtocolString runs; it holds the complete frame by
    ''' the time LegacyMicroreader_Changed is raised.
    ''' </summary>
    Dim pProtocolString As String

    '-----------------------------------------------------
    Public ReadOnly Property ProtocolBytes() As structProtocolData
        Get
            ' Being a structure, the record is returned as a copy, but the copy's Data field
            ' refers to the same array as this record.
            Return Me.pProtocolDataBytes
        End Get
    End Property
    Public ReadOnly Property ProtocolString() As String
        Get
            Return Me.pProtocolString
        End Get
    End Property
    ''' <summary> Update protocol string on external signal </summary>
    Public WriteOnly Property UpdateProtocol() As Boolean
        Set(ByVal value As Boolean)
            ' The assigned value is ignored; setting True or False alike raises the private event,
            ' whose handler in this class rebuilds the whole frame.
            RaiseEvent LegacyMicroreaderUpdate()
        End Set
    End Property
    ''' <summary> Event on protocol change </summary>
    Public Event LegacyMicroreader_Changed()
    ''' <summary>
    ''' Raised only by the UpdateProtocol setter.
    ''' </summary>
    Private Event LegacyMicroreaderUpdate()

    Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' init form
        Me.ComboBox_TX_CommandMode_CMD1_Mode_Cmd.SelectedIndex = 0
        ' This and the SelectedIndex assignment above fire their change handlers, so a frame is
        ' built during construction. LegacyMicroreader_Changed fires before any host can
        ' subscribe. A host should read ProtocolString or set UpdateProtocol after attaching its
        ' handler; the frame is built once more below, without field 2.
        Me.CheckBox_TX_CommandMode_CMD1_Power_Burst_1.Checked = True

        ' The field 2 page is held in TempCmd2Tab while it is out of the tab control, so it starts
        ' hidden and the expansion checkbox handler can insert the same page again at index 1.
        Me.TempCmd2Tab = Me.TabControl_TX_CommandMode_Command_Fields.TabPages(1)
        Me.TabControl_TX_CommandMode_Command_Fields.TabPages.RemoveAt(1)
        ' Build_Command_Field_2 tests this Enabled flag, not whether the page is in the tab
        ' control, to decide whether field 2 goes into the frame.
        Me.TabPage_TX_CommandMode_Command_Field_2.Enabled = False
        GenerateProtocolData()
    End Sub


    Private Sub BuildProtocolString()
        ' CmdLength is still the "00" placeholder at this point; the real count is patched in
        ' after the data bytes are appended.
        pProtocolString = Me.pProtocolDataBytes.Start & _
                            Me.pProtocolDataBytes.CmdLength & _
                            Me.pProtocolDataBytes.CmdField1 & _
                            Me.pProtocolDataBytes.CmdField2 & _
                            Me.pProtocolDataBytes.CmdField3 & _
                            Me.pProtocolDataBytes.PowerBurst1 & _
                            Me.pProtocolDataBytes.PowerPause & _
                            Me.pProtocolDataBytes.PowerBurst2 & _
                            Me.pProtocolDataBytes.toffLowLSB & _
                            Me.pProtocolDataBytes.toffLowMSB & _
                            Me.pProtocolDataBytes.tonLowLSB & _
                            Me.pProtocolDataBytes.tonLowMSB & _
                            Me.pProtocolDataBytes.toffHighLSB & _
                            Me.pProtocolDataBytes.toffHighMSB & _
                            Me.pProtocolDataBytes.tonHighLSB & _
                            Me.pProtocolDataBytes.tonHighMSB & _
                            Me.pProtocolDataBytes.DataLenght

        ' Top: Add data ---------------------------------------------------------
        Dim i As Integer
        i = 0
        ' All 18 slots are appended; empty slots add nothing, so only the bytes filled by
        ' Build_Command_Field_1 appear, lowest pair first.
        For i = 0 To 17
            pProtocolString = Me.pProtocolString + Me.pProtocolDataBytes.Data(i)
        Next

        ' Counts the bytes after Start and the length byte itself, before BCC is added. Example:
        ' "01" "00" "48" "32" "01" "0A" is 12 characters, so (12 - 4) \ 2 = 4, written as "04".
        Me.pProtocolDataBytes.CmdLength = Hex((Len(ProtocolString) - 4) \ 2).PadLeft(2, "0")
        ' Rebuilds the text around characters 3 and 4, which relies on Start and CmdLength each
        ' being exactly two characters long.
        pProtocolString = Mid(pProtocolString, 1, 2) & Me.pProtocolDataBytes.CmdLength & Mid(pProtocolString, 5, Len(pProtocolString) - 4)
        'Create BCC ---------------------------------------
        Dim BCC As Integer
        BCC = 0
        ' When i is 1, Mid starts at character 3, so the XOR begins with the length byte and takes
        ' each following pair; the Start byte is not included.
        For i = 1 To Len(Me.ProtocolString)
            BCC = BCC Xor Utility.HexToByte(Mid(Me.ProtocolString, (i * 2) + 1, 2))
        Next
        ' Characters 3 and 4 of Utility.DecToHex's result are taken as the check byte.
        Me.pProtocolDataBytes.BCC = Mid(Utility.DecToHex(BCC), 3, 2)
        Me.pProtocolString = Me.pProtocolString & pProtocolDataBytes.BCC


        ' Raised only after BCC is appended, so a handler reading ProtocolString sees the complete
        ' frame.
        RaiseEvent LegacyMicroreader_Changed()
    End Sub
    Private Sub LegacyMicroreader_LegacyMicroreaderUpdate() Handles Me.LegacyMicroreaderUpdate
        'update protocol all
        GenerateProtocolData()
    End Sub

    '***********************************************************************************************

    Private Sub ComboBox_TX_CommandMode_CMD1_Mode_Cmd_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_TX_CommandMode_CMD1_Mode_Cmd.SelectedIndexChanged
        GenerateProtocolData()
    End Sub
    '******************************************************************************************************************
    Private Sub GenerateProtocolData()
        ' The order is required: ClearProtocolData empties every part and allocates Data, the two
        ' builders fill the parts, and BuildProtocolString reads them.
        ClearProtocolData()
        Build_Command_Field_1()
        Build_Command_Field_2()
        BuildProtocolString()
    End Sub
    '******************************************************************************************************************
    Private Sub ClearProtocolData()
        ' On the first call Data is Nothing and this allocates slots 0 to 18; later calls keep the
        ' array, and the loop below empties slots 0 to 17.
        ReDim Preserve pProtocolDataBytes.Data(18)
        ' Start is fixed; CmdLength must stay a two-character placeholder because
        ' BuildProtocolString overwrites characters 3 and 4.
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
    '******************************************************************************************************************
    Private Sub Build_Command_Field_1()
        ' CmdField1 is a bit sum: the mode gives 0 to 3, FBCC adds 4, Power Burst 1 adds 8, Power
        ' Pause 16, Power Burst 2 32, Data 64 and expansion 128. Example: Cont. Line Mode with
        ' FBCC and Power Burst 1 gives 2 + 4 + 8 = 14, written as "0E".
        Dim cmdreader As Integer
        cmdreader = 0
        Dim DataLength As Integer
        Dim i As Integer
        Dim ii As Integer
        ' A selection that matches none of the four texts leaves the mode bits at 0, the same as
        ' Single.
        Select Case Me.ComboBox_TX_CommandMode_CMD1_Mode_Cmd.SelectedItem
            Case "Single"
                cmdreader = 0
            Case "Cont. Normal Mode"
                cmdreader = 1
            Case "Cont. Line Mode"
                cmdreader = 2
            Case "Send SW version"
                cmdreader = 3
        End Select

        'FBCC calc
        If Me.CheckBox_TX_CommandMode_CMD1_FBCC.Checked Then
            cmdreader = cmdreader + 4
        End If

        'Power Burst 1
        If Me.CheckBox_TX_CommandMode_CMD1_Power_Burst_1.Checked Then
            cmdreader = cmdreader + 8
            ' The timing textbox is enabled only while its checkbox is checked, and its value is
            ' read only then.
            Textbox_TX_CommandMode_Power_Burst_1_Timing.Enabled = True

            If IsNumeric(Me.Textbox_TX_CommandMode_Power_Burst_1_Timing.Text) AndAlso Me.Textbox_TX_CommandMode_Power_Burst_1_Timing.Text >= 0 Then
                ' Values up to 255 become one byte, e.g. 50 gives "32", a fraction dropped. Values
                ' of 256 and above are clamped to "FF", and negative or non-numeric text gives "??".
                If Me.Textbox_TX_CommandMode_Power_Burst_1_Timing.Text < 256 Then
                    pProtocolDataBytes.PowerBurst1 = Convert.ToString(Convert.ToByte(Fix(Me.Textbox_TX_CommandMode_Power_Burst_1_Timing.Text)), 16).PadLeft(2, "0").ToUpper
                Else 'over limit
                    pProtocolDataBytes.PowerBurst1 = "FF"
                End If
            Else
                pProtocolDataBytes.PowerBurst1 = "??"
            End If
        Else
            Textbox_TX_CommandMode_Power_Burst_1_Timing.Enabled = False
            ' An unchecked option leaves its part empty, so it is dropped from the frame and the
            ' parts after it move two characters left.
            pProtocolDataBytes.PowerBurst1 = "" 'not available
        End If

        'Power Pause Duration
        If Me.CheckBox_TX_CommandMode_CMD1_Power_Pause_Duration.Checked Then
            cmdreader = cmdreader + 16
            Textbox_TX_CommandMode_Power_Power_Pause_Duration_Timing.Enabled = True
            ' Same one-byte encoding and markers as Power Burst 1.
            If IsNumeric(Me.Textbox_TX_CommandMode_Power_Power_Pause_Duration_Timing.Text) AndAlso Me.Textbox_TX_CommandMode_Power_Power_Pause_Duration_Timing.Text >= 0 Then
                If Me.Textbox_TX_CommandMode_Power_Power_Pause_Duration_Timing.Text < 256 Then
                    pProtocolDataBytes.PowerPause = Convert.ToString(Convert.ToByte(Fix(Me.Textbox_TX_CommandMode_Power_Power_Pause_Duration_Timing.Text)), 16).PadLeft(2, "0").ToUpper
                Else 'over limit
                    pProtocolDataBytes.PowerPause = "FF"
                End If
            Else
                pProtocolDataBytes.PowerPause = "??"
            End If
        Else
            Textbox_TX_CommandMode_Power_Power_Pause_Duration_Timing.Enabled = False
            pProtocolDataBytes.PowerPause = "" 'not available
        End If


        'Power Burst 2
        If Me.CheckBox_TX_CommandMode_CMD1_Power_Burst_2.Checked Then
            cmdreader = cmdreader + 32
            Textbox_TX_CommandMode_Power_Power_Burst_2_Timing.Enabled = True
            If IsNumeric(Me.Textbox_TX_CommandMode_Power_Power_Burst_2_Timing.Text) AndAlso Me.Textbox_TX_CommandMode_Power_Power_Burst_2_Timing.Text >= 0 Then
                If Me.Textbox_TX_CommandMode_Power_Power_Burst_2_Timing.Text < 256 Then
                    pProtocolDataBytes.PowerBurst2 = Convert.ToString(Convert.ToByte(Fix(Me.Textbox_TX_CommandMode_Power_Power_Burst_2_Timing.Text)), 16).PadLeft(2, "0").ToUpper
                Else 'over limit
                    pProtocolDataBytes.PowerBurst2 = "FF"
                End If
            Else
                pProtocolDataBytes.PowerBurst2 = "??"
            End If

        Else
            Textbox_TX_CommandMode_Power_Power_Burst_2_Timing.Enabled = False
            pProtocolDataBytes.PowerBurst2 = "" 'not available
        End If

        ' DATA -----------------------------------------------------------------------
        If Me.CheckBox_TX_CommandMode_CMD1_Data.Checked Then
            Me.TextBox_Data_Data.Enabled = True
            Me.TextBox_Data_DataLength.Enabled = True
            cmdreader = cmdreader + 64
            pProtocolDataBytes.DataLenght = "00"


            ' An odd digit count rounds up because the leading digit is zero-padded later, e.g.
            ' "ABC" gives (3 + 1) \ 2 = 2 bytes.
            DataLength = ((Len(Me.TextBox_Data_Data.Text)) + 1) \ 2
            Me.TextBox_Data_DataLength.Text = DataLength

            ' Empty data text gives "00" and no data bytes.
            pProtocolDataBytes.DataLenght = Hex(DataLength).PadLeft(2, "0")

            ' start with shortest data, the LSB
            If Len(Me.TextBox_Data_Data.Text) = 1 Then
                ' only one digit, so its not preceded with a "0"
                pProtocolDataBytes.Data(0) = Mid(Me.TextBox_Data_Data.Text, 1, 1).PadLeft(2, "0")
            Else
                ii = 0
                'When more than one character, put them in pairs from right to left.
                For i = Len(Me.TextBox_Data_Data.Text) - 1 To 1 Step -2
                    pProtocolDataBytes.Data(ii) = Mid(Me.TextBox_Data_Data.Text, i, 2)
                    ii = ii + 1
                    If i = 2 Then
                        ' last character, a "0" needs to be at the left of it, ex: 0A
                        pProtocolDataBytes.Data(ii) = Mid(Me.TextBox_Data_Data.Text, 1, 1).PadLeft(2, "0")
                        Exit For
                    End If
                Next
            End If
        Else
            ' With Data unchecked, DataLenght and all Data slots keep their empty values from
            ' ClearProtocolData, so neither appears in the frame.
            Me.TextBox_Data_Data.Enabled = False
            Me.TextBox_Data_DataLength.Enabled = False
        End If
        'End: DATA ***************************************************************

        'Cmd expansion
        If Me.CheckBox_TX_CommandMode_CMD1_Cmd1_Expansion.Checked Then
            ' This bit moves together with field 2: the expansion checkbox handler enables the
            ' field 2 page, and Build_Command_Field_2 emits CmdField2 only while that page is
            ' enabled.
            cmdreader = cmdreader + 128
        End If

        'command all together
        pProtocolDataBytes.CmdField1 = Hex(cmdreader).PadLeft(2, "0")
    End Sub

    '*****************************************************************************************************************************
    Private Sub Build_Command_Field_2()
        Dim cmdreader As Byte

        cmdreader = 0
        ' Bits of CmdField2: Special Write Timing 1, Wireless Sync 2, DBCC Calculation 4; with all
        ' three checked the field is "07".
        If TabPage_TX_CommandMode_Command_Field_2.Enabled Then
            ' Spezial Write Timings
            If Me.CheckBox_TX_CommandMode_CMD2_Special_Write_Timing.Checked Then
                cmdreader = cmdreader + 1
                ' The four timing pairs are filled only here, so without bit 1 they stay empty and
                ' are left out of the frame.
                Special_Write_Timing_Data()
            End If
            ' Wireless Sync
            If Me.CheckBox_TX_CommandMode_CMD2_Wireless_Sync.Checked Then
                cmdreader = cmdreader + 2
            End If
            ' DBCC Calculation
            If Me.CheckBox_TX_CommandMode_CMD2_DBCC_Calculation.Checked Then
                cmdreader = cmdreader + 4
            End If
            'command all together
            pProtocolDataBytes.CmdField2 = Hex(cmdreader).PadLeft(2, "0")
        Else
            ' An empty CmdField2 removes the byte altogether rather than sending "00".
            pProtocolDataBytes.CmdField2 = ""
        End If

    End Sub

    '****************************************************************************************************************
    Private Sub Special_Write_Timing_Data()
        ' All four timings use the range check and LSB-then-MSB split described under toffLow. At
        ' the upper bound, 2044 becomes "07FC", giving LSB "FC" and MSB "07"; at the lower bound,
        ' 28 becomes "001C".
        Dim toffHighvar As String
        Dim toffLowvar As String

        '*********** toffLow *********************************************************

        If IsNumeric(Me.Textbox_TX_CommandMode_Power_toffLow_Timing.Text) Then
            ' Only 28 to 2044 is encoded. The value becomes four hex digits split into two bytes,
            ' and the LSB is placed before the MSB in the frame. Example: 300 gives "012C", so LSB
            ' "2C" and MSB "01", a fraction dropped. Out-of-range values give "<>" and non-numeric
            ' values give "??".
            If Me.Textbox_TX_CommandMode_Power_toffLow_Timing.Text >= 28 And Me.Textbox_TX_CommandMode_Power_toffLow_Timing.Text <= 2044 Then
                toffLowvar = Convert.ToString(Convert.ToUInt16(Fix(Me.Textbox_TX_CommandMode_Power_toffLow_Timing.Text)), 16).PadLeft(4, "0").ToUpper
                pProtocolDataBytes.toffLowLSB = Mid(toffLowvar, 3, 2)
                pProtocolDataBytes.toffLowMSB = Mid(toffLowvar, 1, 2)
            Else
                pProtocolDataBytes.toffLowLSB = "<>"
                pProtocolDataBytes.toffLowMSB = "<>"
            End If
        Else
            pProtocolDataBytes.toffLowLSB = "??"
            pProtocolDataBytes.toffLowMSB = "??"
        End If

        '*********** tonLow *********************************************************
        If IsNumeric(Me.Textbox_TX_CommandMode_Power_tonLow_Timing.Text) Then
            If Me.Textbox_TX_CommandMode_Power_tonLow_Timing.Text >= 28 And Me.Textbox_TX_CommandMode_Power_tonLow_Timing.Text <= 2044 Then
                Dim tonLowvar As String
                tonLowvar = Convert.ToString(Convert.ToUInt16(Fix(Me.Textbox_TX_CommandMode_Power_tonLow_Timing.Text)), 16).PadLeft(4, "0").ToUpper
                pProtocolDataBytes.tonLowLSB = Mid(tonLowvar, 3, 2)
                pProtocolDataBytes.tonLowMSB = Mid(tonLowvar, 1, 2)
            Else
                pProtocolDataBytes.tonLowLSB = "<>"
                pProtocolDataBytes.tonLowMSB = "<>"
            End If
        Else
            pProtocolDataBytes.tonLowLSB = "??"
            pProtocolDataBytes.tonLowMSB = "??"
        End If

        '*********** toffHigh *********************************************************

        If IsNumeric(Me.Textbox_TX_CommandMode_Power_toffHigh_Timing.Text) Then
            If Me.Textbox_TX_CommandMode_Power_toffHigh_Timing.Text >= 28 And Me.Textbox_TX_CommandMode_Power_toffHigh_Timing.Text <= 2044 Then
                toffHighvar = Convert.ToString(Convert.ToUInt16(Fix(Me.Textbox_TX_CommandMode_Power_toffHigh_Timing.Text)), 16).PadLeft(4, "0").ToUpper
                pProtocolDataBytes.toffHighLSB = Mid(toffHighvar, 3, 2)
                pProtocolDataBytes.toffHighMSB = Mid(toffHighvar, 1, 2)
            Else
                pProtocolDataBytes.toffHighLSB = "<>"
                pProtocolDataBytes.toffHighMSB = "<>"
            End If
        Else
            pProtocolDataBytes.toffHighLSB = "??"
            pProtocolDataBytes.toffHighMSB = "??"
        End If

        '*********** tonHigh *********************************************************
        If IsNumeric(Me.Textbox_TX_CommandMode_Power_tonHigh_Timing.Text) Then
            If Me.Textbox_TX_CommandMode_Power_tonHigh_Timing.Text >= 28 And Me.Textbox_TX_CommandMode_Power_tonHigh_Timing.Text <= 2044 Then
                Dim tonHighvar As String
                tonHighvar = Convert.ToString(Convert.ToUInt16(Fix(Me.Textbox_TX_CommandMode_Power_tonHigh_Timing.Text)), 16).PadLeft(4, "0").ToUpper
                pProtocolDataBytes.tonHighLSB = Mid(tonHighvar, 3, 2)
                pProtocolDataBytes.tonHighMSB = Mid(tonHighvar, 1, 2)
            Else
                pProtocolDataBytes.tonHighLSB = "<>"
                pProtocolDataBytes.tonHighMSB = "<>"
            End If

        Else
            pProtocolDataBytes.tonHighLSB = "??"
            pProtocolDataBytes.tonHighMSB = "??"
        End If

    End Sub
    '******************************************************************************************************************
    Private Sub CheckBox_TX_CommandMode_CMD1_FBCC_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_TX_CommandMode_CMD1_FBCC.CheckedChanged
        GenerateProtocolData()
    End Sub
    '******************************************************************************************************************
    Private Sub CheckBox_TX_CommandMode_CMD1_Power_Burst_1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_TX_CommandMode_CMD1_Power_Burst_1.CheckedChanged
        GenerateProtocolData()
    End Sub

    '******************************************************************************************************************
    Private Sub CheckBox_TX_CommandMode_CMD1_Power_Pause_Duration_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_TX_CommandMode_CMD1_Power_Pause_Duration.CheckedChanged
        GenerateProtocolData()
    End Sub
    '******************************************************************************************************************
    Private Sub CheckBox_TX_CommandMode_CMD1_Power_Burst_2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_TX_CommandMode_CMD1_Power_Burst_2.CheckedChanged
        GenerateProtocolData()
    End Sub
    '******************************************************************************************************************
    Private Sub CheckBox_TX_CommandMode_CMD1_Data_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_TX_CommandMode_CMD1_Data.CheckedChanged
        GenerateProtocolData()
    End Sub

    ''' <summary>
    ''' Holds the field 2 tab page while it is out of the tab control, so the same page object can
    ''' be inserted again.
    ''' </summary>
    Dim TempCmd2Tab As System.Windows.Forms.TabPage

    '******************************************************************************************************************
    Private Sub CheckBox_TX_CommandMode_CMD1_Cmd1_Expansion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_TX_CommandMode_CMD1_Cmd1_Expansion.CheckedChanged
        ' Checking inserts the stored page at index 1; unchecking stores whatever page is at index
        ' 1 and removes it. The page's Enabled flag, not its presence, is what
        ' Build_Command_Field_2 reads.
        If Me.CheckBox_TX_CommandMode_CMD1_Cmd1_Expansion.Checked Then
            Me.TabControl_TX_CommandMode_Command_Fields.TabPages.Insert(1, Me.TempCmd2Tab)
            TabPage_TX_CommandMode_Command_Field_2.Enabled = True
        Else
            Me.TempCmd2Tab = Me.TabControl_TX_CommandMode_Command_Fields.TabPages(1)
            Me.TabControl_TX_CommandMode_Command_Fields.TabPages.RemoveAt(1)
            TabPage_TX_CommandMode_Command_Field_2.Enabled = False
        End If
        ' Runs after the Enabled change, so bit 128 and CmdField2 enter or leave the frame in the
        ' same rebuild.
        GenerateProtocolData()
    End Sub
    '******************************************************************************************************************
    Private Sub Textbox_TX_CommandMode_Power_Burst_1_Timing_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Textbox_TX_CommandMode_Power_Burst_1_Timing.TextChanged
        GenerateProtocolData()
    End Sub

    '******************************************************************************************************************
    Private Sub Textbox_TX_CommandMode_Power_Power_Pause_Duration_Timing_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Textbox_TX_CommandMode_Power_Power_Pause_Duration_Timing.TextChanged
        GenerateProtocolData()
    End Sub

    '******************************************************************************************************************
    Private Sub Textbox_TX_CommandMode_Power_Power_Burst_2_Timing_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Textbox_TX_CommandMode_Power_Power_Burst_2_Timing.TextChanged
        GenerateProtocolData()
    End Sub

    '***************************************************************************
    '***************************************************************************
    Private Sub CheckBox_TX_CommandMode_CMD2_Special_Write_Timing_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_TX_CommandMode_CMD2_Special_Write_Timing.CheckedChanged
        GenerateProtocolData()
    End Sub
    '***************************************************************************
    Private Sub CheckBox_TX_CommandMode_CMD2_Wireless_Sync_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_TX_CommandMode_CMD2_Wireless_Sync.CheckedChanged
        GenerateProtocolData()
    End Sub
    '***************************************************************************
    Private Sub CheckBox_TX_CommandMode_CMD2_DBCC_Calculation_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_TX_CommandMode_CMD2_DBCC_Calculation.CheckedChanged
        GenerateProtocolData()
    End Sub
    '***************************************************************************
    Private Sub Textbox_TX_CommandMode_Power_toffLow_Timing_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Textbox_TX_CommandMode_Power_toffLow_Timing.TextChanged
        GenerateProtocolData()
    End Sub
    '***************************************************************************
    Private Sub Textbox_TX_CommandMode_Power_tonLow_Timing_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Textbox_TX_CommandMode_Power_tonLow_Timing.TextChanged
        GenerateProtocolData()
    End Sub
    '***************************************************************************
    Private Sub Textbox_TX_CommandMode_Power_toffHigh_Timing_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Textbox_TX_CommandMode_Power_toffHigh_Timing.TextChanged
        GenerateProtocolData()
    End Sub
    '***************************************************************************
    Private Sub Textbox_TX_CommandMode_Power_tonHigh_Timing_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Textbox_TX_CommandMode_Power_tonHigh_Timing.TextChanged
        GenerateProtocolData()
    End Sub

    Private Sub TextBox_Data_Data_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Data_Data.TextChanged
        Dim pos As Integer
        'save the location
        pos = Me.TextBox_Data_Data.SelectionStart
        'make uppercase and restore location
        Me.TextBox_Data_Data.Text = Me.TextBox_Data_Data.Text.ToUpper
        Me.TextBox_Data_Data.SelectionStart = pos
        'check for hex
        If Utility.IsHexStr(Me.TextBox_Data_Data.Text) Then
            Me.TextBox_Data_Data.BackColor = System.Drawing.SystemColors.Control
            GenerateProtocolData()
        Else
            Me.TextBox_Data_Data.BackColor = Color.Tomato
        End If

    End Sub
End Class
