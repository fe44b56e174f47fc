' Converts between hex strings, decimal numbers and bit strings made of "0"/"1" characters, and
' computes a 16-bit CRC over such bit strings. Several bit orders coexist: LOTHexToBin and
' BinNibbleToHex use ordinary most-significant-first nibbles, while HexToBin, HexToBinLH,
' HexNibbleToBin, BinToHex, BinToHex2 and DecimaltoBinLH write values lowest bit first, so a bit
' string must be decoded with a helper matching the one that built it. The CRC routines shift a
' register held as an array of one-character strings, combine bits through sXor, and rebuild a bit
' string through DecimaltoBin. The IsHex checks and CheckAID test typed text before it is
' converted.
Option Explicit On

Friend Module Utility
    ''' <summary>
    ''' Checks one character at a time through IsHex, so a single non-hex character anywhere fails
    ''' the whole string; an empty string passes because the loop never runs.
    ''' </summary>
    Public Function IsHexStr(ByVal HexValue As String) As Boolean
        Dim i As Integer

        For i = 1 To Len(HexValue)
            If Not IsHex(Mid(HexValue, i, 1)) Then
                IsHexStr = False
                Exit Function
            End If
        Next
        IsHexStr = True
    End Function
    ''' <summary>
    ''' True when a typed frame can be sent from a 101-byte buffer: its whole pairs, at most 101,
    ''' are hex digits. An odd trailing character is not sent, so it is not checked.
    ''' </summary>
    Public Function IsHexFrame(ByVal Frame As String) As Boolean
        ' For "ABC" only "AB" is checked and 3 \ 2 = 1 pair is counted; an empty frame passes both
        ' tests.
        Return IsHexStr(Mid(Frame, 1, Len(Frame) - Len(Frame) Mod 2)) And Len(Frame) \ 2 <= 101
    End Function
    ''' <summary>
    ''' Accepts three spellings, "0x1A", "&amp;H1A" and bare "1A", and hands each to Val as an
    ''' "&amp;H" literal, so all three give 26. On Error Resume Next lets a failed conversion
    ''' continue to the following lines instead of raising.
    ''' </summary>
    Public Function HexToDec(ByVal HexValue As String) As Long
        On Error Resume Next
        Dim itemp As Long
        ' The "0x" prefix is tested first and stripped; otherwise it would reach the bare branch
        ' and become "&H0x1A".
        If UCase(Left(HexValue, 2)) = "0X" Then
            itemp = CLng(Val("&H" + Mid(HexValue, 3)))
            HexToDec = itemp
            Exit Function
        End If
        If UCase(Left(HexValue, 2)) <> "&H" Then
            itemp = CLng(Val("&H" + HexValue))
            HexToDec = itemp
        Else
            itemp = CLng(Val(HexValue))
            HexToDec = itemp
        End If
    End Function
    ''' <summary>
    ''' Reads BinValue most significant first: character iCount gets weight 2^(Lenght - iCount), so
    ''' the last of the Lenght characters is bit 0. "H" and "L" are accepted as 1 and 0, and any
    ''' character other than "1" counts as 0. Example: "1L1" with Lenght 3 becomes "101" and gives 4
    ''' + 1 = 5.
    ''' </summary>
    Public Function BinToDecimal(ByVal BinValue As String, ByVal Lenght As Long) As Long
        Dim iCount As Long
        Dim bin2dez As Long
        bin2dez = 0
        BinValue = Replace(BinValue, "H", "1")
        BinValue = Replace(BinValue, "L", "0")
        For iCount = Lenght To 1 Step -1
            If Mid(BinValue, iCount, 1) = "1" Then
                bin2dez = CLng(bin2dez + 2 ^ Math.Abs(Lenght - iCount))
            End If
            ' An empty Mid means BinValue is shorter than Lenght; the function then exits without
            ' assigning the sum, so the caller gets 0.
            If Mid(BinValue, iCount, 1) = "" Then
                Exit Function
            End If
        Next iCount
        BinToDecimal = bin2dez
    End Function
    ''' <summary>
    ''' Turns eight lowest-bit-first characters into two hex digits, high digit first. Characters 5
    ''' to 8 hold bits 4 to 7 and are decoded first, each nibble read with its first character as
    ''' its lowest bit. Example: "01011000" gives "1" from "1000" and then "A" from "0101", so "1A",
    ''' which is what HexToBin("1A", 8) produced. A nibble matching no case adds nothing.
    ''' </summary>
    Public Function BinToHex2(ByVal InputData As String) As String
        Dim HexValueTemp As String
        Dim HexValue As String
        Dim i As Long
        HexValue = ""
        BinToHex2 = ""
        For i = 1 To 2
            If i = 1 Then
                HexValueTemp = Mid(InputData, 5, 4)
            Else
                HexValueTemp = Mid(InputData, 1, 4)
            End If

            Select Case HexValueTemp
                Case "0000"
                    HexValue = HexValue & "0"
                Case "1000"
                    HexValue = HexValue & "1"
                Case "0100"
                    HexValue = HexValue & "2"
                Case "1100"
                    HexValue = HexValue & "3"
                Case "0010"
                    HexValue = HexValue & "4"
                Case "1010"
                    HexValue = HexValue & "5"
                Case "0110"
                    HexValue = HexValue & "6"
                Case "1110"
                    HexValue = HexValue & "7"
                Case "0001"
                    HexValue = HexValue & "8"
                Case "1001"
                    HexValue = HexValue & "9"
                Case "0101"
                    HexValue = HexValue & "A"
                Case "1101"
                    HexValue = HexValue & "B"
                Case "0011"
                    HexValue = HexValue & "C"
                Case "1011"
                    HexValue = HexValue & "D"
                Case "0111"
                    HexValue = HexValue & "E"
                Case "1111"
                    HexValue = HexValue & "F"
            End Select
        Next
        BinToHex2 = BinToHex2 & HexValue
    End Function

    ''' <summary>
    ''' Decodes one four-character nibble written lowest bit first, so "1000" is 1 and "0001" is 8;
    ''' any string that is not exactly four characters of "0" and "1" returns an empty string.
    ''' </summary>
    Public Function BinToHex(ByVal InputData As String) As String
        Dim HexValueTemp As String
        Dim HexValue As String
        HexValue = ""
        BinToHex = ""
        HexValueTemp = InputData

        Select Case HexValueTemp
            Case "0000"
                HexValue = HexValue & "0"
            Case "1000"
                HexValue = HexValue & "1"
            Case "0100"
                HexValue = HexValue & "2"
            Case "1100"
                HexValue = HexValue & "3"
            Case "0010"
                HexValue = HexValue & "4"
            Case "1010"
                HexValue = HexValue & "5"
            Case "0110"
                HexValue = HexValue & "6"
            Case "1110"
                HexValue = HexValue & "7"
            Case "0001"
                HexValue = HexValue & "8"
            Case "1001"
                HexValue = HexValue & "9"
            Case "0101"
                HexValue = HexValue & "A"
            Case "1101"
                HexValue = HexValue & "B"
            Case "0011"
                HexValue = HexValue & "C"
            Case "1011"
                HexValue = HexValue & "D"
            Case "0111"
                HexValue = HexValue & "E"
            Case "1111"
                HexValue = HexValue & "F"
        End Select
        BinToHex = BinToHex & HexValue
    End Function
    ''' <summary>
    ''' Produces exactly BitLength characters, most significant first, by testing each power of two
    ''' from the top against the remainder and subtracting it when it fits. Example: 5 with
    ''' BitLength 4 tests 8, 4, 2, 1 and yields "0101". A value of 2^BitLength or more comes out as
    ''' all ones, and a negative value as all zeros.
    ''' </summary>
    Public Function DecimaltoBin(ByVal DecValue As Long, ByVal BitLength As Integer) As String
        Dim i As Long
        Dim TestValue As Object
        Dim BinValue As String
        BinValue = ""
        TestValue = DecValue
        For i = BitLength - 1 To 0 Step -1
            If TestValue >= 2 ^ Math.Abs(i) Then
                BinValue = BinValue + "1"
                TestValue = TestValue - 2 ^ Math.Abs(i)
            Else
                BinValue = BinValue & "0"
            End If
        Next
        DecimaltoBin = BinValue
    End Function
    ''' <summary>
    ''' Same test as DecimaltoBin, but each new bit is prepended, so the string comes out least
    ''' significant first: 5 with BitLength 4 gives "1010".
    ''' </summary>
    Public Function DecimaltoBinLH(ByVal DecValue As Integer, ByVal BitLength As Integer) As String
        Dim i As Long
        Dim TestValue As Object
        Dim BinValue As String
        BinValue = ""
        TestValue = DecValue
        For i = BitLength - 1 To 0 Step -1
            If TestValue >= 2 ^ Math.Abs(i) Then
                BinValue = "1" & BinValue
                TestValue = TestValue - 2 ^ Math.Abs(i)
            Else
                BinValue = "0" & BinValue
            End If
        Next
        DecimaltoBinLH = BinValue
    End Function
    ''' <summary>
    ''' Expands each digit lowest bit first and prepends it, so the whole number ends up least
    ''' significant bit first. Example: "1A" gives "1000", then "0101" in front, "01011000", which
    ''' is 0x1A with its bits reversed. Characters other than uppercase 0 to F are skipped, shifting
    ''' every later bit. Short results are padded with "0" on the right and long ones keep only
    ''' their first Length characters.
    ''' </summary>
    Public Function HexToBinLH(ByVal InputData As String, ByVal Length As Integer) As String
        Dim BinValue As String
        BinValue = ""
        Dim i As Long

        For i = 1 To Len(InputData)
            Select Case Microsoft.VisualBasic.Mid(InputData, i, 1)
                Case "0" : BinValue = "0000" & BinValue
                Case "1" : BinValue = "1000" & BinValue
                Case "2" : BinValue = "0100" & BinValue
                Case "3" : BinValue = "1100" & BinValue
                Case "4" : BinValue = "0010" & BinValue
                Case "5" : BinValue = "1010" & BinValue
                Case "6" : BinValue = "0110" & BinValue
                Case "7" : BinValue = "1110" & BinValue
                Case "8" : BinValue = "0001" & BinValue
                Case "9" : BinValue = "1001" & BinValue
                Case "A" : BinValue = "0101" & BinValue
                Case "B" : BinValue = "1101" & BinValue
                Case "C" : BinValue = "0011" & BinValue
                Case "D" : BinValue = "1011" & BinValue
                Case "E" : BinValue = "0111" & BinValue
                Case "F" : BinValue = "1111" & BinValue

            End Select
        Next
        If Len(BinValue) < Length Then
            For i = Len(BinValue) + 1 To Length
                BinValue = BinValue & "0"
            Next
        End If
        If Len(BinValue) > Length Then
            BinValue = Microsoft.VisualBasic.Left(BinValue, Length)
        End If
        HexToBinLH = BinValue
    End Function
    ''' <summary>
    ''' Keeps byte order but writes each byte lowest bit first: the two digits of every pair are
    ''' swapped, then each digit is expanded lowest bit first. Example: "1A2B" becomes "A1B2" and
    ''' then "01011000" followed by "11010100", each being one byte reversed.
    ''' </summary>
    Public Function HexToBin(ByVal InputData As String, ByVal Length As Integer) As String
        Dim BinValue As String
        Dim InputDataLSB As String
        BinValue = ""
        HexToBin = ""
        Dim i As Long
        InputDataLSB = ""
        ' With an odd length the last Mid(i + 1) is empty, so the lone final digit is kept
        ' unswapped.
        For i = 1 To Len(InputData) Step 2
            InputDataLSB = InputDataLSB & Microsoft.VisualBasic.Mid(InputData, i + 1, 1) & Microsoft.VisualBasic.Mid(InputData, i, 1)
        Next
        InputData = InputDataLSB
        For i = 1 To Len(InputData)
            Select Case Microsoft.VisualBasic.Mid(InputData, i, 1)
                Case "0" : BinValue = BinValue & "0000"
                Case "1" : BinValue = BinValue & "1000"
                Case "2" : BinValue = BinValue & "0100"
                Case "3" : BinValue = BinValue & "1100"
                Case "4" : BinValue = BinValue & "0010"
                Case "5" : BinValue = BinValue & "1010"
                Case "6" : BinValue = BinValue & "0110"
                Case "7" : BinValue = BinValue & "1110"
                Case "8" : BinValue = BinValue & "0001"
                Case "9" : BinValue = BinValue & "1001"
                Case "A" : BinValue = BinValue & "0101"
                Case "B" : BinValue = BinValue & "1101"
                Case "C" : BinValue = BinValue & "0011"
                Case "D" : BinValue = BinValue & "1011"
                Case "E" : BinValue = BinValue & "0111"
                Case "F" : BinValue = BinValue & "1111"
                ' Any other character, lowercase hex included, becomes "XXXX"; CheckAID relies on
                ' this marker.
                Case Else : BinValue = BinValue & "XXXX"
            End Select
        Next
        ' Short results are padded with "0" on the right and long ones cut to the first Length
        ' characters.
        If Len(BinValue) < Length Then
            For i = Len(BinValue) + 1 To Length
                BinValue = BinValue & "0"
            Next
        End If
        If Len(BinValue) > Length Then
            BinValue = Microsoft.VisualBasic.Left(BinValue, Length)
        End If
        HexToBin = BinValue
    End Function

    ''' <summary>
    ''' Plain most-significant-first expansion in input order, so "1A" gives "00011010"; unknown
    ''' characters are dropped rather than marked, and the result is padded or cut to Length as in
    ''' HexToBin.
    ''' </summary>
    Public Function LOTHexToBin(ByVal InputData As String, ByVal Length As Integer) As String
        Dim BinValue As String
        BinValue = ""
        Dim i As Long


        For i = 1 To Len(InputData)
            Select Case Microsoft.VisualBasic.Mid(InputData, i, 1)
                Case "0" : BinValue = BinValue & "0000"
                Case "1" : BinValue = BinValue & "0001"
                Case "2" : BinValue = BinValue & "0010"
                Case "3" : BinValue = BinValue & "0011"
                Case "4" : BinValue = BinValue & "0100"
                Case "5" : BinValue = BinValue & "0101"
                Case "6" : BinValue = BinValue & "0110"
                Case "7" : BinValue = BinValue & "0111"
                Case "8" : BinValue = BinValue & "1000"
                Case "9" : BinValue = BinValue & "1001"
                Case "A" : BinValue = BinValue & "1010"
                Case "B" : BinValue = BinValue & "1011"
                Case "C" : BinValue = BinValue & "1100"
                Case "D" : BinValue = BinValue & "1101"
                Case "E" : BinValue = BinValue & "1110"
                Case "F" : BinValue = BinValue & "1111"
            End Select
        Next
        If Len(BinValue) < Length Then
            For i = Len(BinValue) + 1 To Length
                BinValue = BinValue & "0"
            Next
        End If
        If Len(BinValue) > Length Then
            BinValue = Microsoft.VisualBasic.Left(BinValue, Length)
        End If
        LOTHexToBin = BinValue
    End Function

    ''' <summary>
    ''' Expands each digit lowest bit first like HexToBin but without swapping digit pairs, so "1A"
    ''' gives "10000101"; unknown characters are dropped.
    ''' </summary>
    Public Function HexNibbleToBin(ByVal InputData As String, ByVal Length As Integer) As String
        Dim BinValue As String
        Dim InputDataLSB As String
        BinValue = ""
        HexNibbleToBin = ""
        Dim i As Long
        InputDataLSB = ""
        For i = 1 To Len(InputData)
            Select Case Microsoft.VisualBasic.Mid(InputData, i, 1)
                Case "0" : BinValue = BinValue & "0000"
                Case "1" : BinValue = BinValue & "1000"
                Case "2" : BinValue = BinValue & "0100"
                Case "3" : BinValue = BinValue & "1100"
                Case "4" : BinValue = BinValue & "0010"
                Case "5" : BinValue = BinValue & "1010"
                Case "6" : BinValue = BinValue & "0110"
                Case "7" : BinValue = BinValue & "1110"
                Case "8" : BinValue = BinValue & "0001"
                Case "9" : BinValue = BinValue & "1001"
                Case "A" : BinValue = BinValue & "0101"
                Case "B" : BinValue = BinValue & "1101"
                Case "C" : BinValue = BinValue & "0011"
                Case "D" : BinValue = BinValue & "1011"
                Case "E" : BinValue = BinValue & "0111"
                Case "F" : BinValue = BinValue & "1111"

            End Select
        Next
        If Len(BinValue) < Length Then
            For i = Len(BinValue) + 1 To Length
                BinValue = BinValue & "0"
            Next
        End If
        If Len(BinValue) > Length Then
            BinValue = Microsoft.VisualBasic.Left(BinValue, Length)
        End If
        HexNibbleToBin = BinValue
    End Function
    ''' <summary>
    ''' Builds four uppercase digits from the low 16 bits: for each i, d \ 16^i And 15 picks a
    ''' digit, which is prepended so the highest comes first. Example: 300 yields C, 2, 1, 0 in turn
    ''' and returns "012C"; bits above 16 are dropped.
    ''' </summary>
    Public Function DecToHex(ByVal d As Long) As String
        Dim i As Integer, temp As String
        temp = ""
        For i = 0 To 3
            temp = Mid$("0123456789ABCDEF", CInt((d \ 16 ^ i And 15) + 1), 1) + temp
        Next i
        DecToHex = temp
    End Function
    ''' <summary>
    ''' Two-digit form of DecToHex covering only the low 8 bits, so 300 returns "2C".
    ''' </summary>
    Public Function DecToHexByte(ByVal d As Long) As String
        Dim i As Integer, temp As String
        temp = ""
        For i = 0 To 1
            temp = Mid$("0123456789ABCDEF", CInt((d \ 16 ^ i And 15) + 1), 1) + temp
        Next i
        DecToHexByte = temp
    End Function
    ''' <summary>
    ''' Parses s as hex through an "&amp;h" literal, lowercase included. Empty input, text CLng
    ''' cannot read, and values above 255 (CByte overflow, e.g. "1FF" = 511) all return 0, so a
    ''' result of 0 does not distinguish "00" from bad input.
    ''' </summary>
    Public Function HexToByte(ByVal s As String) As Byte
        If Len(s) > 0 Then
            Try
                HexToByte = CByte(CLng("&h" & s))
            Catch
                HexToByte = 0
            End Try
        Else
            HexToByte = 0
        End If
    End Function
    ''' <summary>
    ''' Computes a 16-bit CRC over a string of "0"/"1" characters one bit at a time, starting from
    ''' an all-zero register. Any character other than "1" counts as 0, and an empty string returns
    ''' sixteen "0"s. The result is sixteen characters listing register bits 0 to 15 in that order.
    ''' </summary>
    Public Function Calc_HDX_CRC_16(ByVal Protocol As String) As String
        Dim CrcWordHex(15) As String
        Dim i As Integer

        For i = 0 To 15
            CrcWordHex(i) = "0"
        Next
        Dim Bit_field As String

        Bit_field = ""
        ' Bit_field is Protocol reversed; the main loop reads it from the end (position Len - i +
        ' 1), so bits are still fed in Protocol's original order, first character first.
        For i = 0 To Len(Protocol) - 1
            Bit_field = Bit_field + Mid(Protocol, Math.Abs(i - (Len(Protocol) - 1)) + 1, 1)
        Next

        Dim Hilf As String
        Dim W_BuffDec As Long
        Dim W_Temp As Long
        Dim I_Temp As Integer
        Dim KM_Buff2 As String


        Dim Temp_00 As String
        ' Each step shifts the register toward bit 0: the feedback bit (input xor bit 0) enters at
        ' bit 15 and is also xored into the bits moving into positions 10 and 3. Temp_00 and Hilf
        ' keep old bits 11 and 4 until those positions are overwritten, so the assignment order
        ' must stay as it is.
        For i = 1 To Len(Protocol)
            Temp_00 = CrcWordHex(11)
            CrcWordHex(11) = CrcWordHex(12)
            CrcWordHex(12) = CrcWordHex(13)
            CrcWordHex(13) = CrcWordHex(14)
            CrcWordHex(14) = CrcWordHex(15)
            CrcWordHex(15) = sXor(Mid(Bit_field, Len(Bit_field) - i + 1, 1), CrcWordHex(0))
            Temp_00 = sXor(Temp_00, CrcWordHex(15))
            Hilf = CrcWordHex(4)
            CrcWordHex(4) = CrcWordHex(5)
            CrcWordHex(5) = CrcWordHex(6)
            CrcWordHex(6) = CrcWordHex(7)
            CrcWordHex(7) = CrcWordHex(8)
            CrcWordHex(8) = CrcWordHex(9)
            CrcWordHex(9) = CrcWordHex(10)
            CrcWordHex(10) = Temp_00
            Temp_00 = sXor(Hilf, CrcWordHex(15))
            CrcWordHex(0) = CrcWordHex(1)
            CrcWordHex(1) = CrcWordHex(2)
            CrcWordHex(2) = CrcWordHex(3)
            CrcWordHex(3) = Temp_00
        Next
        ' Packs the register into a number with CrcWordHex(0) as its lowest bit; W_Temp doubles on
        ' each pass through 1, 2, 4 and so on up to 32768.
        W_BuffDec = 0
        W_Temp = 1
        For I_Temp = 0 To 15
            If CrcWordHex(I_Temp) = "1" Then
                W_BuffDec = W_BuffDec + (W_Temp)
            End If
            W_Temp = W_Temp + W_Temp
        Next
        ' DecimaltoBin gives the value most significant first; reading it back from the last
        ' character reverses that, so output character k equals CrcWordHex(k). Example: with only
        ' bit 0 set, W_BuffDec is 1, KM_Buff2 ends in "1", and the result is "1" followed by
        ' fifteen "0"s.
        KM_Buff2 = DecimaltoBin(W_BuffDec, 16)
        Calc_HDX_CRC_16 = ""
        For I_Temp = 0 To 15
            Calc_HDX_CRC_16 = Calc_HDX_CRC_16 & Mid(KM_Buff2, Math.Abs(I_Temp - 15) + 1, 1)
        Next
    End Function

    ''' <summary>
    ''' Same CRC as Calc_HDX_CRC_16, run over Protocol with its characters 9 to 16 appended once
    ''' more, so a 64-character input feeds 72 bits. With fewer than 9 characters nothing is
    ''' appended; with 9 to 15 only the characters present from position 9 on are repeated.
    ''' </summary>
    Public Function Calc_HDX_CRC_16_special(ByVal Protocol As String) As String
        Dim CrcWordHex(15) As String
        Dim i As Integer
        Protocol = Protocol & Mid(Protocol, 9, 8)
        For i = 0 To 15
            CrcWordHex(i) = "0"
        Next
        Dim Bit_field As String

        Bit_field = ""
        For i = 0 To Len(Protocol) - 1
            Bit_field = Bit_field + Mid(Protocol, Math.Abs(i - (Len(Protocol) - 1)) + 1, 1)
        Next

        Dim Hilf As String
        Dim W_BuffDec As Long
        Dim W_Temp As Long
        Dim I_Temp As Integer
        Dim KM_Buff2 As String


        Dim Temp_00 As String
        ' The bound uses the extended length, so the appended bits are fed after the original
        ' ones.
        For i = 1 To Len(Protocol)
            Temp_00 = CrcWordHex(11)
            CrcWordHex(11) = CrcWordHex(12)
            CrcWordHex(12) = CrcWordHex(13)
            CrcWordHex(13) = CrcWordHex(14)
            CrcWordHex(14) = CrcWordHex(15)
            CrcWordHex(15) = sXor(Mid(Bit_field, Len(Bit_field) - i + 1, 1), CrcWordHex(0))
            Temp_00 = sXor(Temp_00, CrcWordHex(15))
            Hilf = CrcWordHex(4)
            CrcWordHex(4) = CrcWordHex(5)
            CrcWordHex(5) = CrcWordHex(6)
            CrcWordHex(6) = CrcWordHex(7)
            CrcWordHex(7) = CrcWordHex(8)
            CrcWordHex(8) = CrcWordHex(9)
            CrcWordHex(9) = CrcWordHex(10)
            CrcWordHex(10) = Temp_00
            Temp_00 = sXor(Hilf, CrcWordHex(15))
            CrcWordHex(0) = CrcWordHex(1)
            CrcWordHex(1) = CrcWordHex(2)
            CrcWordHex(2) = CrcWordHex(3)
            CrcWordHex(3) = Temp_00
        Next
        W_BuffDec = 0
        W_Temp = 1
        For I_Temp = 0 To 15
            If CrcWordHex(I_Temp) = "1" Then
                W_BuffDec = W_BuffDec + (W_Temp)
            End If
            W_Temp = W_Temp + W_Temp
        Next
        KM_Buff2 = DecimaltoBin(W_BuffDec, 16)
        Calc_HDX_CRC_16_special = ""
        For I_Temp = 0 To 15
            Calc_HDX_CRC_16_special = Calc_HDX_CRC_16_special & Mid(KM_Buff2, Math.Abs(I_Temp - 15) + 1, 1)
        Next
    End Function

    ''' <summary>
    ''' Compares each argument with "1", so "0", "" and any other text all act as 0; the result is
    ''' always "1" or "0".
    ''' </summary>
    Public Function sXor(ByVal s1 As String, ByVal s2 As String) As String
        If (s1 = "1") Xor (s2 = "1") Then
            sXor = "1"
        Else
            sXor = "0"
        End If
    End Function

    ''' <summary>
    ''' Returns True if at least one character of Value is a hex digit in either case, not only when
    ''' all are; empty text returns False. IsHexStr passes single characters, where both readings
    ''' agree. With no declared type the result is an Object holding a Boolean.
    ''' </summary>
    Public Function IsHex(ByVal Value As String)
        Dim i As Integer
        Dim bIsValidDec As Boolean = False
        Dim bIsValidHexLower As Boolean = False
        Dim bIsValidHexAbc As Boolean = False
        For i = 1 To Len(Value)
            Select Case Mid$(Value, i, 1)
                Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                    bIsValidDec = True
                Case "A", "B", "C", "D", "E", "F"
                    bIsValidHexAbc = True
                Case "a", "b", "c", "d", "e", "f"
                    bIsValidHexLower = True
            End Select
        Next i
        IsHex = bIsValidDec Or bIsValidHexAbc Or bIsValidHexLower
    End Function
    ''' <summary>
    ''' Maps the six-bit value from BinToDecimal (0 to 63, first character most significant) to one
    ''' character: 0 to 9 become digits, 10 to 35 become Chr(n + 55), starting at "A" for 10, and 36
    ''' and above become "?".
    ''' </summary>
    Public Function BinToLOTChar(ByVal Value As String) As String
        Dim SerialNrChar As String = ""
        Dim Interim As String
        Dim SerialNrDec As Integer = 0
        Interim = " "         '' aus Binär 6 Bit in Integer umwandeln
        SerialNrDec = BinToDecimal(Value, 6)
        If SerialNrDec >= 0 And SerialNrDec <= 9 Then
            Interim = CStr(SerialNrDec)
        ElseIf SerialNrDec >= 10 And SerialNrDec <= 35 Then
            ' Values 14, 18, 24 and 31 give "?", while 13 is raised to 14 before conversion, so 13
            ' yields "E", 14 itself yields "?", and no input yields "D".
            If SerialNrDec = 14 Or SerialNrDec = 18 Or SerialNrDec = 24 Or SerialNrDec = 31 Then
                Interim = "?"
            Else
                If SerialNrDec = 13 Then
                    SerialNrDec = SerialNrDec + 1
                End If
                Interim = Chr(SerialNrDec + 55)
            End If
        ElseIf SerialNrDec > 35 Then
            Interim = "?"
        End If
        BinToLOTChar = Interim
    End Function
    ''' <summary>
    ''' Valid only for exactly 16 characters that are all uppercase hex digits: HexToBin marks any
    ''' other character, lowercase included, with "X", and 16 digits fill the 64 bits exactly so
    ''' none is cut off.
    ''' </summary>
    Public Function CheckAID(ByVal Value As String) As Boolean
        Dim blnValid As Boolean = True
        If Len(Value) <> 16 Then
            blnValid = False
        End If
        If HexToBin(Value, 64).IndexOf("X") >= 0 Then
            blnValid = False
        End If
        CheckAID = blnValid
    End Function

    ''' <summary>
    ''' Reads a nibble most significant bit first, the opposite of BinToHex, so "0001" is 1. Shorter
    ''' input is left-padded with "0", so "101" reads as 5; input longer than four characters
    ''' matches no case and returns an empty string.
    ''' </summary>
    Public Function BinNibbleToHex(ByVal InputData As String) As String
        Dim HexValueTemp As String
        Dim HexValue As String
        HexValue = ""
        BinNibbleToHex = ""
        Do Until Len(InputData) >= 4
            InputData = "0" & InputData
        Loop
        HexValueTemp = InputData

        Select Case HexValueTemp
            Case "0000"
                HexValue = HexValue & "0"
            Case "0001"
                HexValue = HexValue & "1"
            Case "0010"
                HexValue = HexValue & "2"
            Case "0011"
                HexValue = HexValue & "3"
            Case "0100"
                HexValue = HexValue & "4"
            Case "0101"
                HexValue = HexValue & "5"
            Case "0110"
                HexValue = HexValue & "6"
            Case "0111"
                HexValue = HexValue & "7"
            Case "1000"
                HexValue = HexValue & "8"
            Case "1001"
                HexValue = HexValue & "9"
            Case "1010"
                HexValue = HexValue & "A"
            Case "1011"
                HexValue = HexValue & "B"
            Case "1100"
                HexValue = HexValue & "C"
            Case "1101"
                HexValue = HexValue & "D"
            Case "1110"
                HexValue = HexValue & "E"
            Case "1111"
                HexValue = HexValue & "F"
        End Select
        BinNibbleToHex = BinNibbleToHex & HexValue
    End Function
End Module
