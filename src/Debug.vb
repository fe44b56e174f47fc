''' <summary>
''' The Reader Simulator. While On, the TX Protocol and Reader tabs take the reader's answer from
''' the table here instead of the serial port. Each line of the table is a frame from the host in
''' hex, a space, and the frame the reader answers in hex.
''' </summary>
Public Class Debug

    Public Sub SearchConvertData(ByVal DataFromHost As String, ByRef DataToHost As String)
        TextBox_ReaderSim_DataFromHost.Text = DataFromHost

        For Each TableLine As String In TextBox_ReaderSim_Table.Lines
            Dim Fields() As String = TableLine.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            If Fields.Length = 2 AndAlso String.Equals(Fields(0), DataFromHost.Trim, StringComparison.OrdinalIgnoreCase) Then
                DataToHost = Fields(1).ToUpper
                Exit Sub
            End If
        Next
        ' The text the program shows when the reader does not answer.
        DataToHost = "RX error"
    End Sub

End Class
