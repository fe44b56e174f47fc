' Defines a Windows Forms window as a designer-generated partial class. The WithEvents fields hold
' its menu, a main tab control with pages for building transmit protocols (easy code, setup,
' legacy and bit sequence modes), and pages for reader debug, reader status, scripts and EMV, plus
' file dialogs. Because the fields are WithEvents, handler methods in any part of the partial
' class can bind to their events with Handles clauses. A clsSerialUtil instance and a response
' display object are created with the form, next to private flags that start in fixed default
' states. The constructor runs InitializeComponent, and Dispose releases the component container
' before the base Form cleanup.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Microreader
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control field is WithEvents, so assigning a different control to the field detaches
    ''' Handles-bound handlers from the old object and attaches them to the new one automatically.
    ''' </summary>
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents COMPortToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TabControl_Main As System.Windows.Forms.TabControl
    Friend WithEvents TabPage_TX_Protocol As System.Windows.Forms.TabPage
    Friend WithEvents TB_MR_TX_Data As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button_Send As System.Windows.Forms.Button
    Friend WithEvents TabControl_TX_Protocol_Selection As System.Windows.Forms.TabControl
    Friend WithEvents TabPage_TX_Protocol_EasyCodeMode As System.Windows.Forms.TabPage
    Friend WithEvents TabPage_TX_Protocol_SetupMode As System.Windows.Forms.TabPage
    ''' <summary>
    ''' Inside the class Microreader, the bare name Microreader resolves to the class itself. The
    ''' Global prefix here and on the other protocol fields selects the root namespace, where the
    ''' clsEasy_Code_Mode, clsSetup_Mode, clsLegacy_Microreader_LMP and clsBit_Sequence_BSP types
    ''' are looked up.
    ''' </summary>
    Friend WithEvents Easy_Code_Mode1 As Global.Microreader.clsEasy_Code_Mode
    Friend WithEvents Setup_Mode1 As Global.Microreader.clsSetup_Mode
    Friend WithEvents TabPage_Reader_Debug As System.Windows.Forms.TabPage
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents CB_Reader_AddBCC As System.Windows.Forms.CheckBox
    Friend WithEvents CB_Reader_Calc_Length As System.Windows.Forms.CheckBox
    Friend WithEvents TB_Reader_RX As System.Windows.Forms.TextBox
    Friend WithEvents TB_Reader_TX As System.Windows.Forms.TextBox
    Friend WithEvents TB_Reader_Command As System.Windows.Forms.TextBox
    Friend WithEvents Button_Reader_Send As System.Windows.Forms.Button
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents ReaderSimulatorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TabPage_TX_Protocol_LegacyMicroreader As System.Windows.Forms.TabPage
    Friend WithEvents Legacy_Microreader_LMP1 As Global.Microreader.clsLegacy_Microreader_LMP
    Friend WithEvents TabPage_TX_Protocol_BitSequence As System.Windows.Forms.TabPage
    Friend WithEvents Bit_Sequence_BSP1 As Global.Microreader.clsBit_Sequence_BSP
    Friend WithEvents TabPage_Reader_Status As System.Windows.Forms.TabPage
    Friend WithEvents Button_Get_Reader_Status As System.Windows.Forms.Button
    Friend WithEvents TB_Reader_Config As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TB_MR_RX_Data As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox_LMR_Response_Decode As System.Windows.Forms.GroupBox
    Friend WithEvents TB_Tab_RX_Start As System.Windows.Forms.TextBox
    Friend WithEvents Label84 As System.Windows.Forms.Label
    Friend WithEvents TB_Tab_RX_RX As System.Windows.Forms.TextBox
    Friend WithEvents TB_Tab_RX_Statustext As System.Windows.Forms.TextBox
    Friend WithEvents TB_Tab_RX_Length As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox_Tab_RX_FBCC_OK As System.Windows.Forms.CheckBox
    Friend WithEvents TB_Tab_RX_Status As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox_Tab_RX_DBCC_OK As System.Windows.Forms.CheckBox
    Friend WithEvents TB_Tab_RX_Data As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox_Tab_RX_Startbyte As System.Windows.Forms.CheckBox
    Friend WithEvents TB_Tab_RX_BCC As System.Windows.Forms.TextBox
    Friend WithEvents Label83 As System.Windows.Forms.Label
    Friend WithEvents Label78 As System.Windows.Forms.Label
    Friend WithEvents Label82 As System.Windows.Forms.Label
    Friend WithEvents Label79 As System.Windows.Forms.Label
    Friend WithEvents Label81 As System.Windows.Forms.Label
    Friend WithEvents Label80 As System.Windows.Forms.Label
    Friend WithEvents GroupBox_Low_Bit_Frequency As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents CheckBox_Get_Lowbit_Frequency As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox_Low_Bit_Frequency As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Button_Determine_C_Trim_Value As System.Windows.Forms.Button
    Friend WithEvents TextBox_Determined_C_Trim_Value As System.Windows.Forms.TextBox
    Friend WithEvents Button_Reader_Clear As System.Windows.Forms.Button
    Friend WithEvents Button_Write_Reader_Status_to_XML As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Button_Read_Reader_Status_from_XML As System.Windows.Forms.Button
    Friend WithEvents TabPage_Script As System.Windows.Forms.TabPage
    Friend WithEvents TB_Script_Out As System.Windows.Forms.TextBox
    Friend WithEvents TB_Script_In As System.Windows.Forms.TextBox
    Friend WithEvents Button_TabPage_Script_Execute As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Button_TabPage_Script_Clear_Out As System.Windows.Forms.Button
    Friend WithEvents Button_TabPage_Script_Clear_In As System.Windows.Forms.Button
    Friend WithEvents CloseCOMPortToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Button_Restore_Reader_Status_to_XML As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents TabPage1_EMV As System.Windows.Forms.TabPage
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents TB_EMV_Reader_RX As System.Windows.Forms.TextBox
    Friend WithEvents TB_EMV_Reader_Command As System.Windows.Forms.TextBox
    Friend WithEvents Button_EMV_Reader_Send As System.Windows.Forms.Button
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents TB_EMV_Reader_RX_Reference As System.Windows.Forms.TextBox
    Friend WithEvents CB_EMV_Reader_Continuous As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TB_EMV_LoopCount As System.Windows.Forms.TextBox
    Friend WithEvents TB_EMV_ErrorCount As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox_EMV_FirstResponseReference As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBox_EMV_SelectCommand As System.Windows.Forms.ComboBox
    Friend WithEvents CB_EMV_Reader_StopOnError As System.Windows.Forms.CheckBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Button_Xoff As System.Windows.Forms.Button
    Friend WithEvents Button_Xon As System.Windows.Forms.Button
    Friend WithEvents Button_Reader_Xon As System.Windows.Forms.Button
    Friend WithEvents Button_Reader_Xoff As System.Windows.Forms.Button

    ''' <summary>
    ''' Public and created by a field initializer, which VB runs after the base constructor and
    ''' before the body of New. The helper therefore exists before InitializeComponent runs, and
    ''' other classes can reach it through the form instance.
    ''' </summary>
    Public SerialUtil As New clsSerialUtil
    ''' <summary>
    ''' The field holds a clsECM_Response_Display_short but is declared As Object. Every member
    ''' access through it is resolved late at run time, which needs Option Strict Off, and a
    ''' misspelled member fails only when that line executes.
    ''' </summary>
    Public ClsECM_Response_Display_short1 As Object = New clsECM_Response_Display_short

    ''' <summary>
    ''' An upper bound of 20 gives indices 0 through 20. Every slot is Nothing until code stores a
    ''' control in it, so any loop over the array meets Nothing in slots that were never filled.
    ''' </summary>
    Dim TB_Data_Array(20) As Control ' Array fuer eine Text mit 21 Feldern
    Dim HDX_Byte_Block As Boolean = False
    ''' <summary>
    ''' Starts as LegacyMR, so code that reads the protocol before any selection is made treats it
    ''' as the legacy protocol.
    ''' </summary>
    Dim SelectedProtocol As ProtocolType = ProtocolType.LegacyMR
    ''' <summary>
    ''' This flag and the two below default to False. Dim at class level makes them Private to the
    ''' form, so only code in this partial class can change them.
    ''' </summary>
    Dim FormLoaded As Boolean = False
    Dim BuildCommandFieldsActive As Boolean = False
    Dim Continuous_active As Boolean = False

    ''' <summary>
    ''' The control fields above stay Nothing until they are assigned, which designer-generated
    ''' forms do in InitializeComponent. Any setup added here that touches controls must come after
    ''' this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally ensures MyBase.Dispose runs even when disposing the container throws, so the
        ' base Form still releases its handle and child controls.
        Try
            ' When disposing is False the call comes from the finalizer, where other managed
            ' objects must not be touched, so the container is disposed only on an explicit
            ' Dispose. components stays Nothing when no component was added to a container, which
            ' the null check covers.
            If disposing AndAlso components IsNot Nothing Then
                ' Disposing a Container disposes each component that was added to it, so those
                ' components need no separate cleanup here.
                components.Dispose()
            End If
        Finally
            ' Passing disposing through lets Form release its own resources in the same mode,
            ' managed plus unmanaged on an explicit Dispose and unmanaged only from the finalizer.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
