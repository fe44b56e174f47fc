Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' The default instance of the main form, the one Reader_Status.vb reaches as
        ''' My.Forms.Microreader.
        ''' </summary>
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Microreader.Microreader
        End Sub

    End Class

End Namespace
