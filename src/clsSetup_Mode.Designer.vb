<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class clsSetup_Mode
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.GroupBox_Setup_Parameter = New System.Windows.Forms.GroupBox()
        Me.ComboBox_Parameter = New System.Windows.Forms.ComboBox()
        Me.Label_Value = New System.Windows.Forms.Label()
        Me.TextBox_Value = New System.Windows.Forms.TextBox()
        Me.Label_ReturnValues = New System.Windows.Forms.Label()
        Me.TextBox_ReturnValues = New System.Windows.Forms.TextBox()
        Me.GroupBox_Setup_Parameter.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox_Setup_Parameter
        '
        Me.GroupBox_Setup_Parameter.Controls.Add(Me.ComboBox_Parameter)
        Me.GroupBox_Setup_Parameter.Controls.Add(Me.Label_Value)
        Me.GroupBox_Setup_Parameter.Controls.Add(Me.TextBox_Value)
        Me.GroupBox_Setup_Parameter.Controls.Add(Me.Label_ReturnValues)
        Me.GroupBox_Setup_Parameter.Controls.Add(Me.TextBox_ReturnValues)
        Me.GroupBox_Setup_Parameter.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox_Setup_Parameter.Name = "GroupBox_Setup_Parameter"
        Me.GroupBox_Setup_Parameter.Size = New System.Drawing.Size(566, 190)
        Me.GroupBox_Setup_Parameter.TabIndex = 0
        Me.GroupBox_Setup_Parameter.TabStop = False
        Me.GroupBox_Setup_Parameter.Text = "Setup Parameter"
        '
        'ComboBox_Parameter
        '
        Me.ComboBox_Parameter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Parameter.Location = New System.Drawing.Point(58, 40)
        Me.ComboBox_Parameter.MaxDropDownItems = 20
        Me.ComboBox_Parameter.Name = "ComboBox_Parameter"
        Me.ComboBox_Parameter.Size = New System.Drawing.Size(249, 21)
        Me.ComboBox_Parameter.TabIndex = 1
        '
        'Label_Value
        '
        Me.Label_Value.AutoSize = True
        Me.Label_Value.Location = New System.Drawing.Point(325, 80)
        Me.Label_Value.Name = "Label_Value"
        Me.Label_Value.Text = "Value hex (empty: query)"
        '
        'TextBox_Value
        '
        Me.TextBox_Value.Location = New System.Drawing.Point(58, 77)
        Me.TextBox_Value.MaxLength = 32
        Me.TextBox_Value.Name = "TextBox_Value"
        Me.TextBox_Value.Size = New System.Drawing.Size(249, 20)
        Me.TextBox_Value.TabIndex = 2
        '
        'Label_ReturnValues
        '
        Me.Label_ReturnValues.AutoSize = True
        Me.Label_ReturnValues.Location = New System.Drawing.Point(325, 132)
        Me.Label_ReturnValues.Name = "Label_ReturnValues"
        Me.Label_ReturnValues.Text = "Return Values hex"
        '
        'TextBox_ReturnValues
        '
        Me.TextBox_ReturnValues.Location = New System.Drawing.Point(58, 129)
        Me.TextBox_ReturnValues.Name = "TextBox_ReturnValues"
        Me.TextBox_ReturnValues.ReadOnly = True
        Me.TextBox_ReturnValues.Size = New System.Drawing.Size(249, 20)
        Me.TextBox_ReturnValues.TabIndex = 3
        '
        'clsSetup_Mode
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox_Setup_Parameter)
        Me.Name = "clsSetup_Mode"
        Me.Size = New System.Drawing.Size(569, 402)
        Me.GroupBox_Setup_Parameter.ResumeLayout(False)
        Me.GroupBox_Setup_Parameter.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox_Setup_Parameter As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBox_Parameter As System.Windows.Forms.ComboBox
    Friend WithEvents Label_Value As System.Windows.Forms.Label
    Friend WithEvents TextBox_Value As System.Windows.Forms.TextBox
    Friend WithEvents Label_ReturnValues As System.Windows.Forms.Label
    Friend WithEvents TextBox_ReturnValues As System.Windows.Forms.TextBox
End Class
