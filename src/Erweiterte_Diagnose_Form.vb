' Partial Windows Forms class that holds the state for an extended diagnostics window: version
' constants, print components, serial-port flags, and buffers and counters for time logs, event
' logs, error codes and counter logs. Field initializers run in declaration order, and some call
' helper functions to build menu items before the constructor runs. The constructor then calls
' InitializeComponent to build the designer layout.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Erweiterte_Diagnose_Form
    Inherits System.Windows.Forms.Form

    Private Const Form_Version As String = "4.02"
    Private Const Build_Version As String = "160525"
    Private Const Log_Version As String = "V1.0"

    Private Form_Name As String = "Extended diagnostics"

    Friend WithEvents PrintPreviewDialog As PrintPreviewDialog
    Friend WithEvents PrintDialog As PrintDialog

    'for printing settings
    Private WithEvents Print_Document As New Drawing.Printing.PrintDocument

    Public RalreRix_Com_Flag As Boolean = False
    Public CommError As Boolean
    Public Com_Port As String = "COM1"

    ''' <summary>
    ''' Returns the handle of this program's active window, or zero when none of its windows is active.
    ''' </summary>
    Private Function GetActiveWindow() As IntPtr
        ' ActiveForm is the shared Form property, and it is Nothing when another application has
        ' focus.
        Dim active As Form = ActiveForm
        ' If evaluates only the chosen branch, so Handle is read only when a form is active.
        Return If(active Is Nothing, IntPtr.Zero, active.Handle)
    End Function
    Private Language As Byte = 1
    Private Read_Box_Name(2) As String

    Private Memory_Str As String
    Public TimeCnt As Long

    Private Background_Image As Image
    Private Msg_App_Count As String

    Private Log_SnFw_Str As String = ""
    Private Log_Time_Str As String = ""

    Private User_Password As String = ""
    Private Diagnose_User_Level As Byte

    Private CSV_Separator As New ToolStripTextBox
    Private Actuator_Type As Integer = 0 'Linear Eco Advanced

    'time_log varibales
    Private Time_Base_Str As String
    Private Time_Log_FPS As Integer = 0
    Private Time_Log_ScrollBar As New HScrollBar
    Private Time_Log_Zoom As Single = 1.0
    Private Time_Log_Jump_Flag As Byte = 0
    Private Time_Log_Jump_Time As Long = 0
    Private Time_Log_Text(10) As String
    Private Time_Log_Name(9) As String
    Private Time_Log_Unit(9) As String
    Private Time_Log_Scale(10), Time_Log_Offset(10) As Integer
    ''' <summary>
    ''' Holds fourteen powers of two, from 2^-6 (0.015625) up to 128. Index 6 gives 1.0, which
    ''' matches the starting Time_Log_Zoom.
    ''' </summary>
    Private Time_Log_Zoom_Lut() As Single = {2 ^ -6, 2 ^ -5, 2 ^ -4, 2 ^ -3, 2 ^ -2, 2 ^ -1, 1, 2, 4, 8, 16, 32, 64, 128}
    Private Read_Log_Cancel_Flag As Byte = 0
    ''' <summary>
    ''' VB bounds are upper limits, so this array starts as one row of eleven columns (0..10).
    ''' </summary>
    Private Time_Log_Array(0, 10) As Integer
    Private Time_Log_Array_Size As ULong = 2
    Private Time_Log_compressed_Size As Integer
    Private Time_Log_compressed_Array(0) As UInteger
    Private Time_Log_Memory_Size As Integer = 0
    Private Time_Log_Memory_usage As Integer = 0
    Private Read_Time_Log_Flag As Byte = 0
    ''' <summary>
    ''' Integer division gives 32768 \ 32 = 1024, and the lower limit below gives 0 \ 32 = 0.
    ''' </summary>
    Private Time_Log_Limit_up As Integer = 32768 \ 32
    Private Time_Log_Limit_down As Integer = 0 \ 32
    Private View_visible As Byte = 0

    ''---Event_log variables---
    Private Event_Log_Array(0, 2) As Long
    Private Event_Log_Extension_Array(0, 10) As Integer
    Private Event_Log_Array_Size As ULong = 0
    Private Event_Log_compressed_Size As Integer
    Private Event_Log_compressed_Array(0) As UInteger
    Private Event_Log_Name(4) As String
    Private Event_Log_Unit(9) As String
    Private Event_Log_Memory_Size As Integer = 0
    Private Event_Log_Memory_usage As Integer = 0
    Private Event_Time_Stamp As UInteger
    Private Read_Event_Log_Flag As Byte = 0

    Private Const Reboot_Error As Integer = 20 'for HW_Board[1]

    Private Error_Code As String
    Private Error_Codes(32) As String
    Private Error_Codes_Count(32) As Integer
    Private Error_Count_Total As Integer
    Private Diagnose_Time_Base As Integer
    Private Diagnose_Time_Index As Integer
    Private Diagnose_current_Time As Long
    Private Diagnose_Threshold As Integer

    ''''''Counter_Log''''''
    Private Counter_Array_Size As ULong = 40
    ''' <summary>
    ''' Counter_Array_Size must be declared first. Initializers run top to bottom, so the size is
    ''' already 40 here and the array has 41 elements (0..40).
    ''' </summary>
    Private Counter_Array(Counter_Array_Size) As UInteger
    Private Counter_Array_Name(13) As String
    Private Counter_Size As Integer = 10
    Private Read_Counter_Log_Flag As Byte = 0
    Private Read_Entire_Log_Flag As Byte = 0
    Private Delay_Time As Integer = 0

    Private Msg_Text(10) As String

    Private Settings_Menu As New ContextMenuStrip
    ''' <summary>
    ''' These calls run during field initialization, before InitializeComponent, so the items exist
    ''' before any designer code runs.
    ''' </summary>
    Private Settings_Item1 As ToolStripMenuItem = Create_Settings_Item("", "")
    Private Settings_Item2 As ToolStripMenuItem = Create_Settings_Item("", "")
    Private Settings_Item3 As ToolStripMenuItem = Create_Settings_Item("", "")

    Private CSV_Menu As New ContextMenuStrip
    ''' <summary>
    ''' Built with an empty caption like the settings items above, so its text must be set elsewhere
    ''' before it shows anything useful.
    ''' </summary>
    Private CSV_Label As ToolStripLabel = Create_CSV_Label("")

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' All field initializers above, including the menu and scrollbar objects, have already run
    ''' when InitializeComponent is called.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
