Imports System.Reflection

''' <summary>
''' The program's main form as the program shows it, clicks on its controls as a user makes them,
''' and the message boxes that a click opens, closed again so that no test blocks on one.
''' </summary>
Module Program

    Function MainForm() As Global.Microreader.Microreader
        Dim Form As Global.Microreader.Microreader = Global.Microreader.My.MyProject.Forms.Microreader
        If Not Form.Visible Then
            Form.Show()
            Application.DoEvents()
        End If
        Return Form
    End Function

    ''' <summary>
    ''' Brings the tab pages that hold the control to the front, then clicks it.
    ''' </summary>
    Sub Click(ByVal Target As Button)
        Dim Page As Control = Target.Parent
        Do While Page IsNot Nothing
            If TypeOf Page Is TabPage Then CType(Page.Parent, TabControl).SelectedTab = CType(Page, TabPage)
            Page = Page.Parent
        Loop
        Target.PerformClick()
    End Sub

    ''' <summary>
    ''' Calls a handler of the form that no enabled control reaches.
    ''' </summary>
    Sub CallHandler(ByVal Name As String)
        GetType(Global.Microreader.Microreader).GetMethod(Name, BindingFlags.NonPublic Or BindingFlags.Instance) _
            .Invoke(MainForm(), New Object() {Nothing, EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Runs the action while a timer of its thread, which runs inside the modal loops and the
    ''' DoEvents calls of the action, calls OnTick.
    ''' </summary>
    Sub WithTimer(ByVal Action As Action, ByVal OnTick As Action, Optional ByVal Interval As Integer = 20)
        Dim Ticker As New Timer With {.Interval = Interval}
        AddHandler Ticker.Tick, Sub() OnTick()
        Ticker.Start()
        Try
            Action()
        Finally
            Ticker.Stop()
        End Try
    End Sub

    Private Function Field(ByVal Owner As Object, ByVal Name As String) As Object
        Return Owner.GetType.BaseType.GetField(Name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Owner)
    End Function

    ''' <summary>
    ''' Runs the action and returns the text of each message box it showed, closing each one.
    ''' </summary>
    Function MessagesOf(ByVal Action As Action) As List(Of String)
        Dim Texts As New List(Of String)
        WithTimer(Action, Sub()
                              For Each Open As Form In Application.OpenForms.Cast(Of Form).ToList()
                                  If Open.GetType.Name = "MessageBoxForm" Then
                                      Texts.Add(CStr(Open.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Open)))
                                      Open.Close()
                                  End If
                              Next
                          End Sub)
        Return Texts
    End Function

    ''' <summary>
    ''' Runs the action and answers the file dialog it opens as a user does: types the path as the
    ''' file name and clicks Open or Save.
    ''' </summary>
    Sub ChooseFile(ByVal Dialog As FileDialog, ByVal Path As String, ByVal Action As Action)
        WithTimer(Action, Sub()
                              If CType(Field(Dialog, "form"), Form).Visible Then
                                  CType(Field(Dialog, "fileNameComboBox"), ComboBox).Text = Path
                                  CType(Field(Dialog, "openSaveButton"), Button).PerformClick()
                              End If
                          End Sub)
    End Sub

End Module
