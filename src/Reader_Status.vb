Option Explicit On
Module Reader_Status
    ' --------------------------------------------------- Get_Firmware_Version ---------------------------------------------------
    ' Asks the reader for its firmware version
    '
    ' Input:        ---
    ' Output:       Result As Object: [string] version high and low byte as 4 hex digits
    '               [string] "COM Error", if COM error
    ' ----------------------------------------------------------------------------------------------------------------------------

    Public Sub Get_Firmware_Version(ByRef Result As Object)
        ' Send_Receive_Setup_Command fills Answer with either the answer frame in hex or an error
        ' text. Only the frame is ever used here.
        Dim Answer As String = ""
        ' The last command byte is the XOR of all bytes after the leading 01: 02 Xor 83 Xor 00 =
        ' 81. Changing any other byte means recomputing this one by the same rule that CheckBCC
        ' applies to answers. The second byte also sets how many bytes are sent: 02 + 3 = 5.
        Dim Setup_Command() As Byte = New Byte() {&H1, &H2, &H83, &H0, &H81}
        ' Is there a communication failure?
        If Not Send_Receive_Setup_Command(Setup_Command, Answer) Then
            ' No: check that the answer structure is fine
            If Len(Answer) = 10 Then
                ' Yes: assemble version high en version low number
                Result = Mid$(Answer, 5, 2) & Mid$(Answer, 7, 2)
            Else
                ' The placeholder has four characters, the same length as a valid result, but no
                ' hex digits, so GenStr_Firmware_Version shows it as a Length Error.
                Result = "----"
            End If
        Else
            ' Any failure inside Send_Receive_Setup_Command lands here, including a bad start byte
            ' or checksum, not only a port error.
            Result = "COM Error"
        End If
    End Sub
    ' --------------------------------------------- GenStr_Firmware_Version ---------------------------------------------

    Public Sub GenStr_Firmware_Version(ByRef Result As Object, ByRef Resultstring As Object)
        ' A "COM Error" result has 9 characters, so it takes the "Length Error" branch.
        If Len(Result) = 4 And Utility.IsHexStr(Result) Then
            Resultstring = "Firmware Version:        " & vbTab
            ' Each byte is shown in decimal, so "010A" gives "V1.10".
            Resultstring += "V" & CLng("&h" & Mid$(CStr(Result), 1, 2)) & "." & CLng("&h" & Mid$(CStr(Result), 3, 2))
        Else
            Resultstring = "Length Error"
        End If
    End Sub
    ' --------------------------------------------------- Get_Protocol_Version ---------------------------------------------------
    ' Asks the reader for its protocol version
    '
    ' Input:        ---
    ' Output:       Result As Object: [string] version high and low byte as 4 hex digits
    '               [string] "COM Error", if COM error
    ' ----------------------------------------------------------------------------------------------------------------------------

    Public Sub Get_Protocol_Version(ByRef Result As Object)
        Dim Answer As String = ""
        ' 02 Xor 83 Xor 01 = 80.
        Dim Setup_Command() As Byte = New Byte() {&H1, &H2, &H83, &H1, &H80}

        ' Is there a communication failure?
        If Not Send_Receive_Setup_Command(Setup_Command, Answer) Then
            ' No: check that the answer structure is fine
            If Len(Answer) = 10 Then
                ' Yes: assemble version high en version low number
                Result = Mid$(Answer, 5, 2) & Mid$(Answer, 7, 2)
            Else
                Result = "----"
            End If
        Else
            Result = "COM Error"
        End If
    End Sub

    ' --------------------------------------------- GenStr_Protocol_Version ---------------------------------------------

    Public Sub GenStr_Protocol_Version(ByRef Result As Object, ByRef Resultstring As Object)
        If Len(Result) = 4 And Utility.IsHexStr(Result) Then
            Resultstring = "Protocol Version:        " & vbTab
            Resultstring += "V" & CLng("&h" & Mid$(CStr(Result), 1, 2)) & "." & CLng("&h" & Mid$(CStr(Result), 3, 2))
        Else
            Resultstring = "Length Error"
        End If
    End Sub

    ' ---------------------------------------------------- Get_HW_Type -----------------------------------------------------
    ' Asks the reader for its hardware type
    '
    ' Input:        ---
    ' Output:       Result As Object: [string] type high and low byte as 4 hex digits
    '               [string] "COM Error", if COM error
    ' ----------------------------------------------------------------------------------------------------------------------------
    Public Sub Get_HW_Type(ByRef Result As Object)
        Dim Answer As String = ""
        ' 02 Xor 83 Xor 02 = 83.
        Dim Setup_Command() As Byte = New Byte() {&H1, &H2, &H83, &H2, &H83}

        ' Is there a communication failure?
        If Not Send_Receive_Setup_Command(Setup_Command, Answer) Then
            ' No: check that the answer structure is fine
            If Len(Answer) = 10 Then
                ' Yes: assemble version high en version low number
                Result = Mid$(Answer, 5, 2) & Mid$(Answer, 7, 2)
            Else
                Result = "----"
            End If
        Else
            Result = "COM Error"
        End If
    End Sub

    ' ----------------------------------------------- GenStr_HW_Type --------------------------------------------------------

    Public Sub GenStr_HW_Type(ByRef Result As Object, ByRef Resultstring As Object)
        If Len(Result) = 4 And Utility.IsHexStr(Result) Then
            Resultstring = "Hardware_Type:        " & vbTab
            Resultstring += "V" & CLng("&h" & Mid$(CStr(Result), 1, 2)) & "." & CLng("&h" & Mid$(CStr(Result), 3, 2))
        Else
            Resultstring = "Length Error"
        End If
    End Sub

    ' ------------------------------------------------- Get_Serialnumber ---------------------------------------------------
    ' Asks the reader for the serialnumber
    '
    ' Input:        ---
    ' Output:       Result As Object: [string] 16 hex digits
    '               [string] "COM Error", if COM error
    ' ----------------------------------------------------------------------------------------------------------------------------
    Public Sub Get_Serialnumber(ByRef Result As Object)
        Dim Answer As String = ""
        ' 02 Xor 83 Xor 03 = 82.
        Dim Setup_Command() As Byte = New Byte() {&H1, &H2, &H83, &H3, &H82}

        ' Is there a communication failure?
        If Not Send_Receive_Setup_Command(Setup_Command, Answer) Then
            ' No: check that the answer structure is fine
            If Len(Answer) = 22 Then
                ' Yes: extract the answer data
                Result = Mid$(Answer, 5, 4) & Mid$(Answer, 9, 4) & Mid$(Answer, 13, 4) & Mid$(Answer, 17, 4)
            Else
                Result = "----------------"
            End If
        Else
            Result = "COM Error"
        End If
    End Sub

    ' ------------------------------------------------ GenStr_Serialnumber --------------------------------------------------------

    Public Sub GenStr_Serialnumber(ByRef Result As Object, ByRef Resultstring As Object)
        ' The "----------------" placeholder has 16 characters, so it passes this check and is
        ' shown as dashes in the grouped form.
        If Len(Result) = 16 Then
            Resultstring = "Serial Number:           " & vbTab
            ' Four groups of four digits: "0123456789ABCDEF" gives "0123 - 4567 - 89AB - CDEF".
            Resultstring += Mid$(CStr(Result), 1, 4) & " - " & Mid$(CStr(Result), 5, 4) & " - " & Mid$(CStr(Result), 9, 4) & " - " & Mid$(CStr(Result), 13, 4)
        Else
            Resultstring = "Length Error"
        End If
    End Sub


    ' ------------------------------------------------- Get_PWM_Timing ---------------------------------------------------
    ' Asks the reader for the PWM timing
    '
    ' Input:        ---
    ' Output:       Result As Object: [string] "0578055000950155"
    '               [string] "COM Error", if COM error
    ' ----------------------------------------------------------------------------------------------------------------------------
    Public Sub Get_PWM_Timing(ByRef Result As Object)

        Dim Answer As String = ""
        Dim Setup_Command() As Byte = New Byte() {&H1, &H2, &H83, &H4, &H85}

        ' Is there a communication failure?
        If Not Send_Receive_Setup_Command(Setup_Command, Answer) Then
            ' No: check that the answer structure is fine
            If Len(Answer) = 22 Then
                ' Yes: extract the answer data
                Result = Mid$(Answer, 5, 4) & Mid$(Answer, 9, 4) & Mid$(Answer, 13, 4) & Mid$(Answer, 17, 4)
            Else
                Result = "----------------"
            End If
        Else
            Result = "COM Error"
        End If
    End Sub

    ' ------------------------------------------------ GenStr_PWM_Timing --------------------------------------------------------

    Public Sub GenStr_PWM_Timing(ByRef Result As Object, ByRef Resultstring As Object)
        ' Result is expected as four 16-bit values of four hex digits each.
        If Len(Result) = 16 And Utility.IsHexStr(Result) Then
            Resultstring = "PWM (Automotive) Timing: " & vbTab
            ' Each group is shown in decimal microseconds. "0578055000950155" gives toffL 1400,
            ' tonL 1360, toffH 149 and tonH 341. Four hex digits reach at most 65535.
            Resultstring += "toffL: " & CLng("&h" & Mid$(CStr(Result), 1, 4)) & "µs; " & _
                            "tonL: " & CLng("&h" & Mid$(CStr(Result), 5, 4)) & "µs; " & _
                            "toffH: " & CLng("&h" & Mid$(CStr(Result), 9, 4)) & "µs; " & _
                            "tonH: " & CLng("&h" & Mid$(CStr(Result), 13, 4)) & "µs"
        Else
            Resultstring = "Length Error"
        End If
    End Sub

    ' ------------------------------------------------- Get_PWM_RW_Timing ---------------------------------------------------
    ' Asks the reader for the PWM RW timing
    '
    ' Input:        ---
    ' Output:       Result As Object: [string] "0578055000950155"
    '               [string] "COM Error", if COM error
    ' ----------------------------------------------------------------------------------------------------------------------------
    Public Sub Get_PWM_RW_Timing(ByRef Result As Object)
        Dim Answer As String = ""
        Dim Setup_Command() As Byte = New Byte() {&H1, &H2, &H83, &H6, &H87}

        ' Is there a communication failure?
        If Not Send_Receive_Setup_Command(Setup_Command, Answer) Then
            ' No: check that the answer structure is fine
            If Len(Answer) = 22 Then
                ' Yes: extract the answer data
                Result = Mid$(Answer, 5, 4) & Mid$(Answer, 9, 4) & Mid$(Answer, 13, 4) & Mid$(Answer, 17, 4)
            Else
                Result = "----------------"
            End If
        Else
            Result = "COM Error"
        End If
    End Sub

    ' ------------------------------------------------ GenStr_PWM_RW_Timing --------------------------------------------------------

    Public Sub GenStr_PWM_RW_Timing(ByRef Result As Object, ByRef Resultstring As Object)
        If Len(Result) = 16 And Utility.IsHexStr(Result) Then
            Resultstring = "PWM RW MPT Timing:       " & vbTab
            ' Same layout and conversion as the PWM timing line above.
            Resultstring += "toffL: " & CLng("&h" & Mid$(CStr(Result), 1, 4)) & "µs; " & _
                            "tonL: " & CLng("&h" & Mid$(CStr(Result), 5, 4)) & "µs; " & _
                            "toffH: " & CLng("&h" & Mid$(CStr(Result), 9, 4)) & "µs; " & _
                            "tonH: " & CLng("&h" & Mid$(CStr(Result), 13, 4)) & "µs"
        Else
            Resultstring = "Length Error"
        End If
    End Sub

    ' ------------------------------------------------- Get_PPM_Timing ---------------------------------------------------
    ' Asks the reader for the PPM timing
    '
    ' Input:        ---
    ' Output:       Result As Object: [string] "0578055000950155"
    '               [string] "COM Error", if COM error
    ' ----------------------------------------------------------------------------------------------------------------------------
    Public Sub Get_PPM_Timing(ByRef Result As Object)
        Dim Answer As String = ""
        Dim Setup_Command() As Byte = New Byte() {&H1, &H2, &H83, &H8, &H89}

        ' Is there a communication failure?
        If Not Send_Receive_Setup_Command(Setup_Command, Answer) Then
            ' No: check that the answer structure is fine
            If Len(Answer) = 22 Then
                ' Yes: extract the answer data
                Result = Mid$(Answer, 5, 4) & Mid$(Answer, 9, 4) & Mid$(Answer, 13, 4) & Mid$(Answer, 17, 4)
            Else
                Result = "----------------"
            End If
        Else
            Result = "COM Error"
        End If
    End Sub

    ' ------------------------------------------------ GenStr_PPM_Timing --------------------------------------------------------

    Public Sub GenStr_PPM_Timing(ByRef Result As Object, ByRef Resultstring As Object)
        If Len(Result) = 16 And Utility.IsHexStr(Result) Then
            Resultstring = "PPM Timing:              " & vbTab
            ' Same layout and conversion as the PWM timing line above.
            Resultstring += "toffL: " & CLng("&h" & Mid$(CStr(Result), 1, 4)) & "µs; " & _
                            "tonL: " & CLng("&h" & Mid$(CStr(Result), 5, 4)) & "µs; " & _
                            "toffH: " & CLng("&h" & Mid$(CStr(Result), 9, 4)) & "µs; " & _
                            "tonH: " & CLng("&h" & Mid$(CStr(Result), 13, 4)) & "µs"
        Else
            Resultstring = "Length Error"
        End If
    End Sub

    ' ------------------------------------------------ Get_BLC_HDXplus_Timing-------------------------------------------------------
    ' Asks the reader for the BLC HDX+ timing
    '
    ' Input:        ---
    ' Output:       Result As Object: [string] 32 hex digits
    '               [string] "COM Error", if COM error
    ' ----------------------------------------------------------------------------------------------------------------------------
    Public Sub Get_BLC_HDXplus_Timing(ByRef Result As Object)
        Dim Answer As String = ""
        ' 02 Xor 83 Xor 0A = 8B.
        Dim Setup_Command() As Byte = New Byte() {&H1, &H2, &H83, &HA, &H8B}

        ' Is there a communication failure?
        If Not Send_Receive_Setup_Command(Setup_Command, Answer) Then
            ' No: check that the answer structure is fine
            If Len(Answer) = 38 Then
                ' Yes: extract the answer data
                Result = Mid$(Answer, 5, 4) & Mid$(Answer, 9, 4) & Mid$(Answer, 13, 4) & Mid$(Answer, 17, 4) & Mid$(Answer, 21, 4) & Mid$(Answer, 25, 4) & Mid$(Answer, 29, 4) & Mid$(Answer, 33, 4)
            Else
                Result = "--------------------------------"
            End If
        Else
            Result = "COM Error"
        End If
    End Sub

    ' ------------------------------------------------ GenStr_BLC_HDXplus_Timing --------------------------------------------------------

    Public Sub GenStr_BLC_HDXplus_Timing(ByRef Result As Object, ByRef Resultstring As Object)
        If Len(Result) = 32 And Utility.IsHexStr(Result) Then
            Resultstring = "BLC (HDX+) Timing:       " & vbTab
            ' Same four-digit grouping as the PWM lines, with eight values in this order: SOF, low
            ' bit, high bit and EOF, each off then on.
            Resultstring += "SOFoff: " & CLng("&h" & Mid$(CStr(Result), 1, 4)) & "µs; " & _
                "SOFon: " & CLng("&h" & Mid$(CStr(Result), 5, 4)) & "µs; " & _
                "toffL: " & CLng("&h" & Mid$(CStr(Result), 9, 4)) & "µs; " & _
                "tonL: " & CLng("&h" & Mid$(CStr(Result), 13, 4)) & "µs; " & _
                "toffH: " & CLng("&h" & Mid$(CStr(Result), 17, 4)) & "µs; " & _
                "tonH: " & CLng("&h" & Mid$(CStr(Result), 21, 4)) & "µs; " & _
                "EOFoff: " & CLng("&h" & Mid$(CStr(Result), 25, 4)) & "µs; " & _
                "EOFon: " & CLng("&h" & Mid$(CStr(Result), 29, 4)) & "µs"
        Else
            Resultstring = "Length Error"
        End If
    End Sub

    ' ------------------------------------------------ Get_BLC_Auto_Timing------------------------------------------------------
    ' Asks the reader for the BLC automotive timing
    '
    ' Input:        ---
    ' Output:       Result As Object: [string] 32 hex digits
    '               [string] "COM Error", if COM error
    ' ----------------------------------------------------------------------------------------------------------------------------
    Public Sub Get_BLC_Auto_Timing(ByRef Result As Object)
        Dim Answer As String = ""
        Dim Setup_Command() As Byte = New Byte() {&H1, &H2, &H83, &HC, &H8D}

        ' Is there a communication failure?
        If Not Send_Receive_Setup_Command(Setup_Command, Answer) Then
            ' No: check that the answer structure is fine
            If Len(Answer) = 38 Then
                ' Yes: extract the answer data
                Result = Mid$(Answer, 5, 4) & Mid$(Answer, 9, 4) & Mid$(Answer, 13, 4) & Mid$(Answer, 17, 4) & Mid$(Answer, 21, 4) & Mid$(Answer, 25, 4) & Mid$(Answer, 29, 4) & Mid$(Answer, 33, 4)
            Else
                Result = "--------------------------------"
            End If
        Else
            Result = "COM Error"
        End If
    End Sub
    ' ------------------------------------------------ GenStr_BLC_Auto_Timing --------------------------------------------------------

    Public Sub GenStr_BLC_Auto_Timing(ByRef Result As Object, ByRef Resultstring As Object)
        If Len(Result) = 32 And Utility.IsHexStr(Result) Then
            Resultstring = "BLC (Automotive) Timing: " & vbTab
            ' Same layout and conversion as the HDX+ line above.
            Resultstring += "SOFoff: " & CLng("&h" & Mid$(CStr(Result), 1, 4)) & "µs; " & _
                "SOFon: " & CLng("&h" & Mid$(CStr(Result), 5, 4)) & "µs; " & _
                "toffL: " & CLng("&h" & Mid$(CStr(Result), 9, 4)) & "µs; " & _
                "tonL: " & CLng("&h" & Mid$(CStr(Result), 13, 4)) & "µs; " & _
                "toffH: " & CLng("&h" & Mid$(CStr(Result), 17, 4)) & "µs; " & _
                "tonH: " & CLng("&h" & Mid$(CStr(Result), 21, 4)) & "µs; " & _
                "EOFoff: " & CLng("&h" & Mid$(CStr(Result), 25, 4)) & "µs; " & _
                "EOFon: " & CLng("&h" & Mid$(CStr(Result), 29, 4)) & "µs"
        Else
            Resultstring = "Length Error"
        End If
    End Sub

    ' ---------------------------------------------- Get_Duration_Powerburst1 --------------------------------------------------
    ' Asks the reader for the duration Powerburst 1
    '
    ' Input:        ---
    ' Output:       Result As Object: [string] 4 hex digits
    '               [string] "COM Error", if COM error
    ' ----------------------------------------------------------------------------------------------------------------------------
    Public Sub Get_Duration_Powerburst1(ByRef Result As Object)
        Dim Answer As String = ""
        ' The answer is 10 hex digits. Unlike the version queries, its two data bytes are kept as
        ' one 16-bit value and not as a high/low pair.
        Dim Setup_Command() As Byte = New Byte() {&H1, &H2, &H83, &H11, &H90}

        ' Is there a communication failure?
        If Not Send_Receive_Setup_Command(Setup_Command, Answer) Then
            ' No: check that the answer structure is fine
            If Len(Answer) = 10 Then
                ' Yes: extract the answer data
                Result = Mid$(Answer, 5, 4)
            Else
                Result = "----"
            End If
        Else
            Result = "COM Error"
        End If
    End Sub

    ' ---------------------------------------------- GenStr_Duration_Powerburst1 ---------------------------------------------

    Public Sub GenStr_Duration_Powerburst1(ByRef Result As Object, ByRef Resultstring As Object)
        If Len(Result) = 4 And Utility.IsHexStr(Result) Then
            Resultstring = "Duration Power Burst 1:  " & vbTab
            ' The value is in milliseconds, up to 65535: "03E8" gives 1000 ms.
            Resultstring += CLng("&h" & Mid$(CStr(Result), 1, 4)) & "ms "
        Else
            Resultstring = "Length Error"
        End If
    End Sub

    ' ---------------------------------------------- Get_Duration_Powerburst2 --------------------------------------------------
    ' Asks the reader for the duration Powerburst 2
    '
    ' Input:        ---
    ' Output:       Result As Object: [string] 4 hex digits
    '               [string] "COM Error", if COM error
    ' ----------------------------------------------------------------------------------------------------------------------------
    Public Sub Get_Duration_Powerburst2(ByRef Result As Object)
        Dim Answer As String = ""
        Dim Setup_Command() As Byte = New Byte() {&H1, &H2, &H83, &H13, &H92}

        ' Is there a communication failure?
        If Not Send_Receive_Setup_Command(Setup_Command, Answer) Then
            ' No: check that the answer structure is fine
            If Len(Answer) = 10 Then
                ' Yes: extract the answer data
                Result = Mid$(Answer, 5, 4)
            Else
                Result = "----"
            End If
        Else
            Result = "COM Error"
        End If
    End Sub

    ' ---------------------------------------------- GenStr_Duration_Powerburst2 ---------------------------------------------

    Public Sub GenStr_Duration_Powerburst2(ByRef Result As Object, ByRef Resultstring As Object)
        If Len(Result) = 4 And Utility.IsHexStr(Result) Then
            Resultstring = "Duration Power Burst 2:  " & vbTab
            Resultstring += CLng("&h" & Mid$(CStr(Result), 1, 4)) & "ms "
        Else
            Resultstring = "Length Error"
        End If
    End Sub

    ' ------------------------------------------------- Get_Downlink_CRC_HDXplus ---------------------------------------------------
    ' Asks the reader if the downlink CRC for HDX+ is turned on or off
    '
    ' Input:        ---
    ' Output:       Result As Object: [string] "00" or "01"
    '               [string] "COM Error", if COM error
    ' ----------------------------------------------------------------------------------------------------------------------------
    Public Sub Get_Downlink_CRC_HDXplus(ByRef Result As Object)
        ' The answer to this query is 8 hex digits, which is 4 bytes: start, length, one data byte
        ' and BCC. Result keeps that one byte.
        Dim Answer As String = ""
        ' Commands with length byte 03 carry FF before the BCC, and the FF is part of the XOR: 03
        ' Xor 83 Xor 20 Xor FF = 5F. Six bytes are sent.
        Dim Setup_Command() As Byte = New Byte() {&H1, &H3, &H83, &H20, &HFF, &H5F}

        ' Is there a communication failure?
        If Not Send_Receive_Setup_Command(Setup_Command, Answer) Then
            ' No: check that the answer structure is fine
            If Len(Answer) = 8 Then
                ' Yes: extract the answer data
                Result = Mid$(Answer, 5, 2)
            Else
                Result = "--"
            End If
        Else
            Result = "COM Error"
        End If
    End Sub

    ''' <summary>
    ''' Turns the two-digit flag into a status line. Only "00" reads Off, and any other two
    ''' characters read On.
    ''' </summary>
    Public Sub GenStr_Downlink_CRC_HDXplus(ByRef Result As Object, ByRef Resultstring As Object)
        If Len(Result) = 2 Then
            Resultstring = "Downlink CRC HDX+:       " & vbTab

            If Mid$(CStr(Result), 1, 2) = "00" Then
                Resultstring = "Downlink CRC HDX+:       " & vbTab
                Resultstring += "Off"
            Else
                Resultstring = "Downlink CRC HDX+:       " & vbTab
                Resultstring += "On"
            End If
        Else
            Resultstring = "Length Error"
        End If
    End Sub

    ' ------------------------------------------------- Get_Uplink_CRC_HDXplus ---------------------------------------------------
    ' Asks the reader if the uplink CRC for HDX+ is turned on or off
    '
    ' Input:        ---
    ' Output:       Result As Object: [string] "00" or "01"
    '               [string] "COM Error", if COM error
    ' ----------------------------------------------------------------------------------------------------------------------------
    Public Sub Get_Uplink_CRC_HDXplus(ByRef Result As Object)
        Dim Answer As String = ""
        Dim Setup_Command() As Byte = New Byte() {&H1, &H3, &H83, &H21, &HFF, &H5E}

        ' Is there a communication failure?
        If Not Send_Receive_Setup_Command(Setup_Command, Answer) Then
            ' No: check that the answer structure is fine
            If Len(Answer) = 8 Then
                ' Yes: extract the answer data
                Result = Mid$(Answer, 5, 2)
            Else
                Result = "--"
            End If
        Else
            Result = "COM Error"
        End If
    End Sub

    ''' <summary>
    ''' Same rule as the downlink line: only "00" reads Off.
    ''' </summary>
    Public Sub GenStr_Uplink_CRC_HDXplus(ByRef Result As Object, ByRef Resultstring As Object)
        If Len(Result) = 2 Then
            Resultstring = "Uplink CRC HDX+:         " & vbTab
            If Mid$(CStr(Result), 1, 2) = "00" Then
                Resultstring += "Off"
            Else
                Resultstring += "On"
            End If
        Else
            Resultstring = "Length Error"
        End If
    End Sub

    ' ------------------------------------------------- Get_Check_MPT_DataBCC_ECM ---------------------------------------------------
    ' Asks the reader if the check MPT data BCC for ECM is turned on or off
    '
    ' Input:        ---
    ' Output:       Result As Object: [string] "00" or "01"
    '               [string] "COM Error", if COM error
    ' ----------------------------------------------------------------------------------------------------------------------------
    Public Sub Get_Check_MPT_DataBCC_ECM(ByRef Result As Object)
        Dim Answer As String = ""
        Dim Setup_Command() As Byte = New Byte() {&H1, &H3, &H83, &H24, &HFF, &H5B}

        ' Is there a communication failure?
        If Not Send_Receive_Setup_Command(Setup_Command, Answer) Then
            ' No: check that the answer structure is fine
            If Len(Answer) = 8 Then
                ' Yes: extract the answer data
                Result = Mid$(Answer, 5, 2)
            Else
                Result = "--"
            End If
        Else
            Result = "COM Error"
        End If
    End Sub

    ''' <summary>
    ''' Same rule: only "00" reads Off, and any other two characters read On.
    ''' </summary>
    Public Sub GenStr_Check_MPT_DataBCC_ECM(ByRef Result As Object, ByRef Resultstring As Object)
        If Len(Result) = 2 Then
            Resultstring = "Check MPT Data BCC:      " & vbTab
            If Mid$(CStr(Result), 1, 2) = "00" Then
                Resultstring += "Off"
            Else
                Resultstring += "On"
            End If
        Else
            Resultstring = "Length Error"
        End If
    End Sub

    ' ------------------------------------------------- Get_Check_RW_DataCRC_ECM ---------------------------------------------------
    ' Asks the reader if the check RW data CRC for ECM is turned on or off
    '
    ' Input:        ---
    ' Output:       Result As Object: [string] "00" or "01"
    '               [string] "COM Error", if COM error
    ' ----------------------------------------------------------------------------------------------------------------------------
    Public Sub Get_Check_RW_DataCRC_ECM(ByRef Result As Object)
        Dim Answer As String = ""
        Dim Setup_Command() As Byte = New Byte() {&H1, &H3, &H83, &H23, &HFF, &H5C}

        ' Is there a communication failure?
        If Not Send_Receive_Setup_Command(Setup_Command, Answer) Then
            ' No: check that the answer structure is fine
            If Len(Answer) = 8 Then
                ' Yes: extract the answer data
                Result = Mid$(Answer, 5, 2)
            Else
                Result = "--"
            End If
        Else
            Result = "COM Error"
        End If
    End Sub

    ''' <summary>
    ''' Same rule: only "00" reads Off, and any other two characters read On.
    ''' </summary>
    Public Sub GenStr_Check_RW_DataCRC_ECM(ByRef Result As Object, ByRef Resultstring As Object)
        If Len(Result) = 2 Then
            Resultstring = "Check RW Data CRC:      " & vbTab
            If Mid$(CStr(Result), 1, 2) = "00" Then
                Resultstring += "Off"
            Else
                Resultstring += "On"
            End If
        Else
            Resultstring = "Length Error"
        End If
    End Sub

    ' ------------------------------------------------- Get_BLC_Auto_SOF_Pattern ---------------------------------------------------
    ' Asks the reader the BLC automotive SOF Pattern
    '
    ' Input:        ---
    ' Output:       Result As Object: [string] "00" to "03"
    '               [string] "COM Error", if COM error
    ' ----------------------------------------------------------------------------------------------------------------------------
    Public Sub Get_BLC_Auto_SOF_Pattern(ByRef Result As Object)
        Dim Answer As String = ""
        Dim Setup_Command() As Byte = New Byte() {&H1, &H3, &H83, &H25, &HFF, &H5A}

        ' Is there a communication failure?
        If Not Send_Receive_Setup_Command(Setup_Command, Answer) Then
            ' No: check that the answer structure is fine
            If Len(Answer) = 8 Then
                ' Yes: extract the answer data
                Result = Mid$(Answer, 5, 2)
            Else
                Result = "--"
            End If
        Else
            Result = "COM Error"
        End If
    End Sub

    ' ---------------------------------------------- GenStr_BLC_Auto_SOF_Pattern ---------------------------------------------

    Public Sub GenStr_BLC_Auto_SOF_Pattern(ByRef Result As Object, ByRef Resultstring As Object)
        If Len(Result) = 2 Then
            Resultstring = "BLC (Auto) SOF Pattern: " & vbTab
            ' Selects on Result itself. Codes 00 to 03 are shown as their two low bits, so 02
            ' reads S10 and 03 reads S11. Anything else, including "--", reads "--".
            Select Case Result
                Case "00"
                    Resultstring += "S00"
                Case "01"
                    Resultstring += "S01"
                Case "02"
                    Resultstring += "S10"
                Case "03"
                    Resultstring += "S11"
                Case Else
                    Resultstring += "--"
            End Select
        Else
            Resultstring = "Length Error"
        End If
    End Sub

    ' ------------------------------------------------- Get_Serial_Port_Speed ---------------------------------------------------
    ' Asks the reader the Serial Port Speed
    '
    ' Input:        ---
    ' Output:       Result As Object: [string] "06"
    '               [string] "COM Error", if COM error
    ' ----------------------------------------------------------------------------------------------------------------------------
    Public Sub Get_Serial_Port_Speed(ByRef Result As Object)
        Dim Answer As String = ""
        Dim Setup_Command() As Byte = New Byte() {&H1, &H3, &H83, &H40, &HFF, &H3F}

        ' Is there a communication failure?
        If Not Send_Receive_Setup_Command(Setup_Command, Answer) Then
            ' No: check that the answer structure is fine
            If Len(Answer) = 8 Then
                ' Yes: extract the answer data
                Result = Mid$(Answer, 5, 2)
            Else
                Result = "--"
            End If
        Else
            Result = "COM Error"
        End If
    End Sub

    ' ---------------------------------------------- GenStr_Serial_Port_Speed ---------------------------------------------

    Public Sub GenStr_Serial_Port_Speed(ByRef Result As Object, ByRef Resultstring As Object)
        If Len(Result) = 2 Then
            Resultstring = "Serial Port Speed:       " & vbTab
            ' Codes 00 and 01 both read 9600 baud, and so does any code outside 00 to 06.
            Select Case Mid$(CStr(Result), 1, 2)
                Case "00"
                    Resultstring += "9600 baud"
                Case "01"
                    Resultstring += "9600 baud"
                Case "02"
                    Resultstring += "14400 baud"
                Case "03"
                    Resultstring += "19200 baud"
                Case "04"
                    Resultstring += "38400 baud"
                Case "05"
                    Resultstring += "57600 baud"
                Case "06"
                    Resultstring += "115200 baud"
                Case Else
                    Resultstring += "9600 baud"
            End Select
        Else
            Resultstring = "Length Error"
            ' Result is ByRef, so a wrong-length value also replaces the caller's Result with "COM
            ' Error".
            Result = "COM Error"
        End If
    End Sub

    ' ------------------------------------------------- Get_OKT_Signal_Timing ---------------------------------------------------
    ' Asks the reader the time of the OKT Signal
    '
    ' Input:        ---
    ' Output:       Result As Object: [string] 2 hex digits
    '               [string] "COM Error", if COM error
    ' ----------------------------------------------------------------------------------------------------------------------------
    Public Sub Get_OKT_Signal_Timing(ByRef Result As Object)
        Dim Answer As String = ""
        Dim Setup_Command() As Byte = New Byte() {&H1, &H3, &H83, &H45, &HFF, &H3A}

        ' Is there a communication failure?
        If Not Send_Receive_Setup_Command(Setup_Command, Answer) Then
            ' No: check that the answer structure is fine
            If Len(Answer) = 8 Then
                Result = Mid$(Answer, 5, 2)  ' Yes: extract the answer data
            Else
                Result = "--"
            End If
        Else
            Result = "COM Error"
        End If
    End Sub

    ' ---------------------------------------------- GenStr_OKT_Signal_Timing ---------------------------------------------

    Public Sub GenStr_OKT_Signal_Timing(ByRef Result As Object, ByRef Resultstring As Object)
        If Len(Result) = 2 And Utility.IsHexStr(Result) Then
            Resultstring = "Duration of OKT Signal:  " & vbTab
            ' One byte in milliseconds, 0 to 255: "FA" gives 250 ms.
            Resultstring += CLng("&h" & Mid$(CStr(Result), 1, 2)) & "ms "
        Else
            Resultstring = "Length Error"
        End If
    End Sub

    ' ------------------------------------------------- Get_STAT_Signal_Mode ---------------------------------------------------
    ' Asks the reader the STAT Signal Mode
    '
    ' Input:        ---
    ' Output:       Result As Object: [string] "00" to "02"
    '               [string] "COM Error", if COM error
    ' ----------------------------------------------------------------------------------------------------------------------------
    Public Sub Get_STAT_Signal_Mode(ByRef Result As Object)
        Dim Answer As String = ""
        Dim Setup_Command() As Byte = New Byte() {&H1, &H3, &H83, &H46, &HFF, &H39}

        ' Is there a communication failure?
        If Not Send_Receive_Setup_Command(Setup_Command, Answer) Then
            ' No: check that the answer structure is fine
            If Len(Answer) = 8 Then
                Result = Mid$(Answer, 5, 2)  ' Yes: extract the answer data
            Else
                Result = "--"
            End If
        Else
            Result = "COM Error"
        End If
    End Sub

    ' ---------------------------------------------- GenStr_STAT_Signal_Mode ---------------------------------------------

    Public Sub GenStr_STAT_Signal_Mode(ByRef Result As Object, ByRef Resultstring As Object)
        If Len(Result) = 2 Then
            Resultstring = "STAT Signal Mode:        " & vbTab
            ' Codes outside 00 to 02 read "unknown".
            Select Case Mid$(CStr(Result), 1, 2)
                Case "00"
                    Resultstring += "downlink data"
                Case "01"
                    Resultstring += "end of downlink"
                Case "02"
                    Resultstring += "uplink data"
                Case Else
                    Resultstring += "unknown"
            End Select
        Else
            Resultstring = "Length Error"
            ' Also overwrites the caller's Result through ByRef.
            Result = "COM Error"
        End If
    End Sub

    ' ------------------------------------------------- Get_Status_SIG_IN0 ---------------------------------------------------
    ' Asks the reader the status of the Digital Input SIG_IN_0
    '
    ' Input:        ---
    ' Output:       Result As Object: [string] "00" (low) or other (high)
    '               [string] "COM Error", if COM error
    ' ----------------------------------------------------------------------------------------------------------------------------
    Public Sub Get_Status_SIG_IN0(ByRef Result As Object)
        Dim Answer As String = ""
        ' The SIG_IN queries are 5-byte commands with length byte 02 and no FF, yet they still
        ' expect an 8-digit answer. The BCC is 02 Xor 83 Xor 47 = C6.
        Dim Setup_Command() As Byte = New Byte() {&H1, &H2, &H83, &H47, &HC6}

        ' Is there a communication failure?
        If Not Send_Receive_Setup_Command(Setup_Command, Answer) Then
            ' No: check that the answer structure is fine
            If Len(Answer) = 8 Then
                ' Yes: extract the answer data
                Result = Mid$(Answer, 5, 2)
            Else
                Result = "--"
            End If
        Else
            Result = "COM Error"
        End If
    End Sub

    ' ---------------------------------------------- GenStr_Status_SIG_IN0 ---------------------------------------------

    Public Sub GenStr_Status_SIG_IN0(ByRef Result As Object, ByRef Resultstring As Object)
        If Len(Result) = 2 Then
            Resultstring = "Status SIG_IN_0:         " & vbTab
            If Mid$(CStr(Result), 1, 2) = "00" Then
                Resultstring += "Low"
            Else
                Resultstring += "High"
            End If
        Else
            Resultstring = "Length Error"
            ' Also overwrites the caller's Result through ByRef.
            Result = "COM Error"
        End If
    End Sub

    ' ------------------------------------------------- Get_Status_SIG_IN1 ---------------------------------------------------
    ' Asks the reader the status of the Digital Input SIG_IN_1
    '
    ' Input:        ---
    ' Output:       Result As Object: [string] "00" (low) or other (high)
    '               [string] "COM Error", if COM error
    ' ----------------------------------------------------------------------------------------------------------------------------
    Public Sub Get_Status_SIG_IN1(ByRef Result As Object)
        Dim Answer As String = ""
        ' 02 Xor 83 Xor 48 = C9.
        Dim Setup_Command() As Byte = New Byte() {&H1, &H2, &H83, &H48, &HC9}

        ' Is there a communication failure?
        If Not Send_Receive_Setup_Command(Setup_Command, Answer) Then
            ' No: check that the answer structure is fine
            If Len(Answer) = 8 Then
                ' Yes: extract the answer data
                Result = Mid$(Answer, 5, 2)
            Else
                Result = "--"
            End If
        Else
            Result = "COM Error"
        End If
    End Sub

    ' ---------------------------------------------- GenStr_Status_SIG_IN1 ---------------------------------------------

    Public Sub GenStr_Status_SIG_IN1(ByRef Result As Object, ByRef Resultstring As Object)
        If Len(Result) = 2 Then
            Resultstring = "Status SIG_IN_1:         " & vbTab
            If Mid$(CStr(Result), 1, 2) = "00" Then
                Resultstring += "Low"
            Else
                Resultstring += "High"
            End If
        Else
            Resultstring = "Length Error"
            Result = "COM Error"
        End If
    End Sub

    ' ------------------------------------------------- Get_Status_SIG_OUT0 ---------------------------------------------------
    ' Asks the reader the status of the Digital Output SIG_OUT_0
    '
    ' Input:        ---
    ' Output:       Result As Object: [string] "00" (low) or other (high)
    '               [string] "COM Error", if COM error
    ' ----------------------------------------------------------------------------------------------------------------------------
    Public Sub Get_Status_SIG_OUT0(ByRef Result As Object)
        Dim Answer As String = ""
        ' 03 Xor 83 Xor 49 Xor FF = 36.
        Dim Setup_Command() As Byte = New Byte() {&H1, &H3, &H83, &H49, &HFF, &H36}

        ' Is there a communication failure?
        If Not Send_Receive_Setup_Command(Setup_Command, Answer) Then
            ' No: check that the answer structure is fine
            If Len(Answer) = 8 Then
                ' Yes: extract the answer data
                Result = Mid$(Answer, 5, 2)
            Else
                Result = "--"
            End If
        Else
            Result = "COM Error"
        End If
    End Sub

    ' ---------------------------------------------- GenStr_Status_SIG_OUT0 ---------------------------------------------

    Public Sub GenStr_Status_SIG_OUT0(ByRef Result As Object, ByRef Resultstring As Object)
        If Len(Result) = 2 Then
            Resultstring = "Status SIG_OUT_0:        " & vbTab
            If Mid$(CStr(Result), 1, 2) = "00" Then
                Resultstring += "Low"
            Else
                Resultstring += "High"
            End If
        Else
            Resultstring = "Length Error"
            Result = "COM Error"
        End If
    End Sub

    ' ------------------------------------------------- Get_Status_SIG_OUT1 ---------------------------------------------------
    ' Asks the reader the status of the Digital Output SIG_OUT_1
    '
    ' Input:        ---
    ' Output:       Result As Object: [string] "00" (low) or other (high)
    '               [string] "COM Error", if COM error
    ' ----------------------------------------------------------------------------------------------------------------------------
    Public Sub Get_Status_SIG_OUT1(ByRef Result As Object)
        Dim Answer As String = ""
        Dim Setup_Command() As Byte = New Byte() {&H1, &H3, &H83, &H4A, &HFF, &H35}

        ' Is there a communication failure?
        If Not Send_Receive_Setup_Command(Setup_Command, Answer) Then
            ' No: check that the answer structure is fine
            If Len(Answer) = 8 Then
                ' Yes: extract the answer data
                Result = Mid$(Answer, 5, 2)
            Else
                Result = "--"
            End If
        Else
            Result = "COM Error"
        End If
    End Sub

    ' ---------------------------------------------- GenStr_Status_SIG_OUT1 ---------------------------------------------

    Public Sub GenStr_Status_SIG_OUT1(ByRef Result As Object, ByRef Resultstring As Object)
        If Len(Result) = 2 Then
            Resultstring = "Status SIG_OUT_1:        " & vbTab
            If Mid$(CStr(Result), 1, 2) = "00" Then
                Resultstring += "Low"
            Else
                Resultstring += "High"
            End If
        Else
            Resultstring = "Length Error"
            Result = "COM Error"
        End If
    End Sub

    ' ------------------------------------------------- Get_BSP_send_LowBitFreq ---------------------------------------------------
    ' Asks the reader if the BSP sends a Low Bit Freq
    '
    ' Input:        ---
    ' Output:       Result As Object: [string] "00" (off) or other (on)
    '               [string] "COM Error", if COM error
    ' ----------------------------------------------------------------------------------------------------------------------------
    Public Sub Get_BSP_send_LowBitFreq(ByRef Result As Object)
        Dim Answer As String = ""
        Dim Setup_Command() As Byte = New Byte() {&H1, &H3, &H83, &H4B, &HFF, &H34}

        ' Is there a communication failure?
        If Not Send_Receive_Setup_Command(Setup_Command, Answer) Then
            ' No: check that the answer structure is fine
            If Len(Answer) = 8 Then
                ' Yes: extract the answer data
                Result = Mid$(Answer, 5, 2)
            Else
                Result = "--"
            End If
        Else
            Result = "COM Error"
        End If
    End Sub

    ' ---------------------------------------------- GenStr_BSP_send_LowBitFreq ---------------------------------------------

    Public Sub GenStr_BSP_send_LowBitFreq(ByRef Result As Object, ByRef Resultstring As Object)
        If Len(Result) = 2 Then
            Resultstring = "BSP send Low Bit Freq:   " & vbTab
            If Mid$(CStr(Result), 1, 2) = "00" Then
                Resultstring += "Off"
            ElseIf Result = "--" Then
                ' Only this flag passes the "--" placeholder through as text. "00" is tested
                ' first, so "--" reaches this branch and is shown unchanged.
                Resultstring += Result
            Else
                Resultstring += "On"
            End If
        Else
            Resultstring = "Length Error"
            Result = "COM Error"
        End If
    End Sub

    ' ------------------------------------------------- Get_Demodulation_Threshold ---------------------------------------------------
    ' Asks the reader if the demodulation threshold is set to Automatic or to Fix
    '
    ' Input:        ---
    ' Output:       Result As Object: [string] "00" (automatic) or other (fix)
    '               [string] "COM Error", if COM error
    ' ----------------------------------------------------------------------------------------------------------------------------
    Public Sub Get_Demodulation_Threshold(ByRef Result As Object)
        Dim Answer As String = ""
        Dim Setup_Command() As Byte = New Byte() {&H1, &H3, &H83, &H4C, &HFF, &H33}

        ' Is there a communication failure?
        If Not Send_Receive_Setup_Command(Setup_Command, Answer) Then
            ' No: check that the answer structure is fine
            If Len(Answer) = 8 Then
                ' Yes: extract the answer data
                Result = Mid$(Answer, 5, 2)
            Else
                Result = "--"
            End If
        Else
            Result = "COM Error"
        End If
    End Sub

    ' ---------------------------------------------- GenStr_Demodulation_Threshold ---------------------------------------------

    Public Sub GenStr_Demodulation_Threshold(ByRef Result As Object, ByRef Resultstring As Object)
        If Len(Result) = 2 Then
            Resultstring = "Demod. Threshold Mode:   " & vbTab
            If Mid$(CStr(Result), 1, 2) = "00" Then
                Resultstring += "Automatic"
            Else
                Resultstring += "Fix"
            End If
        Else
            Resultstring = "Length Error"
            Result = "COM Error"
        End If
    End Sub

    ' ------------------------------------------------- Get_External_RFM ---------------------------------------------------
    ' Asks the reader if RFM is powered externally
    '
    ' Input:        ---
    ' Output:       Result As Object: [string] "00" (not used) or other (used)
    '               [string] "COM Error", if COM error
    ' ----------------------------------------------------------------------------------------------------------------------------
    Public Sub Get_External_RFM(ByRef Result As Object)
        Dim Answer As String = ""
        Dim Setup_Command() As Byte = New Byte() {&H1, &H3, &H83, &H4D, &HFF, &H32}

        ' Is there a communication failure?
        If Not Send_Receive_Setup_Command(Setup_Command, Answer) Then
            ' No: check that the answer structure is fine
            If Len(Answer) = 8 Then
                ' Yes: extract the answer data
                Result = Mid$(Answer, 5, 2)
            Else
                Result = "--"
            End If
        Else
            Result = "COM Error"
        End If
    End Sub

    ' ---------------------------------------------- GenStr_External_RFM ---------------------------------------------

    Public Sub GenStr_External_RFM(ByRef Result As Object, ByRef Resultstring As Object)
        If Len(Result) = 2 Then
            Resultstring = "External Power RFM:      " & vbTab
            If Mid$(CStr(Result), 1, 2) = "00" Then
                Resultstring += "RFM not used"
            Else
                Resultstring += "RFM used"
            End If
        Else
            Resultstring = "Length Error"
            Result = "COM Error"
        End If
    End Sub

    ' ------------------------------------------------- Get_Build_DateTime ---------------------------------------------------
    ' Asks the reader for the build date and time
    '
    ' Input:        ---
    ' Output:       Result As Object: [string] 44 hex digits, the ASCII codes of the date and time text
    '               [string] "COM Error", if COM error
    ' ----------------------------------------------------------------------------------------------------------------------------

    Public Sub Get_Build_DateTime(ByRef Result As Object)
        ' A valid answer is 50 hex digits: start, length, 22 data bytes and BCC. Result keeps the
        ' 44 data digits.
        Dim Answer As String = ""
        ' 02 Xor 83 Xor F0 = 71.
        Dim Setup_Command() As Byte = New Byte() {&H1, &H2, &H83, &HF0, &H71}

        ' Is there a communication failure?
        If Not Send_Receive_Setup_Command(Setup_Command, Answer) Then
            ' No: check that the answer structure is fine
            If Len(Answer) = 50 Then
                ' Yes: extract the answer data
                Result = Mid$(Answer, 5, 44)
            Else
                ' The placeholder has 2 characters, so GenStr_Build_DateTime reports it as "Length
                ' Error".
                Result = "--"
            End If
        Else
            Result = "COM Error"
        End If
    End Sub

    ' --------------------------------------------- GenStr_Build_DateTime ---------------------------------------------

    Public Sub GenStr_Build_DateTime(ByRef Result As Object, ByRef Resultstring As Object)
        If Len(Result) = 44 Then
            Resultstring = "FW Build Date & Time:    " & vbTab
            ' Each pair of hex digits is one character code, so 44 digits give 22 characters. "41"
            ' adds "A".
            For i As Integer = 1 To 44 Step 2
                Resultstring += Chr(CByte("&h" & Mid(CStr(Result), i, 2)))
            Next i

        Else
            Resultstring = "Length Error"
            ' Also overwrites the caller's Result through ByRef.
            Result = "COM Error"
        End If
    End Sub

    ' --------------------------------------------- General setup commands --------------------------------------------------
    ' Sends a command and examines the response format (= 01 (len-1) 00 (r) BCC)
    '
    ' Input:        RSbus-command
    '               ResultString as string
    ' Output:       True on error; ResultString holds the Hex-answer or the error text
    ' ----------------------------------------------------------------------------------------------------------------------------

    Public Function Send_Receive_Setup_Command(ByVal Setup_Command() As Byte, ByRef ResultString As String) As Boolean
        ' Move the command through the comms layer
        Dim Result As String = ""
        ' Answer(100) holds 101 bytes, indices 0 to 100.
        Dim Answer(100) As Byte
        ' Send-receive the command 
        If Not My.Forms.Microreader.SerialUtil.Send_Receive_Bin_COM(Setup_Command, Setup_Command(1) + 3, 100, Answer) Then
            ResultString = "Communication error"
            ' True means failure throughout this function, so callers test "If Not ... Then" for
            ' success.
            Return True
        Else
            ' Check the answer structure
            If Answer(0) = 1 Then
                Result = ""
                ' Copies Answer(1) + 3 bytes: the start byte, the length byte, Answer(1) data
                ' bytes and the BCC. A length byte of 02 gives 5 bytes, which is 10 hex digits,
                ' the length that the two-byte queries expect.
                For i As Integer = 0 To Answer(1) + 2
                    ' Each byte becomes exactly two upper-case hex digits, so byte n (counting
                    ' from 0) starts at character 2n+1. Every Mid$ offset in this module depends
                    ' on that.
                    Result += Convert.ToString(Answer(i), 16).PadLeft(2, "0"c).ToUpper
                Next i
                ' The BCC is checked only over the bytes copied above. Bytes past Answer(1) + 3
                ' are not read.
                If Not (CheckBCC(Result)) Then
                    ResultString = "Response Checksum Error"
                    Return True
                Else
                    ' On success ResultString holds the whole frame in hex, including the start
                    ' byte and the BCC, not just the data.
                    ResultString = Result
                    Return False
                End If
            Else
                ' Every failure returns True. The Get_ subs do not read this text, so all three
                ' failure cases show up there as "COM Error".
                ResultString = "Startbyte (0x01) not detected"
                Return True
            End If
        End If
    End Function

    ' ---------------------------------------------------- CheckBCC ---------------------------------------------------
    ' BCC Checking
    '
    ' Input:        String Code as string
    ' Output:       True when BCC is ok, false when error
    ' ----------------------------------------------------------------------------------------------------------------------------
    Private Function CheckBCC(ByVal StringToCheck As String) As Boolean
        Dim BCC_XOR As Integer = 0

        ' The checksum is the XOR of every byte after the start byte, up to but not including the
        ' last byte. Hex digit 3 is the length byte, and the loop stops before the final two
        ' digits, which hold the BCC. For 01 02 83 00 81, the XOR of 02, 83 and 00 is 81, which is
        ' the last byte.
        For i As Integer = 3 To Len(StringToCheck) - 2 Step 2
            BCC_XOR = BCC_XOR Xor Utility.HexToByte(Mid$(StringToCheck, i, 2))
        Next i

        ' Only characters 3 and 4 of the Utility.DecToHex text are compared with the last two hex
        ' digits of the answer, so this is a text comparison and not a numeric one.
        If Mid$(Utility.DecToHex(BCC_XOR), 3, 2) <> Mid$(StringToCheck, Len(StringToCheck) - 1, 2) Then
            Return False
        Else
            Return True
        End If

    End Function

End Module
