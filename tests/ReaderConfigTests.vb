Imports System.Xml

''' <summary>
''' The Reader Configuration tab, the low bit frequency and the C-trim, with the stand-in reader.
''' </summary>
Public Class ReaderConfigTests

    Private Shared Function Listing() As String
        Dim Form = MainForm()
        ' Click first brings the tab that holds the button to the front, so the button acts as it
        ' would for a user.
        Click(Form.Button_Get_Reader_Status)
        Return Form.TB_Reader_Config.Text
    End Function

    ''' <summary>
    ''' Saves the reader's configuration to a new file and returns its path.
    ''' </summary>
    Private Shared Function SavedFile() As String
        Dim Form = MainForm()
        ' A new GUID as the name gives each call its own file in the current directory.
        Dim Path = IO.Path.GetFullPath(Guid.NewGuid.ToString & ".xlm")
        ' The timer in ChooseFile types the path into the save dialog that the click opens and
        ' presses Save, so the dialog never waits for a user.
        ChooseFile(Form.SaveFileDialog1, Path, Sub() Click(Form.Button_Write_Reader_Status_to_XML))
        Return Path
    End Function

    Private Shared Function Displayed(ByVal Path As String) As String
        Dim Form = MainForm()
        ChooseFile(Form.OpenFileDialog1, Path, Sub() Click(Form.Button_Read_Reader_Status_from_XML))
        Return Form.TB_Reader_Config.Text
    End Function

    <Fact>
    Sub ListsEverySetting()
        ' Splitting on CrLf keeps empty entries, so the 42 includes blank lines such as those at
        ' the end.
        Dim Lines = Listing().Split({vbCrLf}, StringSplitOptions.None)
        Assert.Equal(42, Lines.Length)
        Assert.Equal("Firmware Version:        " & vbTab & "V1.10", Lines(0))
        Assert.Equal("FW Build Date & Time:    " & vbTab & "Dec 01 2026 - 10:00:00", Lines(3))
        Assert.Equal("Serial Number:           " & vbTab & "0000 - 1234 - 5678 - 9ABC", Lines(5))
        Assert.Equal("Serial Port Speed:       " & vbTab & "9600 baud", Lines(7))
        ' These four times are the values held in the file element asserted in the next test.
        Assert.Equal("PWM (Automotive) Timing: " & vbTab & "toffL: 1400µs; tonL: 1360µs; toffH: 149µs; tonH: 341µs", Lines(13))
        Assert.Equal("Duration Power Burst 1:  " & vbTab & "50ms ", Lines(19))
        Assert.Equal("External Power RFM:      " & vbTab & "RFM not used", Lines(40))
        Assert.DoesNotContain(Lines, Function(Line) Line.Contains("Error"))
    End Sub

    <Fact>
    Sub SavedFileDisplaysTheSameSettings()
        Dim Shown = Listing()
        Dim Path = SavedFile()
        ' The element holds four 16-bit hex values in listing order: 0578 = 1400, 0550 = 1360,
        ' 0095 = 149 and 0155 = 341.
        Assert.Equal("0578055000950155", XmlToText(Path, "/MRD2_Status/PWM_Timing"))
        ' Reading the saved file back gives the same text as the listing taken from the reader.
        Assert.Equal(Shown, Displayed(Path))
    End Sub

    Private Shared Function XmlToText(ByVal Path As String, ByVal Element As String) As String
        Dim Document As New XmlDocument
        Document.Load(Path)
        Return Document.SelectSingleNode(Element).InnerText
    End Function

    <Fact>
    Sub FileValueOfWrongLengthOrMissing()
        Dim Path = SavedFile()
        Dim Document As New XmlDocument
        Document.Load(Path)
        ' Three hex digits is an odd length that no whole number of bytes fits.
        Document.SelectSingleNode("/MRD2_Status/Firmware_Version").InnerText = "10A"
        ' The placeholders that stand for an answer of unexpected length.
        Document.SelectSingleNode("/MRD2_Status/OKT_Pin_Timing").InnerText = "--"
        Document.SelectSingleNode("/MRD2_Status/PWM_Timing").InnerText = New String("-"c, 16)
        Document.SelectSingleNode("/MRD2_Status/BLC_HDXplus_Timing").InnerText = New String("-"c, 32)
        Document.SelectSingleNode("/MRD2_Status/Duration_Power_Burst_1").InnerText = "----"
        Document.Save(Path)
        Dim Lines = Displayed(Path).Split({vbCrLf}, StringSplitOptions.None)
        Assert.StartsWith("Protocol Version:", Lines(1))
        Assert.Equal({"Length Error", "Length Error", "Length Error", "Length Error", "Length Error"}, {Lines(0), Lines(9), Lines(13), Lines(16), Lines(19)})

        Dim External = Document.SelectSingleNode("/MRD2_Status/External_RFM")
        External.ParentNode.RemoveChild(External)
        Document.Save(Path)
        ' With External_RFM removed, displaying the file ends in a NullReferenceException.
        Assert.Throws(Of NullReferenceException)(Sub() Displayed(Path))
        ' The box keeps the lines written before that point, ending with the demodulation
        ' threshold and a blank line.
        Assert.EndsWith("Demod. Threshold Mode:   " & vbTab & "Automatic" & vbCrLf & vbCrLf, MainForm().TB_Reader_Config.Text)
    End Sub

    <Fact>
    Sub ReaderNotAnswering()
        Dim Form = MainForm()
        ' After XOFF the reader holds back its answers, so the status query below finds none.
        Click(Form.Button_Xoff)
        Try
            ' The whole listing is then the single error line.
            Assert.Equal("Reader Communication Error" & vbCrLf, Listing())
            Dim Path = IO.Path.GetFullPath(Guid.NewGuid.ToString & ".xlm")
            ' With the reader still paused, writing the configuration shows one failure message
            ' and creates no file.
            Dim Messages = MessagesOf(Sub() ChooseFile(Form.SaveFileDialog1, Path, Sub() Click(Form.Button_Write_Reader_Status_to_XML)))
            Assert.Equal({"Write Reader Config File Failed!"}, Messages)
            Assert.False(IO.File.Exists(Path))
        Finally
            ' XON lets out the answers held while paused; should they overflow, a message says so.
            MessagesOf(Sub() Click(Form.Button_Xon))
        End Try
    End Sub

    <Fact>
    Sub LowBitFrequencyAfterEachCommand()
        Dim Form = MainForm()
        Form.TabControl_TX_Protocol_Selection.SelectedIndex = 2
        ' The test expects that, with this box checked, a send also fills the low bit frequency
        ' box.
        Form.CheckBox_Get_Lowbit_Frequency.Checked = True
        With Form.Easy_Code_Mode1
            .ComboBox_Device.SelectedItem = "HDX+Transponder"
            .ComboBox_Command.SelectedItem = "Successive Approximation C-Triming"
            Try
                ' 0A is sent as the parameter of the C-trimming command, and the reader reports
                ' 134000 for it.
                .TextBox_Param1.Text = "0A"
                Click(Form.Button_Send)
                Assert.Equal("134000", Form.TextBox_Low_Bit_Frequency.Text)
            Finally
                ' The command is sent again with 00 so that later tests do not start from 0A.
                .TextBox_Param1.Text = "00"
                Click(Form.Button_Send)
                Form.CheckBox_Get_Lowbit_Frequency.Checked = False
                ' Device index 0 is put back because EasyCodeFrame expects the frame 010380000083
                ' before it changes anything.
                .ComboBox_Device.SelectedIndex = 0
            End Try
        End With
    End Sub

    <Fact>
    Sub DeterminesCTrim()
        Dim Form = MainForm()
        Click(Form.Button_Determine_C_Trim_Value)
        ' The C-trim value the reader yields here is 5.
        Assert.Equal("5", Form.TextBox_Determined_C_Trim_Value.Text)
    End Sub

End Class
