<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Debug
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.RadioButton_ReaderSim_On = New System.Windows.Forms.RadioButton()
        Me.RadioButton_ReaderSim_Off = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox_ReaderSim_DataFromHost = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBox_ReaderSim_Table = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'RadioButton_ReaderSim_On
        '
        Me.RadioButton_ReaderSim_On.AutoSize = True
        Me.RadioButton_ReaderSim_On.Location = New System.Drawing.Point(12, 12)
        Me.RadioButton_ReaderSim_On.Name = "RadioButton_ReaderSim_On"
        Me.RadioButton_ReaderSim_On.TabIndex = 0
        Me.RadioButton_ReaderSim_On.Text = "On"
        '
        'RadioButton_ReaderSim_Off
        '
        Me.RadioButton_ReaderSim_Off.AutoSize = True
        Me.RadioButton_ReaderSim_Off.Checked = True
        Me.RadioButton_ReaderSim_Off.Location = New System.Drawing.Point(80, 12)
        Me.RadioButton_ReaderSim_Off.Name = "RadioButton_ReaderSim_Off"
        Me.RadioButton_ReaderSim_Off.TabIndex = 1
        Me.RadioButton_ReaderSim_Off.TabStop = True
        Me.RadioButton_ReaderSim_Off.Text = "Off"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 45)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Data from Host"
        '
        'TextBox_ReaderSim_DataFromHost
        '
        Me.TextBox_ReaderSim_DataFromHost.Location = New System.Drawing.Point(12, 62)
        Me.TextBox_ReaderSim_DataFromHost.Name = "TextBox_ReaderSim_DataFromHost"
        Me.TextBox_ReaderSim_DataFromHost.ReadOnly = True
        Me.TextBox_ReaderSim_DataFromHost.Size = New System.Drawing.Size(560, 20)
        Me.TextBox_ReaderSim_DataFromHost.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 95)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "Reader Answers (one a line: data from host, space, data to host)"
        '
        'TextBox_ReaderSim_Table
        '
        Me.TextBox_ReaderSim_Table.Location = New System.Drawing.Point(12, 112)
        Me.TextBox_ReaderSim_Table.Multiline = True
        Me.TextBox_ReaderSim_Table.Name = "TextBox_ReaderSim_Table"
        Me.TextBox_ReaderSim_Table.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBox_ReaderSim_Table.Size = New System.Drawing.Size(560, 240)
        Me.TextBox_ReaderSim_Table.TabIndex = 3
        Me.TextBox_ReaderSim_Table.WordWrap = False
        '
        'Debug
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 364)
        Me.Controls.Add(Me.RadioButton_ReaderSim_On)
        Me.Controls.Add(Me.RadioButton_ReaderSim_Off)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBox_ReaderSim_DataFromHost)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TextBox_ReaderSim_Table)
        Me.Name = "Debug"
        Me.Text = "Reader Simulator"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RadioButton_ReaderSim_On As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_ReaderSim_Off As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox_ReaderSim_DataFromHost As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox_ReaderSim_Table As System.Windows.Forms.TextBox
End Class
