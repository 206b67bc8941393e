Imports System.IO
Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading
Imports Microsoft.Win32
Imports RalreRix

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program's windows on one UI thread, as the program does (its default instances belong to the
''' thread that made them), reaches its private members and answers its dialogs.
''' </summary>
Friend Module Harness
    Private Invoker As Control
    Friend ReadOnly Top As String = Find_Top()

    Private Function Find_Top() As String
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until Directory.Exists(Path.Combine(dir, "stubs"))
            dir = Path.GetDirectoryName(dir.TrimEnd("/"c))
        Loop
        Return dir
    End Function

    ''' <summary>Runs the action on the UI thread and passes on what it throws.</summary>
    Sub OnUI(action As Action)
        If Invoker Is Nothing Then
            Dim ready As New ManualResetEvent(False)
            Dim ui As New Thread(Sub()
                                     AddHandler Application.ThreadException, AddressOf Loop_Exception
                                     ' The tests begin from the default settings; Mono resets only settings already read.
                                     Dim saved As Specialized.StringCollection = RalreRix.My.MySettings.Default.ed_Settings
                                     RalreRix.My.MySettings.Default.Reset()
                                     Invoker = New Control()
                                     Invoker.CreateControl()
                                     ready.Set()
                                     Application.Run()
                                 End Sub)
            ui.SetApartmentState(ApartmentState.STA)
            ui.IsBackground = True
            ui.Start()
            ready.WaitOne()
        End If
        Dim failure As Exception = Nothing
        Invoker.Invoke(New MethodInvoker(Sub()
                                             Try
                                                 action()
                                             Catch ex As Exception
                                                 failure = ex
                                             End Try
                                         End Sub))
        If failure Is Nothing Then failure = In_Loop
        In_Loop = Nothing
        If failure IsNot Nothing Then ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    Private In_Loop As Exception

    ''' <summary>
    ''' Keeps what the message loop throws for the running test, but for late events of the window manager to
    ''' a main window that a test has already disposed.
    ''' </summary>
    Private Sub Loop_Exception(sender As Object, e As ThreadExceptionEventArgs)
        If Not TypeOf e.Exception Is ObjectDisposedException AndAlso In_Loop Is Nothing Then In_Loop = e.Exception
    End Sub

    ''' <summary>Writes the registry key that read_PSCS_Registry reads.</summary>
    Sub Set_Key(port As String, language As Integer)
        Using key As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\CyvaTor GmbH\PSCS\3.x")
            key.SetValue("COMPORT", port)
            key.SetValue("Language", language)
        End Using
    End Sub

    ''' <summary>Makes and shows a new main window as My.Application does (on the UI thread).</summary>
    Function New_Form(port As String, Optional language As Integer = 2) As Erweiterte_Diagnose_Form
        Set_Key(port, language)
        RalreRix.My.MyProject.Forms.Erweiterte_Diagnose_Form = Nothing
        Dim form As Erweiterte_Diagnose_Form = RalreRix.My.MyProject.Forms.Erweiterte_Diagnose_Form
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>Starts the actuator stand-in, makes the main window on its port and enters the password.</summary>
    Sub With_Device(password As String, test As Action(Of Erweiterte_Diagnose_Form, Actuator), ParamArray lines() As String)
        Using device As New Actuator(lines)
            OnUI(Sub()
                     Dim form As Erweiterte_Diagnose_Form = New_Form(device.Port)
                     Log_In(form, password)
                     test(form, device)
                 End Sub)
        End Using
    End Sub

    ''' <summary>Clicks the lock icon, types the password and clicks OK.</summary>
    Sub Log_In(form As Erweiterte_Diagnose_Form, password As String)
        Call_(form.PictureBox_Schloss_0, "OnClick", EventArgs.Empty)
        form.TextBox_Password.Text = password
        form.Button_ok_Pas.PerformClick()
    End Sub

    ''' <summary>The field of that name, also where a base class declares it.</summary>
    Private Function Field(target As Object, name As String) As FieldInfo
        Dim type As Type = target.GetType()
        Do While type.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public) Is Nothing
            type = type.BaseType
        Loop
        Return type.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
    End Function

    ''' <summary>Left-clicks "Read entire Log" as the user does.</summary>
    Function Read_All(form As Erweiterte_Diagnose_Form) As Erweiterte_Diagnose_Form
        Call_(form.Button_read_entire, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
        Return form
    End Function

    Function Get_(target As Object, name As String) As Object
        Return Field(target, name).GetValue(target)
    End Function

    Sub Set_(target As Object, name As String, value As Object)
        Field(target, name).SetValue(target, value)
    End Sub

    Function Call_(target As Object, name As String, ParamArray args() As Object) As Object
        Try
            Return target.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(target, args)
        Catch ex As TargetInvocationException
            ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Runs the action while answering the dialogs it opens, in turn: a button text for a message box ("OK",
    ''' "Cancel"), a file name for a file dialog, "OK" for the printer dialog; a print preview is closed once
    ''' it has printed. Returns the texts of the message boxes shown.
    ''' </summary>
    Function Answering(answers() As String, action As Action) As List(Of String)
        Dim shown As New List(Of String)
        Dim queue As New Queue(Of String)(answers)
        Dim handled As New HashSet(Of Form)
        Dim timer As New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each dialog As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    If Not dialog.Visible OrElse handled.Contains(dialog) Then Continue For
                    Select Case dialog.GetType().Name
                        Case "MessageBoxForm"
                            handled.Add(dialog)
                            shown.Add(Get_(dialog, "msgbox_text"))
                            Dim answer As String = queue.Dequeue()
                            For Each button As Button In Get_(dialog, "buttons")
                                If button IsNot Nothing AndAlso button.Text = answer Then button.PerformClick()
                            Next
                        Case "DialogForm"
                            handled.Add(dialog)
                            Dim owner As Object = Get_(dialog, "owner")
                            If TypeOf owner Is FileDialog Then
                                Get_(owner, "fileNameComboBox").Text = queue.Dequeue()
                                Get_(owner, "openSaveButton").PerformClick()
                            Else
                                queue.Dequeue()
                                Get_(owner, "accept_button").PerformClick()
                            End If
                        Case "PrintPreviewDialog"
                            ' The preview has printed once its page list is made.
                            If Get_(Get_(dialog, "print_preview"), "page_infos") IsNot Nothing Then
                                handled.Add(dialog)
                                dialog.Close()
                            End If
                    End Select
                Next
            End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Dispose()
        End Try
        Return shown
    End Function

End Module

''' <summary>A pseudo-terminal whose other end runs a command, made by socat; Port is the name to open.</summary>
Friend Class Pty
    Implements IDisposable
    Friend ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Friend ReadOnly Port As String = Path.Combine(Folder, "COM1")
    Private Socat As Process

    Protected Sub Start(command As String)
        Socat = Process.Start("socat", "PTY,link=" & Port & ",raw,echo=0 ""EXEC:" & command & """")
        Do Until File.Exists(Port)
            Thread.Sleep(20)
        Loop
    End Sub

    Sub New(Optional command As String = Nothing)
        Directory.CreateDirectory(Folder)
        If command IsNot Nothing Then Start(command)
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        Socat.Kill()
        Socat.WaitForExit()
    End Sub
End Class

''' <summary>The actuator stand-in on a pseudo-terminal, with its own copy of the data file.</summary>
Friend Class Actuator
    Inherits Pty
    Friend ReadOnly Data As String = Path.Combine(Folder, "actuator.dat")

    ''' <summary>Lines given here are added to the data file and take the place of earlier ones.</summary>
    Sub New(ParamArray lines() As String)
        File.Copy(Path.Combine(Top, "stubs", "actuator.dat"), Data)
        File.AppendAllLines(Data, lines)
        Start("dotnet " & Top & "/stubs/actuator/bin/Release/net10.0/Actuator.dll " & Data)
    End Sub
End Class
