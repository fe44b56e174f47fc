Imports System.IO.Ports

Public Class clsSerialUtil
    ''' <summary>
    ''' One SerialPort shared by every instance, so the port and baud rate chosen in the dialog
    ''' apply to all send and receive calls.
    ''' </summary>
    Public Shared Port As SerialPort = New SerialPort

    Public Event DataReceived As SerialDataReceivedEventHandler
    Public Event PinChanged As SerialPinChangedEventHandler
    '------------------------------------------------------------------------------------------------------------------------------
    'Headline   :       Public Sub new()
    '
    'Function   :       Common constructor
    '
    'Parameters :       none
    '------------------------------------------------------------------------------------------------------------------------------
    Public Sub New()
        InitializeComponent()
        ' The port chosen in CB_Comport_SelectedIndexChanged, COM1 where none is stored.
        PortName = If(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microreader_MRD2", "Port", Nothing), "COM1")
    End Sub

    '------------------------------------------------------------------------------------------------------------------------------
    'Headline   :       Public Function Send_Receive_COM(ByVal Send_Buffer As String, ByVal Chars_expected As Integer, ByVal Receive_Delay As Single, ByRef Receive_Buffer As String) As Boolean
    '
    'Function   :       Send data to host via COM port
    '
    'Parameters :       Send_Buffer :       Command to be send
    '                   Chars_expected      Amount of data expected from reader
    '                   Receive_Delay       Time the routine will wait for the expected data
    '                   Receive_Buffer      Data received from reader
    '
    '-------------------------------------------------------------------------------------------------------------------------------
    Public Function Send_Receive_COM(ByVal Send_Buffer As String, ByVal Chars_expected As Integer, ByVal Receive_Delay As Single, ByRef Receive_Buffer As String) As Boolean
        Dim Chars_received As Boolean
        Dim Timeout_Timer As Date
        Dim Timer_Start As Date
        Dim ReadData As String = ""
        Dim Event_occured As Boolean = False
        Chars_received = False
        If Port.PortName.StartsWith("COM") And IsNumeric(Mid(Port.PortName, 4)) Then
            If Not Port.IsOpen Then
                Try
                    Port.Open()
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            End If
            If Port.IsOpen() Then
                Send_Receive_COM = True
                Try
                    ' Drops bytes left from earlier traffic so only the reply to this command is
                    ' collected.
                    Port.DiscardInBuffer()

                Catch wx As Exception
                    MsgBox("COM port exception!")
                    Try
                        Port.Close()
                    Catch ey As Exception
                        MsgBox("COM Port Close failed!")
                    End Try
                    Send_Receive_COM = False
                    Exit Function
                End Try

                'Enable write timeout to prevent application blocking in write operation
                Port.WriteTimeout = 200
                'Write string to COM port - to be read by the next device (reader or AIM_log)
                'and expect reply (Chars_expected)
                'MRII AND READER are forced to read and reply to every command before the next command is send to the reader
                Try
                    ' Only TimeoutException is handled here; any other write exception goes to the
                    ' caller.
                    Port.Write(Send_Buffer)
                Catch ex1 As TimeoutException
                    MsgBox("Timout during write to COM port!")
                    Try
                        Port.Close()
                    Catch ex1a As Exception
                        MsgBox("COM Port Close failed!")
                    End Try
                    Send_Receive_COM = False
                    Exit Function

                End Try

                'Take time if timeout occurs
                If Event_occured = False Then
                    Timer_Start = Now
                    ' The deadline is Receive_Delay plus one extra second. A Receive_Delay of 500
                    ' stops the loop 1500 ms after the write.
                    Timeout_Timer = Timer_Start.AddMilliseconds(Receive_Delay + 1000)
                    Do
                        Try
                            ' ReadExisting returns whatever is buffered, possibly nothing, so this
                            ' loop polls without waiting.
                            ReadData += Port.ReadExisting()
                        Catch exc As Exception
                            MsgBox("Exception during read from COM port!")
                            Try
                                Port.Close()
                            Catch exd As Exception
                                MsgBox("COM Port Close failed!")
                            End Try
                            Send_Receive_COM = False
                            Exit Function
                        End Try
                        ' Completion is only checked once more than two characters have arrived. A
                        ' reply of just CR LF therefore runs until the deadline.
                        If Len(ReadData) > 2 Then
                            'MRII reply ends with CR LF
                            If (ReadData.Substring(Len(ReadData) - 2) = vbNewLine) Then
                                Chars_received = True
                            End If
                        Else
                            'Reader reply length depends on the command!
                        End If

                        ' Timer_Start is reused as the current time for the deadline check.
                        Timer_Start = Now
                    Loop Until ((Timer_Start.Ticks > Timeout_Timer.Ticks) Or (Chars_received = True))

                    ' Drops the first three characters and the last two. "ABCxyz" & vbNewLine (8
                    ' chars) gives Mid(ReadData, 4, 3) = "xyz". Fewer than 5 characters gives an
                    ' empty string.
                    If Len(ReadData) >= 5 Then
                        'Reader doesnt close Answer with vbNewLine like MrII, first is reader serial number!
                        Receive_Buffer = Mid(ReadData, 4, Len(ReadData) - 5)
                    Else
                        Receive_Buffer = ""
                    End If

                End If

                Try
                    ' The port is closed after every text exchange, so the next call opens it
                    ' again.
                    Port.Close()
                Catch exfinally As Exception
                    MsgBox(exfinally.Message)
                End Try

            Else
                MsgBox("Can not open COM Port!")
                Send_Receive_COM = False
                Exit Function
            End If
        Else
            MsgBox("No valid COM Port selected!")
            Return False
        End If
        Return True
    End Function

    '------------------------------------------------------------------------------------------------------------------------------
    'Headline   :       Public Function Send_Receive_Bin_COM(ByVal Send_Buffer() As Byte, ByVal BytesToWrite As Integer, ByVal Receive_Delay As Single, ByRef Receive_Buffer() As Byte) As Boolean
    '
    'Function   :       Send binary data to host via COM port
    '
    'Parameters :       Send_Buffer :       Command to be send
    '                   BytesToWrite        Amount of data to be send (recalculated from the command)
    '                   Receive_Delay       Time the routine will wait for the expected data
    '                   Receive_Buffer      Data received from reader
    '
    '-------------------------------------------------------------------------------------------------------------------------------
    Public Function Send_Receive_Bin_COM(ByVal Send_Buffer() As Byte, ByVal BytesToWrite As Integer, ByVal Receive_Delay As Single, ByRef Receive_Buffer() As Byte) As Boolean
        Dim Expect_DataLength As Integer
        Dim BytesReceived As Int32
        Dim Timeout_Timer As Date
        Dim Timer_Start As Date
        Dim Event_occured As Boolean = False
        Dim BytesReadCount As Object
        BytesReceived = 0
        Dim st As String = ""

        Dim index2 As Integer
        ' The dump covers indices 0 to Send_Buffer(1) + 2, i.e. length + 3 bytes. Send_Buffer must
        ' hold at least that many.
        For index2 = 0 To Send_Buffer(1) + 2
            ' Each byte becomes two uppercase hex digits, so 10 becomes "0A".
            st = st & Convert.ToString(Send_Buffer(index2), 16).PadLeft(2, "0"c).ToUpper
        Next

        ' Shows the outgoing frame on the default Debug form instance.
        My.Forms.Debug.TextBox_ReaderSim_DataFromHost.Text = st
        If Port.PortName.StartsWith("COM") And IsNumeric(Mid(Port.PortName, 4)) Then
            If Not Port.IsOpen Then
                Try
                    Port.Open()
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            End If
            If Port.IsOpen() Then
                Send_Receive_Bin_COM = True
                Try
                    Port.DiscardInBuffer()

                Catch wx As Exception
                    MsgBox("COM port exception!")
                    Try
                        Port.Close()
                    Catch ey As Exception
                        MsgBox("COM Port Close failed!")
                    End Try

                    Send_Receive_Bin_COM = False
                    Exit Function
                End Try

                'Enable write timeout to prevent application blocking in write operation
                Port.WriteTimeout = 200
                'Write string to COM port - to be read by the next device (reader or AIM_log)
                'and expect reply (Chars_expected)
                'MRII AND READER are forced to read and reply to every command before the next command is send to the reader
                If Send_Buffer(0) = 17 Or Send_Buffer(0) = 19 Then
                    ' A first byte of 17 or 19 is written as a single byte, and the BytesToWrite
                    ' argument is overwritten either way.
                    BytesToWrite = 1
                Else
                    ' Otherwise the whole frame goes out, length byte plus 3, so 4 sends 7 bytes.
                    BytesToWrite = Send_Buffer(1) + 3
                End If
                Try

                    Port.Write(Send_Buffer, 0, BytesToWrite)
                Catch ex As TimeoutException
                    MsgBox("Timout during write to COM port!")
                    Try
                        Port.Close()
                    Catch ex1 As Exception
                        MsgBox("COM Port Close failed!")
                    End Try

                    Send_Receive_Bin_COM = False
                    Exit Function

                End Try

                'Take time if timeout occurs
                If Event_occured = False Then
                    BytesReceived = 0
                    Timer_Start = Now
                    Timeout_Timer = Timer_Start.AddMilliseconds(Receive_Delay + 1000)
                    Do
                        ' The byte count is taken once and used for the Read. Receive_Buffer must
                        ' already be large enough for the whole reply at offset BytesReceived,
                        ' otherwise Read throws and the catch below closes the port and returns
                        ' False.
                        BytesReadCount = Port.BytesToRead
                        If Port.BytesToRead > 0 Then

                            Try
                                Port.Read(Receive_Buffer, BytesReceived, BytesReadCount)
                            Catch ex As Exception
                                MsgBox("Exception during read from COM port!")
                                Try
                                    Port.Close()
                                Catch ex2 As Exception
                                    MsgBox("COM Port Close failed!")
                                End Try

                                Send_Receive_Bin_COM = False
                                Exit Function
                            End Try
                            BytesReceived += BytesReadCount

                            ' A first byte of 1 marks a frame whose second byte is its length, and
                            ' the loop stops once length + 3 bytes are in. Until then
                            ' Expect_DataLength is 0, so any 3 bytes end the loop. A length byte
                            ' of 4 waits for 7 bytes.
                            If Receive_Buffer(0) = 1 Then
                                Expect_DataLength = Receive_Buffer(1)
                            End If

                        End If

                        Timer_Start = Now
                    Loop Until (Timer_Start.Ticks > Timeout_Timer.Ticks) Or (BytesReceived >= (Expect_DataLength + 3))

                End If

                Try
                Catch ex1 As Exception
                    MsgBox(ex1.Message)
                End Try

                Return True
            Else
                MsgBox("Can not open COM Port!")
                Return False
            End If
        Else
            MsgBox("No valid COM Port selected!")
            Return False
        End If
    End Function
    '------------------------------------------------------------------------------------------------------------------------------
    'Headline   :       Public Function Send_Receive_Bin_COM_Script(ByVal Send_Buffer() As Byte, ByVal BytesToWrite As Integer, ByVal Receive_Delay As Single, ByRef Receive_Buffer() As Byte) As Boolean
    '
    'Function   :       Send binary data to host via COM port
    '
    'Parameters :       Send_Buffer :       Command to be send
    '                   BytesToWrite        Amount of data to be send
    '                   Receive_Delay       Time the routine will wait for the expected data
    '                   Receive_Buffer      Data received from reader
    '
    '-------------------------------------------------------------------------------------------------------------------------------
    Public Function Send_Receive_Bin_COM_Script(ByVal Send_Buffer() As Byte, ByVal BytesToWrite As Integer, ByVal Receive_Delay As Single, ByRef Receive_Buffer() As Byte) As Boolean
        Dim Expect_DataLength As Integer
        Dim BytesReceived As Int32
        Dim Timeout_Timer As Date
        Dim Timer_Start As Date
        Dim Event_occured As Boolean = False
        Dim BytesReadCount As Object
        BytesReceived = 0
        If Port.PortName.StartsWith("COM") And IsNumeric(Mid(Port.PortName, 4)) Then
            If Not Port.IsOpen Then
                Try
                    Port.Open()
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            End If
            If Port.IsOpen() Then
                Send_Receive_Bin_COM_Script = True
                Try
                    Port.DiscardInBuffer()
                Catch ex1 As Exception
                    MsgBox("COM port exception!")
                    Try
                        Port.Close()
                    Catch ex As Exception
                        MsgBox("COM Port Close failed!")
                    End Try
                    Send_Receive_Bin_COM_Script = False
                    Exit Function
                End Try

                'Enable write timeout to prevent application blocking in write operation
                Port.WriteTimeout = 200
                'Write string to COM port - to be read by the next device (reader or AIM_log)
                'and expect reply (Chars_expected)
                'MRII AND READER are forced to read and reply to every command before the next command is send to the reader
                Try
                    ' Writes exactly BytesToWrite bytes as passed in, with no frame length
                    ' recalculation and no debug display.
                    Port.Write(Send_Buffer, 0, BytesToWrite)
                Catch ex As TimeoutException
                    MsgBox("Timout during write to COM port!")
                    Try
                        Port.Close()
                    Catch ex1 As Exception
                        MsgBox("COM Port Close failed!")
                    End Try
                    Send_Receive_Bin_COM_Script = False
                    Exit Function

                End Try

                'Take time if timeout occurs
                If Event_occured = False Then
                    BytesReceived = 0
                    Timer_Start = Now
                    Timeout_Timer = Timer_Start.AddMilliseconds(Receive_Delay + 1000)
                    Do
                        BytesReadCount = Port.BytesToRead
                        If Port.BytesToRead > 0 Then
                            Try
                                Port.Read(Receive_Buffer, BytesReceived, BytesReadCount)
                            Catch ex5 As Exception
                                MsgBox("Exception during read from COM port!")
                                Try
                                    Port.Close()
                                Catch ex6 As Exception
                                    MsgBox("COM Port Close failed!")
                                End Try
                                Send_Receive_Bin_COM_Script = False
                                Exit Function
                            End Try
                            BytesReceived += BytesReadCount
                            If Receive_Buffer(0) = 1 Then
                                Expect_DataLength = Receive_Buffer(1)
                            End If
                        End If
                        Timer_Start = Now
                    Loop Until (Timer_Start.Ticks > Timeout_Timer.Ticks) Or (BytesReceived >= (Expect_DataLength + 3))
                    If BytesReceived = 0 Then
                        ' Without any reply, the first byte is zeroed so a leading 1 left from an
                        ' earlier reply is not taken as a new frame.
                        Receive_Buffer(0) = 0
                    End If
                End If
                Try
                Catch ex2 As Exception
                    MsgBox(ex2.Message)
                End Try
                Return True
            Else
                MsgBox("Can not open COM Port!")
                Return False
            End If
        Else
            MsgBox("No valid COM Port selected!")
            Return False
        End If
    End Function
    '------------------------------------------------------------------------------------------------------------------------------
    Public Function Receive_Bin_COM(ByRef Receive_Buffer() As Byte) As Boolean
        Dim Expect_DataLength As Integer
        Dim BytesReceived As Int32
        Dim Event_occured As Boolean = False
        Dim BytesReadCount As Object
        BytesReceived = 0

        If Port.PortName.StartsWith("COM") And IsNumeric(Mid(Port.PortName, 4)) Then
            If Not Port.IsOpen Then
                Try
                    Port.Open()
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            End If
            If Port.IsOpen() Then
                Receive_Bin_COM = True
                BytesReceived = 0
                ' Fixed 500 ms window. Nothing is written and the input buffer is not discarded,
                ' so bytes already waiting count toward the frame.
                Dim time As Date = Now.AddMilliseconds(500)
                Do
                    BytesReadCount = Port.BytesToRead

                    If Port.BytesToRead > 0 Then
                        Try
                            Port.Read(Receive_Buffer, BytesReceived, BytesReadCount)
                        Catch ex As Exception
                            MsgBox("Exception during read from COM port!")
                            Try
                                Port.Close()
                            Catch ex2 As Exception
                                MsgBox("COM Port Close failed!")
                            End Try

                            Receive_Bin_COM = False
                            Exit Function
                        End Try
                        BytesReceived += BytesReadCount

                        If Receive_Buffer(0) = 1 Then
                            Expect_DataLength = Receive_Buffer(1)
                        End If

                    End If
                    ' Event_occured is True while still inside the window. False after the loop
                    ' means the window ran out.
                    Event_occured = Now.Ticks <= time.Ticks
                Loop While (Event_occured = True) And (BytesReceived < (Expect_DataLength + 3))
                Try
                    Port.Close()
                Catch ex1 As Exception
                    MsgBox(ex1.Message)
                End Try
                ' Timeout is reported as False even if part of a frame arrived.
                If Event_occured = False Then
                    Return False
                End If

            Else
                MsgBox("Can not open COM Port!")
                Return False
            End If

            Try
                Port.Close()
            Catch ex1 As Exception

                MsgBox(ex1.Message)
            End Try

            Return True


        Else

            MsgBox("No valid COM Port selected!")
            Return False
        End If
    End Function
    ''' <summary>
    ''' Untyped property. The value is converted to the SerialPort type by late binding.
    ''' </summary>
    Public Property PortName()
        Get
            Return Port.PortName
        End Get
        Set(ByVal value)
            Port.PortName = value
        End Set
    End Property
    Public Property Baudrate()
        Get
            Return Port.BaudRate
        End Get
        Set(ByVal value)
            ' A list entry such as "9600" converts to the integer 9600.
            Port.BaudRate = value
        End Set
    End Property
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub CB_Comport_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CB_Comport.SelectedIndexChanged
        ' SerialPort refuses a PortName change while open, so the port is closed before the new
        ' name is set.
        If Port.IsOpen Then
            Port.Close()
        End If
        If Len(CB_Comport.Text) > 0 Then
            Dim com_port As String = ""
            ' Takes five characters from the last "COM" in the entry, so both a plain name and a
            ' description ending in "(COM3)" work. "USB Serial Port (COM3)" gives "COM3)", which
            ' the next check trims to "COM3". "…(COM12)" gives "COM12" as it is.
            com_port = Mid(CB_Comport.Text, InStrRev(CB_Comport.Text, "COM"), 5)
            If Not IsNumeric(Mid(com_port, 5, 1)) Then
                com_port = Mid(com_port, 1, 4)
            End If
            PortName = com_port
            ' Makes sure the key exists before the chosen port name is stored under the current
            ' user.
            My.Computer.Registry.CurrentUser.CreateSubKey("Software\Microreader_MRD2").Close()
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microreader_MRD2", "Port", PortName)
        End If
    End Sub

    Private Sub CB_Baudrate_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CB_Baudrate.SelectedIndexChanged
        Baudrate = CB_Baudrate.Text
    End Sub

    ''' <summary>
    ''' The port list is rebuilt on every click, so ports plugged in later show up.
    ''' </summary>
    Private Sub CB_Comport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CB_Comport.Click
        Dim devices As New Dictionary(Of String, String) ' device list as dictionary <comX,device>
        Dim myListView As New ListView ' Listview can handle columns
        Dim myComPort() As String
        Dim portsfound As Boolean = False
        Dim mySearch As Management.ManagementObjectSearcher ' Search for win32pnpidentity
        Dim myManagement As Management.ManagementObjectCollection
        Dim myRecord As Management.ManagementObject
        Dim myName As String
        Dim myPort As String
        Dim ctr As Integer
        Dim COM As String
        Dim Device As String = ""
        Dim NewCOM As String

        Me.Cursor = Cursors.WaitCursor
        myComPort = IO.Ports.SerialPort.GetPortNames ' All Windows COM Ports

        ' Determine if User wants to display Port Description
        If CHKB_DisplayPortDescription.Checked = True Then
            Try
                ' Get all winconfigured COM & LPT Ports (e.g. USB)
                mySearch = New Management.ManagementObjectSearcher("Select * from Win32_PnPEntity Where ClassGuid='{4D36E978-E325-11CE-BFC1-08002BE10318}'")
                myManagement = mySearch.Get
            Catch ex As Exception
                ' portsfound set here means the query failed; the list is then left unchanged.
                portsfound = True
                MessageBox.Show("Can not display port descriptions." & Chr(13) & _
                                "Check if service ""Windows Management Instrumentation"" is running," & Chr(13) & _
                                "or try to remove the checkmark at ""Display Port Description""")
            End Try

            If portsfound = False Then
                For Each myRecord In myManagement
                    myName = myRecord("Name")
                    For Each myPort In myComPort 'Get all ComPorts that are windows configured LPT&COM (e.g. USB)
                        ' Matches descriptions ending in the port name in brackets, e.g. "USB
                        ' Serial Device (COM4)". Ports without such a description are not listed.
                        If myName.EndsWith(String.Format("({0})", myPort)) Then
                            Try
                                ' A second description for the same port throws on Add and is
                                ' ignored, so the first one kept wins.
                                devices.Add(myPort, myName) ' Add com-port, com-port description to List
                            Catch ex1 As Exception

                            End Try
                        End If
                    Next
                Next

                'Show the devices by adding the port description to the list

                CB_Comport.Items.Clear()
                ' Walking 1 to 99 puts the ports in numeric order, COM9 before COM10. Numbers
                ' above 99 are not listed.
                For ctr = 1 To 99 ' ComPortNumbers from 1 to 99 possible
                    ' Str adds a leading space for the sign, which LTrim removes, so 5 gives
                    ' "COM5".
                    COM = "COM" & LTrim(Str(ctr))
                    If devices.TryGetValue(COM, Device) Then
                        CB_Comport.Items.Add(Device)
                    End If
                Next
                Me.Cursor = Cursors.Default
            End If
        Else
            CB_Comport.Items.Clear()
            ' Same numeric ordering, listing plain port names only.
            For ctr = 1 To 99 ' ComPortNumbers from 1 to 99 possible
                COM = "COM" & LTrim(Str(ctr))

                For Each NewCOM In myComPort
                    If NewCOM = COM Then
                        CB_Comport.Items.Add(NewCOM)
                    End If
                Next
            Next
        End If
        Me.Cursor = Cursors.Default
        Exit Sub
    End Sub
End Class
