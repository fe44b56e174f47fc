''' <summary>
''' UserControl that turns a reader setup parameter and its value bytes into one Setup Mode frame
''' held as hex text: start "01", length byte, "83", parameter code, value bytes, BCC. An empty
''' value asks the reader for the parameter; SetupMode_Changed is raised whenever the frame is
''' rebuilt, which covers every change and construction itself.
''' </summary>
Public Class clsSetup_Mode

    Public Event SetupMode_Changed()

    Public Structure structProtocolData
        Public Start As String
        Public CmdLength As String
        Public CmdField1 As String
        Public CmdField2 As String
        Public Data As String
        Public BCC As String
    End Structure

    Private pProtocolDataBytes As structProtocolData
    Private pProtocolString As String

    ''' <summary>
    ''' The parameters that Reader_Status.vb queries with an FF value byte; their query carries it
    ''' too, so that the frame equals the module's own.
    ''' </summary>
    Private ReadOnly QueryWithFF() As String = {"20", "21", "23", "24", "25", "40", "45", "46", "49", "4A", "4B", "4C", "4D"}

    Public ReadOnly Property ProtocolBytes() As structProtocolData
        Get
            Return pProtocolDataBytes
        End Get
    End Property
    Public ReadOnly Property ProtocolString() As String
        Get
            Return pProtocolString
        End Get
    End Property
    ''' <summary>
    ''' The reader's answer without start byte, length byte and BCC.
    ''' </summary>
    Public WriteOnly Property ReturnValues() As String
        Set(ByVal value As String)
            TextBox_ReturnValues.Text = value
        End Set
    End Property

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The first two characters of each entry are the parameter code sent in the frame.
        ComboBox_Parameter.Items.AddRange(New Object() {"00 Firmware Version", "01 Protocol Version", "02 Hardware Type", _
            "03 Serial Number", "04 PWM Timing", "06 PWM RW Timing", "08 PPM Timing", "0A BLC (HDX+) Timing", _
            "0C BLC (Auto) Timing", "11 Duration Power Burst 1", "13 Duration Power Burst 2", "20 Downlink CRC HDX+", _
            "21 Uplink CRC HDX+", "23 Check RW Data CRC", "24 Check MPT Data BCC", "25 BLC (Auto) SOF Pattern", _
            "40 Serial Port Speed", "41 Low Bit Frequency", "45 OKT Signal Timing", "46 STAT Signal Mode", _
            "47 Status SIG_IN0", "48 Status SIG_IN1", "49 Status SIG_OUT0", "4A Status SIG_OUT1", _
            "4B BSP send Low Bit Frequency", "4C Demodulation Threshold", "4D External RFM", "F0 Build Date & Time"})
        ' Fires SelectedIndexChanged, which builds the first frame.
        ComboBox_Parameter.SelectedIndex = 0
    End Sub

    Private Sub BuildProtocolString()
        pProtocolDataBytes.Start = "01"
        pProtocolDataBytes.CmdLength = "00"
        pProtocolDataBytes.CmdField1 = "83"
        pProtocolDataBytes.CmdField2 = Mid(ComboBox_Parameter.Text, 1, 2)
        ' A leftover single digit is preceded with a "0", as in the LMP data field.
        pProtocolDataBytes.Data = TextBox_Value.Text.PadLeft(Len(TextBox_Value.Text) + Len(TextBox_Value.Text) Mod 2, "0"c)
        If Len(pProtocolDataBytes.Data) = 0 And Array.IndexOf(QueryWithFF, pProtocolDataBytes.CmdField2) >= 0 Then
            pProtocolDataBytes.Data = "FF"
        End If

        pProtocolString = pProtocolDataBytes.Start & pProtocolDataBytes.CmdLength & pProtocolDataBytes.CmdField1 _
            & pProtocolDataBytes.CmdField2 & pProtocolDataBytes.Data
        ' Same length and BCC rules as the other composers: the length counts the bytes after the
        ' length byte, and the BCC is the XOR from the length byte on.
        pProtocolDataBytes.CmdLength = Hex((Len(pProtocolString) - 4) \ 2).PadLeft(2, "0")
        pProtocolString = Mid(pProtocolString, 1, 2) & pProtocolDataBytes.CmdLength & Mid(pProtocolString, 5)
        Dim bcc As Integer = 0
        For i As Integer = 1 To Len(pProtocolString)
            bcc = bcc Xor HexToByte(Mid(pProtocolString, i * 2 + 1, 2))
        Next
        pProtocolDataBytes.BCC = Mid(DecToHex(bcc), 3, 2)
        pProtocolString = pProtocolString & pProtocolDataBytes.BCC

        RaiseEvent SetupMode_Changed()
    End Sub

    Private Sub ComboBox_Parameter_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_Parameter.SelectedIndexChanged
        BuildProtocolString()
    End Sub

    Private Sub TextBox_Value_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox_Value.TextChanged
        Dim pos As Integer = TextBox_Value.SelectionStart
        TextBox_Value.Text = TextBox_Value.Text.ToUpper
        TextBox_Value.SelectionStart = pos

        If IsHexStr(TextBox_Value.Text) Then
            TextBox_Value.BackColor = SystemColors.Window
            BuildProtocolString()
        Else
            TextBox_Value.BackColor = Color.Tomato
        End If
    End Sub

End Class
