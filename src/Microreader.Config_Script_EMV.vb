' Handles three features of the Microreader form: saving and loading the reader configuration as
' XML, running a script of hex frames and delays over the serial link, and repeatedly sending one
' EMV test command while comparing each reply with a reference. The save handler fills one shared
' Answer string per Reader_Status query and writes it under the MRD2_Status root. The load handler
' reads the same paths back and hands each text to a Reader_Status.GenStr_ call. The script and
' EMV handlers share the hex-to-byte parsing and the reply layout: start byte 1, then a length
' byte.
Imports System.Threading
Imports System.Text.RegularExpressions
Imports System.Xml

Partial Public Class Microreader
    Inherits System.Windows.Forms.Form

#Region " Reader Config "

    ''' <summary>
    ''' Saves the reader configuration to a user-chosen XML file. One Answer string is reused for
    ''' every query, so each element takes whatever Answer holds after the Get_ call just before it.
    ''' The element names and nesting written here are exactly the paths
    ''' Button_Read_Reader_Status_from_XML_Click selects, so renaming or moving one breaks loading.
    ''' </summary>
    Private Sub Button_Write_Reader_Status_to_File_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Write_Reader_Status_to_XML.Click
        Dim Answer As String = ""

        Dim Settings As New XmlWriterSettings
        ' Indent puts each element on its own line. XmlDocument.Load drops that whitespace by
        ' default, so the joined InnerText of the grouped timing elements is unaffected.
        Settings.Indent = True

        Dim Result As DialogResult


        'Check if reader is switched on
        Reader_Status.Get_Firmware_Version(Answer)
        ' The firmware query doubles as a reachability check: when the reader does not answer, no
        ' dialog is shown and no file is created.
        If Answer = "COM Error" Then
            MessageBox.Show("Write Reader Config File Failed!")
            Exit Sub
        End If

        Display_Reader_Status()

        'Open a new file
        With SaveFileDialog1
            .RestoreDirectory = True
            .AddExtension = True
            ' The open dialog uses the same filter string, so a file saved with the default
            ' extension shows under the open dialog's default filter.
            .Filter = "MRD2 Reader Config (*.xlm)|*.xlm|Alle Dateien (*.*)|*.*"
            .FilterIndex = 1
            .InitialDirectory = "C:\"
            .Title = "Save MRD2 Reader Configuration"
            Result = .ShowDialog
        End With

        ' Exit on invalid result
        If Not Result = Windows.Forms.DialogResult.OK Then
            ' Cancel or closing the dialog ends the handler here without writing anything.
            Exit Sub
        End If

        ' XmlWriter.Create replaces any existing file of that name, and Using closes the writer
        ' and the file when the block ends or when a query inside throws.
        Using XmlDoc As XmlWriter = XmlWriter.Create(SaveFileDialog1.FileName, Settings)
            With XmlDoc
                ' WriteStartDocument emits the XML declaration before the single root element.
                .WriteStartDocument()
                ' Write the header element. 
                .WriteStartElement("MRD2_Status")

                ' Write the detail elements.
                '--------------------------
                ' Firmware Version
                '-------------------------- 
                Reader_Status.Get_Firmware_Version(Answer)
                ' Firmware_Version is queried again here, so the element stores this second
                ' answer, not the one used for the check above.
                .WriteElementString("Firmware_Version", Answer)
                '--------------------------
                ' Protocol Version
                '-------------------------- 
                Reader_Status.Get_Protocol_Version(Answer)
                .WriteElementString("Protocol_Version", Answer)
                '--------------------------
                ' Hardware Typ
                '--------------------------
                Reader_Status.Get_HW_Type(Answer)
                .WriteElementString("Hardware_Type", Answer)
                '--------------------------
                ' Build Date/Time 
                '--------------------------
                Reader_Status.Get_Build_DateTime(Answer)
                .WriteElementString("Build_Date_Time", Answer)
                '--------------------------
                ' Serial Number
                '--------------------------
                Reader_Status.Get_Serialnumber(Answer)
                .WriteElementString("Serial_Number", Answer)
                '--------------------------
                ' Serial Port Speed
                '-------------------------- 
                Reader_Status.Get_Serial_Port_Speed(Answer)
                .WriteElementString("Serial_Port_Speed", Answer)
                '--------------------------
                ' OKT Pin Timing
                '--------------------------
                Reader_Status.Get_OKT_Signal_Timing(Answer)
                .WriteElementString("OKT_Pin_Timing", Answer)
                '--------------------------
                ' STAT Pin Timing
                '-------------------------- 
                Reader_Status.Get_STAT_Signal_Mode(Answer)
                .WriteElementString("STAT_Pin_Mode", Answer)
                '--------------------------
                ' PWM Timing
                '-------------------------- 
                Reader_Status.Get_PWM_Timing(Answer)
                .WriteStartElement("PWM_Timing")

                ' The PWM reply is cut into four 4-character fields with 1-based Mid. For example,
                ' "0010002000300040" gives toffLow "0010", tonLow "0020", toffHigh "0030" and
                ' tonHigh "0040". If Answer is shorter, Mid returns an empty string for any start
                ' past its end, so the later fields are written empty.
                .WriteElementString("toffLow", Mid(Answer, 1, 4))
                .WriteElementString("tonLow", Mid(Answer, 5, 4))
                .WriteElementString("toffHigh", Mid(Answer, 9, 4))
                .WriteElementString("tonHigh", Mid(Answer, 13, 4))

                .WriteEndElement()
                '--------------------------
                ' PWM RW Timing
                '-------------------------- 
                Reader_Status.Get_PWM_RW_Timing(Answer)
                .WriteStartElement("PWM_RW_Timing")

                ' Same four-field layout as PWM_Timing, at start positions 1, 5, 9 and 13.
                .WriteElementString("toffLow", Mid(Answer, 1, 4))
                .WriteElementString("tonLow", Mid(Answer, 5, 4))
                .WriteElementString("toffHigh", Mid(Answer, 9, 4))
                .WriteElementString("tonHigh", Mid(Answer, 13, 4))

                .WriteEndElement()
                '--------------------------
                ' PPM Timing
                '-------------------------- 
                Reader_Status.Get_PPM_Timing(Answer)
                .WriteStartElement("PPM_Timing")

                ' Same four-field layout again, so a PPM reply must also be at least 16 characters
                ' for every field to be filled.
                .WriteElementString("toffLow", Mid(Answer, 1, 4))
                .WriteElementString("tonLow", Mid(Answer, 5, 4))
                .WriteElementString("toffHigh", Mid(Answer, 9, 4))
                .WriteElementString("tonHigh", Mid(Answer, 13, 4))

                .WriteEndElement()
                '--------------------------
                ' BLC_HDXplus Timing
                '-------------------------- 
                Reader_Status.Get_BLC_HDXplus_Timing(Answer)
                .WriteStartElement("BLC_HDXplus_Timing")

                ' The BLC replies are cut into eight 4-character fields, 32 characters in all,
                ' starting at positions 1, 5, 9, 13, 17, 21, 25 and 29. The element order here is
                ' the order the fields are rejoined in on load.
                .WriteElementString("SOFoff", Mid(Answer, 1, 4))
                .WriteElementString("SOFon", Mid(Answer, 5, 4))
                .WriteElementString("toffLow", Mid(Answer, 9, 4))
                .WriteElementString("tonLow", Mid(Answer, 13, 4))
                .WriteElementString("toffHigh", Mid(Answer, 17, 4))
                .WriteElementString("tonHigh", Mid(Answer, 21, 4))
                .WriteElementString("EOFoff", Mid(Answer, 25, 4))
                .WriteElementString("EOFon", Mid(Answer, 29, 4))
                .WriteEndElement()
                '--------------------------
                ' BLC_Auto Timing
                '-------------------------- 
                Reader_Status.Get_BLC_Auto_Timing(Answer)
                .WriteStartElement("BLC_Auto_Timing")

                ' Same eight-field split as BLC_HDXplus_Timing, with the same element names,
                ' nested under a different parent.
                .WriteElementString("SOFoff", Mid(Answer, 1, 4))
                .WriteElementString("SOFon", Mid(Answer, 5, 4))
                .WriteElementString("toffLow", Mid(Answer, 9, 4))
                .WriteElementString("tonLow", Mid(Answer, 13, 4))
                .WriteElementString("toffHigh", Mid(Answer, 17, 4))
                .WriteElementString("tonHigh", Mid(Answer, 21, 4))
                .WriteElementString("EOFoff", Mid(Answer, 25, 4))
                .WriteElementString("EOFon", Mid(Answer, 29, 4))
                .WriteEndElement()
                '--------------------------
                ' Power Burst 1 Duration
                '-------------------------- 
                Reader_Status.Get_Duration_Powerburst1(Answer)
                .WriteElementString("Duration_Power_Burst_1", Answer)
                '--------------------------
                ' Power Burst 2 Duration
                '-------------------------- 
                Reader_Status.Get_Duration_Powerburst2(Answer)
                .WriteElementString("Duration_Power_Burst_2", Answer)

                '--------------------------
                ' Downlink CRC HDXplus
                '-------------------------- 
                Reader_Status.Get_Downlink_CRC_HDXplus(Answer)
                .WriteElementString("Downlink_CRC_HDXplus", Answer)
                '--------------------------
                ' Uplink CRC HDXplus
                '-------------------------- 
                Reader_Status.Get_Uplink_CRC_HDXplus(Answer)
                .WriteElementString("Uplink_CRC_HDXplus", Answer)
                '--------------------------
                ' Check RW Data CRC
                '-------------------------- 
                Reader_Status.Get_Check_RW_DataCRC_ECM(Answer)
                .WriteElementString("Check_RW_DataCRC", Answer)
                '--------------------------
                ' Check MPT Data BCC
                '-------------------------- 
                Reader_Status.Get_Check_MPT_DataBCC_ECM(Answer)
                .WriteElementString("Check_MPT_DataBCC", Answer)
                '--------------------------
                ' BLC Auto SOF Pattern
                '--------------------------
                Reader_Status.Get_BLC_Auto_SOF_Pattern(Answer)
                .WriteElementString("BLC_Auto_SOF_Pattern", Answer)
                '--------------------------
                ' Status_SIG_IN0
                '-------------------------- 
                Reader_Status.Get_Status_SIG_IN0(Answer)
                .WriteElementString("Status_SIG_IN0", Answer)
                '--------------------------
                ' Status_SIG_IN1
                '-------------------------- 
                Reader_Status.Get_Status_SIG_IN1(Answer)
                .WriteElementString("Status_SIG_IN1", Answer)
                '--------------------------
                ' Status_SIG_OUT0
                '--------------------------
                Reader_Status.Get_Status_SIG_OUT0(Answer)
                .WriteElementString("Status_SIG_OUT0", Answer)
                '--------------------------
                ' Status_SIG_OUT1
                '--------------------------
                Reader_Status.Get_Status_SIG_OUT1(Answer)
                .WriteElementString("Status_SIG_OUT1", Answer)
                '--------------------------
                ' BSP send Low Bit Frequency
                '--------------------------
                Reader_Status.Get_BSP_send_LowBitFreq(Answer)
                .WriteElementString("BSP_send_LowBitFreq", Answer)

                '--------------------------
                ' Demodulation Treshold 
                '--------------------------
                Reader_Status.Get_Demodulation_Threshold(Answer)
                .WriteElementString("Demodulation_Threshold", Answer)
                '--------------------------
                ' External RFM of Reader 
                '--------------------------
                Reader_Status.Get_External_RFM(Answer)
                .WriteElementString("External_RFM", Answer)


                ' Close the main element.
                .WriteEndElement()

                ' The explicit WriteEndElement above already closes MRD2_Status, so the document
                ' has one root. WriteEndDocument would close any element still left open.
                .WriteEndDocument()

            End With
        End Using

    End Sub

    ''' <summary>
    ''' Loads a saved configuration file and lists it in TB_Reader_Config without contacting the
    ''' reader. Each element's text goes through the GenStr_ call for that item, and Protocoll, as
    ''' it stands after the call, is appended as one line. Items are read in the same order the save
    ''' handler writes them.
    ''' </summary>
    Private Sub Button_Read_Reader_Status_from_XML_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Read_Reader_Status_from_XML.Click
        Dim Answer As String = ""
        Dim Protocoll As String = ""
        Dim Result As DialogResult

        ' Clearing the box and pumping events with DoEvents shows the empty box before the dialog
        ' opens.
        TB_Reader_Config.Clear()
        Application.DoEvents()

        Dim mDoc As New XmlDocument
        '-----------------------------------------------
        'Open a new file
        With OpenFileDialog1
            .RestoreDirectory = True
            .AddExtension = True
            .Filter = "MRD2 Reader Config (*.xlm)|*.xlm|Alle Dateien (*.*)|*.*"
            .FilterIndex = 1
            .InitialDirectory = "C:\"
            .Title = "Open MRD2 Reader Configuration"
            Result = .ShowDialog
        End With

        ' Exit on invalid result
        If Not Result = Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If

        ' With no resolver, XmlDocument does not fetch external DTDs or entities that the file
        ' refers to, so loading reads only the chosen file.
        mDoc.XmlResolver = Nothing
        ' Load throws on an unreadable file or malformed XML, and nothing here catches it. After
        ' this, every SelectSingleNode below must find its element: a missing path returns
        ' Nothing, and reading InnerText on it then throws.
        mDoc.Load(OpenFileDialog1.FileName)

        '--------------------------
        ' Firmware Version
        '--------------------------
        Answer = mDoc.SelectSingleNode("/MRD2_Status/Firmware_Version").InnerText
        Reader_Status.GenStr_Firmware_Version(Answer, Protocoll)
        ' The first item assigns Text instead of appending, so the listing always starts fresh.
        ' Every later item appends with +=.
        TB_Reader_Config.Text = Protocoll & vbCrLf

        '--------------------------
        ' Protocol Version
        '-------------------------- 
        Answer = mDoc.SelectSingleNode("/MRD2_Status/Protocol_Version").InnerText
        Reader_Status.GenStr_Protocol_Version(Answer, Protocoll)
        TB_Reader_Config.Text += Protocoll & vbCrLf

        '--------------------------
        ' Hardware Typ
        '--------------------------
        Answer = mDoc.SelectSingleNode("/MRD2_Status/Hardware_Type").InnerText
        Reader_Status.GenStr_HW_Type(Answer, Protocoll)
        TB_Reader_Config.Text += Protocoll & vbCrLf

        '--------------------------
        ' Build Date/Time 
        '--------------------------
        Answer = mDoc.SelectSingleNode("/MRD2_Status/Build_Date_Time").InnerText
        Reader_Status.GenStr_Build_DateTime(Answer, Protocoll)
        TB_Reader_Config.Text += Protocoll & vbCrLf
        ' An extra vbCrLf leaves a blank line after a group of related items, for example after
        ' the four version lines and after each single item such as the serial number.
        TB_Reader_Config.Text += vbCrLf

        '--------------------------
        ' Serial Number
        '--------------------------
        Answer = mDoc.SelectSingleNode("/MRD2_Status/Serial_Number").InnerText
        Reader_Status.GenStr_Serialnumber(Answer, Protocoll)
        TB_Reader_Config.Text += Protocoll & vbCrLf
        TB_Reader_Config.Text += vbCrLf

        '--------------------------
        ' Serial Port Speed
        '-------------------------- 
        Answer = mDoc.SelectSingleNode("/MRD2_Status/Serial_Port_Speed").InnerText
        Reader_Status.GenStr_Serial_Port_Speed(Answer, Protocoll)
        TB_Reader_Config.Text += Protocoll & vbCrLf
        TB_Reader_Config.Text += vbCrLf

        '--------------------------
        ' OKT Pin Timing
        '--------------------------
        Answer = mDoc.SelectSingleNode("/MRD2_Status/OKT_Pin_Timing").InnerText
        Reader_Status.GenStr_OKT_Signal_Timing(Answer, Protocoll)
        TB_Reader_Config.Text += Protocoll & vbCrLf
        TB_Reader_Config.Text += vbCrLf

        '--------------------------
        ' STAT Pin Timing 
        '-------------------------- 
        Answer = mDoc.SelectSingleNode("/MRD2_Status/STAT_Pin_Mode").InnerText
        Reader_Status.GenStr_STAT_Signal_Mode(Answer, Protocoll)
        TB_Reader_Config.Text += Protocoll & vbCrLf
        TB_Reader_Config.Text += vbCrLf

        '--------------------------
        ' PWM Timing
        '-------------------------- 
        Answer = mDoc.SelectSingleNode("/MRD2_Status/PWM_Timing").InnerText
        ' Answer here is the InnerText of PWM_Timing, which joins its four child texts in document
        ' order. This rebuilds the 16-character string that was split on save: "0010", "0020",
        ' "0030" and "0040" become "0010002000300040" again.
        Reader_Status.GenStr_PWM_Timing(Answer, Protocoll)
        TB_Reader_Config.Text += Protocoll & vbCrLf

        '--------------------------
        ' PWM RW Timing
        '-------------------------- 
        Answer = mDoc.SelectSingleNode("/MRD2_Status/PWM_RW_Timing").InnerText
        Reader_Status.GenStr_PWM_RW_Timing(Answer, Protocoll)
        TB_Reader_Config.Text += Protocoll & vbCrLf

        '--------------------------
        ' PPM Timing
        '-------------------------- 
        Answer = mDoc.SelectSingleNode("/MRD2_Status/PPM_Timing").InnerText
        Reader_Status.GenStr_PPM_Timing(Answer, Protocoll)
        TB_Reader_Config.Text += Protocoll & vbCrLf

        '--------------------------
        ' BLC_HDXplus Timing
        '-------------------------- 
        Answer = mDoc.SelectSingleNode("/MRD2_Status/BLC_HDXplus_Timing").InnerText
        ' Likewise, the eight BLC child texts rejoin into the 32-character layout the reply had
        ' before saving.
        Reader_Status.GenStr_BLC_HDXplus_Timing(Answer, Protocoll)
        TB_Reader_Config.Text += Protocoll & vbCrLf

        '--------------------------
        ' BLC_Auto Timing
        '-------------------------- 
        Answer = mDoc.SelectSingleNode("/MRD2_Status/BLC_Auto_Timing").InnerText
        Reader_Status.GenStr_BLC_Auto_Timing(Answer, Protocoll)
        TB_Reader_Config.Text += Protocoll & vbCrLf
        TB_Reader_Config.Text += vbCrLf

        '--------------------------
        ' Power Burst 1 Duration
        '-------------------------- 
        Answer = mDoc.SelectSingleNode("/MRD2_Status/Duration_Power_Burst_1").InnerText
        Reader_Status.GenStr_Duration_Powerburst1(Answer, Protocoll)
        TB_Reader_Config.Text += Protocoll & vbCrLf
        '--------------------------
        ' Power Burst 2 Duration
        '-------------------------- 
        Answer = mDoc.SelectSingleNode("/MRD2_Status/Duration_Power_Burst_2").InnerText
        Reader_Status.GenStr_Duration_Powerburst2(Answer, Protocoll)
        TB_Reader_Config.Text += Protocoll & vbCrLf
        TB_Reader_Config.Text += vbCrLf

        '--------------------------
        ' Downlink CRC HDXplus
        '-------------------------- 
        Answer = mDoc.SelectSingleNode("/MRD2_Status/Downlink_CRC_HDXplus").InnerText
        Reader_Status.GenStr_Downlink_CRC_HDXplus(Answer, Protocoll)
        TB_Reader_Config.Text += Protocoll & vbCrLf

        '--------------------------
        ' Uplink CRC HDXplus
        '-------------------------- 
        Answer = mDoc.SelectSingleNode("/MRD2_Status/Uplink_CRC_HDXplus").InnerText
        Reader_Status.GenStr_Uplink_CRC_HDXplus(Answer, Protocoll)
        TB_Reader_Config.Text += Protocoll & vbCrLf
        TB_Reader_Config.Text += vbCrLf

        '--------------------------
        ' Check RW Data CRC
        '-------------------------- 
        Answer = mDoc.SelectSingleNode("/MRD2_Status/Check_RW_DataCRC").InnerText
        Reader_Status.GenStr_Check_RW_DataCRC_ECM(Answer, Protocoll)
        TB_Reader_Config.Text += Protocoll & vbCrLf
        '--------------------------
        ' Check MPT Data BCC
        '-------------------------- 
        Answer = mDoc.SelectSingleNode("/MRD2_Status/Check_MPT_DataBCC").InnerText
        Reader_Status.GenStr_Check_MPT_DataBCC_ECM(Answer, Protocoll)
        TB_Reader_Config.Text += Protocoll & vbCrLf
        TB_Reader_Config.Text += vbCrLf

        '--------------------------
        ' BLC Auto SOF Pattern
        '--------------------------
        Answer = mDoc.SelectSingleNode("/MRD2_Status/BLC_Auto_SOF_Pattern").InnerText
        Reader_Status.GenStr_BLC_Auto_SOF_Pattern(Answer, Protocoll)
        TB_Reader_Config.Text += Protocoll & vbCrLf
        TB_Reader_Config.Text += vbCrLf

        '--------------------------
        ' Status_SIG_IN0
        '-------------------------- 
        Answer = mDoc.SelectSingleNode("/MRD2_Status/Status_SIG_IN0").InnerText
        Reader_Status.GenStr_Status_SIG_IN0(Answer, Protocoll)
        TB_Reader_Config.Text += Protocoll & vbCrLf
        '--------------------------
        ' Status_SIG_IN1
        '-------------------------- 
        Answer = mDoc.SelectSingleNode("/MRD2_Status/Status_SIG_IN1").InnerText
        Reader_Status.GenStr_Status_SIG_IN1(Answer, Protocoll)
        TB_Reader_Config.Text += Protocoll & vbCrLf
        TB_Reader_Config.Text += vbCrLf

        '--------------------------
        ' Status_SIG_OUT0
        '--------------------------
        Answer = mDoc.SelectSingleNode("/MRD2_Status/Status_SIG_OUT0").InnerText
        Reader_Status.GenStr_Status_SIG_OUT0(Answer, Protocoll)
        TB_Reader_Config.Text += Protocoll & vbCrLf
        '--------------------------
        ' Status_SIG_OUT1
        '--------------------------
        Answer = mDoc.SelectSingleNode("/MRD2_Status/Status_SIG_OUT1").InnerText
        Reader_Status.GenStr_Status_SIG_OUT1(Answer, Protocoll)
        TB_Reader_Config.Text += Protocoll & vbCrLf
        TB_Reader_Config.Text += vbCrLf

        '--------------------------
        ' BSP send Low Bit Frequency
        '--------------------------
        Answer = mDoc.SelectSingleNode("/MRD2_Status/BSP_send_LowBitFreq").InnerText
        Reader_Status.GenStr_BSP_send_LowBitFreq(Answer, Protocoll)
        TB_Reader_Config.Text += Protocoll & vbCrLf
        TB_Reader_Config.Text += vbCrLf

        '--------------------------
        ' Demodulation Treshold 
        '--------------------------
        Answer = mDoc.SelectSingleNode("/MRD2_Status/Demodulation_Threshold").InnerText
        Reader_Status.GenStr_Demodulation_Threshold(Answer, Protocoll)
        TB_Reader_Config.Text += Protocoll & vbCrLf
        TB_Reader_Config.Text += vbCrLf

        '--------------------------
        ' External RFM 
        '--------------------------
        Answer = mDoc.SelectSingleNode("/MRD2_Status/External_RFM").InnerText
        Reader_Status.GenStr_External_RFM(Answer, Protocoll)
        TB_Reader_Config.Text += Protocoll & vbCrLf

    End Sub

#End Region

#Region " SCRIPT "

    ''' <summary>
    ''' Keeps only the decimal digits of expr. Regex.Split cuts at every non-digit character, and
    ''' String.Join with a Nothing separator glues the pieces with no gap. For example, "&lt;DLY
    ''' 250&gt;" becomes "250", but "&lt;DLY 1 5&gt;" becomes "15" because digits are joined across
    ''' gaps. A string with no digits gives an empty string.
    ''' </summary>
    Private Function ExtractNumbers(ByVal expr As String) As String
        Return String.Join(Nothing, Regex.Split(expr, "[^\d]"))
    End Function

    ''' <summary>
    ''' Runs the script in TB_Script_In line by line on the UI thread. A line starting with "&lt;"
    ''' is a command. Any other line of two or more characters is sent as one hex frame, and the
    ''' reply is dumped to TB_Script_Out. Blank and one-character lines are skipped.
    ''' </summary>
    Private Sub Button_TabPage_Script_Execute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_TabPage_Script_Execute.Click
        Dim i, Counter, j As Integer
        Dim strLine As String
        Dim strCommand As String
        Dim intDelayTime As Integer
        Dim Answer As String = ""
        ' Both buffers hold 101 bytes, indices 0 to 100, and live for one run. ByteArray_TX is not
        ' cleared between lines, so bytes past the current frame can still hold values from a
        ' longer earlier line.
        Dim ByteArray_TX(100) As Byte
        Dim ByteArray_RX(100) As Byte

        '---------------------------------------------------
        Dim Lines() As String = TB_Script_In.Lines

        ' Output from a previous run is cleared, and the empty box is drawn before the first line
        ' runs.
        TB_Script_Out.Clear()
        Application.DoEvents()

        For Each strLine In Lines
            ' Mid returns an empty string for an empty line, so blank lines fall through to the
            ' length test below and are skipped.
            If Mid(strLine, 1, 1) = "<" Then
                ' The command name is the three characters after "<". Only DLY is acted on; any
                ' other name is passed over without output.
                strCommand = Mid(strLine, 2, 3)
                Select Case strCommand
                    Case Is = "DLY"
                        ' The number is passed to Thread.Sleep as milliseconds, so "<DLY 500>"
                        ' pauses 500 ms. CInt throws on an empty string, so a DLY line without
                        ' digits stops the run with an exception.
                        intDelayTime = CInt(ExtractNumbers(strLine))
                        ' Sleep blocks the UI thread, so the form does not repaint during the
                        ' delay. DoEvents afterwards lets it catch up.
                        Thread.Sleep(intDelayTime)
                        TB_Script_Out.Text += "Delay" & vbCrLf
                        Application.DoEvents()
                End Select
            Else
                'Not a command - send message 
                If Len(strLine) >= 2 Then

                    ' Each pair of hex characters becomes one byte, and a trailing odd character
                    ' is ignored. ByteArray_TX holds 101 bytes, so a line can carry at most 202
                    ' hex characters; any other line stops the script with a message.
                    If Not IsHexFrame(strLine) Then
                        ' The message box waits until dismissed, and Exit Sub ends the run. Lines
                        ' before this one have already been executed and their frames sent.
                        MessageBox.Show("TX Data must be hex digits, at most 101 bytes.")
                        Exit Sub
                    End If
                    ' CLng reads each pair as hex, for example "3A" becomes 58. Two hex digits
                    ' reach at most 255, so the value always fits the Byte element.
                    For i = 0 To Len(strLine) - 2 Step 2
                        ' i is always even, so i / 2 is a whole number.
                        ByteArray_TX(i / 2) = CLng("&H" & Mid(strLine, i + 1, 2))
                        ' Counter ends as the frame's byte count: for "010203", i takes 0, 2 and
                        ' 4, and the last pass sets Counter to 3.
                        Counter = i / 2 + 1
                    Next i

                    ' A False result adds an "RX error" line, and the run continues with the next
                    ' script line.
                    If SerialUtil.Send_Receive_Bin_COM_Script(ByteArray_TX, Counter, 100, ByteArray_RX) = False Then
                        TB_Script_Out.Text += "RX error" & vbCrLf
                        ' Scroll to the end of the text box. 
                        TB_Script_Out.SelectionStart = Len(TB_Script_Out.Text)
                        ' Moving the caret to the end of the text and scrolling to it keeps the
                        ' newest output in view as lines are appended.
                        TB_Script_Out.ScrollToCaret()
                    Else
                        'Read response
                        If ByteArray_RX(0) = 1 Then
                            'Answer
                            Answer = ""
                            ' Dumps ByteArray_RX(1) + 3 bytes. For example, a length byte of 2
                            ' gives bytes 0 to 4, which is ten hex characters.
                            For j = 0 To ByteArray_RX(1) + 2 'bytelength is at pos 1
                                ' Convert.ToString with base 16 gives lowercase digits without a
                                ' leading zero, so PadLeft and ToUpper turn 10 into "0A".
                                Answer += Convert.ToString(ByteArray_RX(j), 16).PadLeft(2, "0"c).ToUpper()
                            Next j

                            ' Each reply goes on its own line, in the order the frames were sent.
                            TB_Script_Out.Text += Answer & vbCrLf
                            ' Scroll to the end of the text box. 
                            TB_Script_Out.SelectionStart = Len(TB_Script_Out.Text)
                            TB_Script_Out.ScrollToCaret()
                            ' CheckBCC receives the whole hex dump, including the start byte and
                            ' the length byte.
                            Call CheckBCC(Answer)
                        Else
                            ' A first byte other than 1 gives this line instead of a dump, and
                            ' CheckBCC is not called.
                            TB_Script_Out.Text += "Startbyte (0x01) not detected" & vbCrLf
                            ' Scroll to the end of the text box. 
                            TB_Script_Out.SelectionStart = Len(TB_Script_Out.Text)
                            TB_Script_Out.ScrollToCaret()
                        End If
                    End If
                    ' DoEvents after each frame repaints the output and handles queued UI events
                    ' before the next line.
                    Application.DoEvents()
                End If
            End If

        Next strLine
    End Sub

    Private Sub Button_TabPage_Script_Clear_Out_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_TabPage_Script_Clear_Out.Click
        TB_Script_Out.Clear()
    End Sub

    Private Sub Button_TabPage_Script_Clear_In_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_TabPage_Script_Clear_In.Click
        TB_Script_In.Clear()
    End Sub

#End Region

#Region " EMV / Reader Test "

    ''' <summary>
    ''' Any exception from disposing or closing the shared port is swallowed, so the menu item never
    ''' shows an error.
    ''' </summary>
    Private Sub CloseCOMPortToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseCOMPortToolStripMenuItem.Click
        Try
            clsSerialUtil.Port.Dispose()
            clsSerialUtil.Port.Close()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Sends the command in TB_EMV_Reader_Command once, or repeatedly in continuous mode, and
    ''' compares each reply with TB_EMV_Reader_RX_Reference. The same button starts and stops a run.
    ''' </summary>
    Private Sub Button_EMV_Reader_Send_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_EMV_Reader_Send.Click
        Dim i, j, Error_Counter, Loop_Counter As Integer
        Dim Answer As String = ""
        Dim ByteArray_TX(100) As Byte
        Dim ByteArray_RX(100) As Byte
        Dim Single_Start_Time As Date

        ' The counters are local, so every new run starts counting from zero.
        Loop_Counter = 0
        Error_Counter = 0

        'If active - stop continuous refresh
        If Continuous_active = True Then
            ' Reaching this branch means an earlier click's loop is still running, kept alive by
            ' its DoEvents calls. Clearing Continuous_active makes that loop end at its Loop Until
            ' check, and this click does nothing else.
            Button_EMV_Reader_Send.Text = "Start"
            Continuous_active = False
        Else

            TB_EMV_Reader_RX.Clear()
            TB_EMV_Reader_RX_Reference.BackColor = Color.White
            TB_EMV_LoopCount.Clear()
            TB_EMV_ErrorCount.Clear()

            ' Waits 100 ms while pumping events, so the cleared boxes and white reference
            ' background are drawn before the first send.
            Single_Start_Time = Now.AddMilliseconds(100)
            Do While Now.Ticks <= Single_Start_Time.Ticks
                Application.DoEvents()
            Loop

            'Read selected command
            Dim CommandString As String = TB_EMV_Reader_Command.Text

            ' Same hex parsing as the script. An empty or one-character command leaves
            ' ByteArray_TX all zeros.
            If Not IsHexFrame(CommandString) Then
                ' Nothing is sent, and the continuous flag has not been set yet, so no loop
                ' starts.
                MessageBox.Show("TX Data must be hex digits, at most 101 bytes.")
                Exit Sub
            End If
            ' Unlike the script, no byte count is kept here. The send below is always given the
            ' fixed value 30.
            For i = 0 To Len(CommandString) - 2 Step 2
                ByteArray_TX(i / 2) = CLng("&H" & Mid(CommandString, i + 1, 2))
            Next i

            'Set Auto-Refresh Flag
            If CB_EMV_Reader_Continuous.Checked Then
                CB_EMV_Reader_Continuous.Focus()
                ' Setting the flag before the loop matters: with the box unchecked, the flag is
                ' False, and the Do loop, which always runs at least once, makes exactly one pass.
                Continuous_active = True
                Button_EMV_Reader_Send.Text = "Stop"
            Else
                Continuous_active = False
            End If

            Do 'Start / Stop Loop
                Loop_Counter += 1
                ' The integer counters are turned into text implicitly when assigned to Text.
                TB_EMV_LoopCount.Text = Loop_Counter
                TB_EMV_ErrorCount.Text = Error_Counter
                ' Clearing on each pass leaves only the latest reply in the RX box, which is what
                ' the reference comparison reads.
                TB_EMV_Reader_RX.Clear()

                ' The arguments are the same as the script's send except the count, which is the
                ' fixed 30 instead of the command's length.
                If SerialUtil.Send_Receive_Bin_COM(ByteArray_TX, 30, 100, ByteArray_RX) = False Then
                    TB_EMV_Reader_RX.Text += "RX error"
                Else
                    'Read response
                    If ByteArray_RX(0) = 1 Then
                        'Answer
                        Answer = ""
                        ' Dumps ByteArray_RX(1) + 3 bytes, as in the script, so a length byte of 2
                        ' gives ten hex characters.
                        For j = 0 To ByteArray_RX(1) + 2 'bytelength is at pos 1
                            Answer += Convert.ToString(ByteArray_RX(j), 16).PadLeft(2, "0"c).ToUpper()
                        Next j

                        TB_EMV_Reader_RX.Text += Answer
                        Call CheckBCC(Answer)
                    Else
                        ' A missing start byte puts this message in the RX box, and the message is
                        ' then compared with the reference like any reply.
                        TB_EMV_Reader_RX.Text += "Startbyte (0x01) not detected"
                    End If
                End If
                Application.DoEvents()

                'Check if 1st response, if so set as reference
                If Loop_Counter = 1 Then
                    ' With this box checked, the first reply becomes the reference, so the first
                    ' pass always compares equal and shows green. Otherwise the reference is
                    ' whatever text the box already holds.
                    If CheckBox_EMV_FirstResponseReference.Checked = True Then
                        TB_EMV_Reader_RX_Reference.Text = TB_EMV_Reader_RX.Text
                    End If
                End If

                'Compare result with reference
                If TB_EMV_Reader_RX.Text = TB_EMV_Reader_RX_Reference.Text Then
                    ' The comparison is on the displayed text, so "RX error" or the start-byte
                    ' message counts as a mismatch unless the reference holds that same text.
                    TB_EMV_Reader_RX_Reference.BackColor = Color.LightGreen
                Else
                    TB_EMV_Reader_RX_Reference.BackColor = Color.Tomato
                    ' Error_Counter counts every mismatching pass, not only consecutive ones. The
                    ' box is updated here and again at the top of the next pass.
                    Error_Counter += 1
                    TB_EMV_ErrorCount.Text = Error_Counter
                End If


                'Stop on error
                If CB_EMV_Reader_StopOnError.Checked = True Then
                    ' With stop-on-error checked, the loop ends after the pass that had the first
                    ' mismatch, even in continuous mode.
                    If Error_Counter > 0 Then
                        Continuous_active = False
                    End If
                End If

            Loop Until Continuous_active = False

            ' Reached both after a single pass and when a continuous run stops, so the button
            ' always returns to "Start".
            Button_EMV_Reader_Send.Text = "Start"
        End If
    End Sub

    ''' <summary>
    ''' Fills the command box with a preset hex frame for the chosen item. "User defined" empties it
    ''' for typing, and an item not matched here leaves the current text unchanged. Nothing is sent
    ''' until Button_EMV_Reader_Send is clicked.
    ''' </summary>
    Private Sub ComboBox_EMV_SelectCommand_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_EMV_SelectCommand.SelectedIndexChanged
        Select Case ComboBox_EMV_SelectCommand.SelectedItem
            Case "User defined"
                TB_EMV_Reader_Command.Text = ""
            Case "Charge only read"
                TB_EMV_Reader_Command.Text = "0102083238"
            Case "HDX+ read page 3"
                TB_EMV_Reader_Command.Text = "01048003010385"
        End Select
    End Sub

#End Region

End Class
