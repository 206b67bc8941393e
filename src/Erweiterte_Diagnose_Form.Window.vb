' Runs the main window of the extended diagnostics tool. It fills every language-dependent text,
' sets which controls each access level shows, keeps the layout in step with the window size, and
' reads the histogram, time log and event log through the MSComm1 port. Form_Load reads the
' registry, starts at access level 0, applies Language and builds the settings menu. Set_Language
' fills the name arrays (Time_Log_Name, Event_Log_Name and others) and then rebuilds the event log
' grid from them. Com_Port is chosen in the settings menu and used by open_Com on the next
' connection, and the CSV and view choices go through My.Settings.ed_Settings between sessions.
Imports System.Threading

Partial Public Class Erweiterte_Diagnose_Form
    Inherits System.Windows.Forms.Form

    ' -------------------------------------------------------------------------
    ' Sprachabhängige Texte
    ' -------------------------------------------------------------------------
    Private Sub Set_Language(ByVal l As Byte)
        ' Only the value 1 selects German. Every other value, including the 2 set by the
        ' "Englisch" menu entry, takes the English branch.
        If l = 1 Then ' 1 = Deutsch
            Form_Name = "Erweiterte Diagnose " & Form_Version
            ' Form_Name is appended to the fixed title prefix. Form_Load sets the window title
            ' again from the same Form_Name after building its menus.
            Me.Text = "QuavoLio " & Form_Name
            Msg_App_Count = "Das Programm läuft bereits. Möchten Sie eine zweite Instanz öffnen?"

            ' Only the three top-level settings entries are renamed here. The "Deutsch"/"Englisch"
            ' and COM sub-entries keep their fixed texts, which Settings_Menu_Click relies on when
            ' it compares item texts.
            Settings_Item1.Text = "Zugriffsberechtigung"
            Settings_Item2.Text = "Schnittstelle"
            Settings_Item3.Text = "Language/Sprache"
            GroupBox_Password.Text = "Passwort eingeben"

            ' Read_Box_Name has one title per log (0 histogram, 1 time log, 2 event log), matching
            ' the order in which read_entire_Log reads them.
            Read_Box_Name(0) = "Histogramm von QuavoLio auslesen"
            Read_Box_Name(1) = "Time Log von QuavoLio auslesen"
            Read_Box_Name(2) = "Event Log von QuavoLio auslesen"
            Button_read_entire.Text = "Log auslesen"
            Button_init_Memory.Text = "Speicher init"
            Button_export_Log.Text = "Log exportieren"
            Button_import_Log.Text = "Log importieren"
            Button_export_csv.Text = "CSV exportieren"
            Button_Print.Text = "Drucken"
            Button_read_Histogramm.Text = "Histogramm auslesen"
            Button_clear_Histogramm.Text = "Histogramm löschen"

            Button_read_Time_Log.Text = "Time-Log auslesen"
            Button_clear_Time_Log.Text = "Time-Log löschen"
            CSV_Label.Text = "Werte trennen mit"
            CheckBox_View.Text = "Ansicht"
            Time_Base_Str = "Zeitbasis"
            Time_Log_Text(0) = "Log Start"
            Time_Log_Text(1) = "Log Ende"
            Time_Log_Text(2) = "neuster Frame"
            Time_Log_Text(3) = "vergangen"
            ' Time_Log_Name is also used by init_Event_Log as the headers of grid columns 4 to 8,
            ' so these five names must stay in this order.
            Time_Log_Name(0) = "Sollwert"
            Time_Log_Name(1) = "Istwert"
            Time_Log_Name(2) = "Motorstrom"
            Time_Log_Name(3) = "Temperatur"
            Time_Log_Name(4) = "Position"
            For i = 0 To 4
                ' CheckedListBox_View must already hold six items. Items 0 to 4 follow
                ' Time_Log_Name, and item 5 is the event entry. Mono drops the check mark of an
                ' entry whose text is replaced, so it is set again.
                Dim View_Checked As Boolean = CheckedListBox_View.GetItemChecked(i)
                CheckedListBox_View.Items(i) = Time_Log_Name(i)
                CheckedListBox_View.SetItemChecked(i, View_Checked)
            Next
            CheckedListBox_View.Items(5) = "Events"
            Label_Threshold.Text = "Schwelle"
            Label_Sample_Rate.Text = "Abtastrate"
            Button_change_Settings.Text = "Einst. übernehmen"
            Memory_Str = "Speicherverbrauch"
            Label_Time_Log_Memory.Text = Memory_Str
            Label_Event_Log_Memory.Text = Memory_Str
            Button_read_Event_Log.Text = "Event-Log auslesen"
            Button_clear_Event_log.Text = "Event-Log löschen"

            ' Event_Log_Name(0) to (3) become the first four grid columns. Index 4 is filled here
            ' but is not used by init_Event_Log.
            Event_Log_Name(0) = "Vergangene Einschaltzeit"
            Event_Log_Name(1) = "Zeit seit dem Einschalten"
            Event_Log_Name(2) = "Event"
            Event_Log_Name(3) = "Info"
            Event_Log_Name(4) = "Einschaltzeit"
            Button_cancel_Log.Text = "Abbrechen"

            Button_cancel_Pas.Text = "Abbrechen"

            Error_Code = "Fehlercode "
            Error_Codes(0) = "Normaler Betrieb"
            Error_Codes(1) = "Antrieb im Inbetriebnahmelauf"
            Error_Codes(2) = "Antrieb nicht initialisiert"
            Error_Codes(3) = "Sollwertfehler"
            Error_Codes(4) = "Drehmomentfehler"
            Error_Codes(5) = "Failsafe-Fahrt ist ausgelöst"
            Error_Codes(6) = "Sollwertfehler des Prozess-Sensors"
            Error_Codes(7) = "mechanischer Fehler / Positionierung"
            Error_Codes(8) = "kritische/maximale Temperatur erreicht"
            Error_Codes(9) = "Elektronik-Fehler / CRC"
            Error_Codes(10) = "Verschleißgrenze erreicht"
            Error_Codes(11) = "Unterspannung der Versorgung"
            Error_Codes(12) = "Position überfahren"
            Error_Codes(13) = "Position nicht erreicht"
            Error_Codes(14) = "Antrieb nicht im AUTO-Modus"
            ' Reboot_Error is used as an index, so this text follows that constant and not a fixed
            ' slot.
            Error_Codes(Reboot_Error) = "Eingeschaltet"
            Error_Codes(21) = "Flash Speicher nicht initialisiert"
            Error_Codes(22) = "Zeitstempel Überlauf"

            Counter_Array_Name(0) = "Zählwerte:"
            Counter_Array_Name(1) = "Gesamtbetriebszeit"
            Counter_Array_Name(2) = "Motor Laufzeit"
            Counter_Array_Name(3) = "bei kritischer Temp."
            Counter_Array_Name(4) = "Antrieb eingeschaltet"
            Counter_Array_Name(5) = "Motorstarts"
            Counter_Array_Name(6) = "zurückgelegte Distanz"
            Counter_Array_Name(7) = "zurückgelegter Winkel"
            Counter_Array_Name(8) = "durchschn. Belastung"
            Counter_Array_Name(9) = "Reaktion"
            Counter_Array_Name(10) = "Ventilposition"
            Counter_Array_Name(11) = "Stop"
            Counter_Array_Name(12) = "Fahren"
            Counter_Array_Name(13) = "Oscillieren"
            ' Msg_Text(0) is shown after the port name when open_Com fails, for example "COM3 not
            ' available".
            Msg_Text(0) = "nicht verfügbar"
            Msg_Text(1) = "CRC Fehler"
            Msg_Text(2) = "Ungültige Log Datei"
            Msg_Text(3) = "Gesamten Flash initialisieren?"
            Msg_Text(4) = "Ändern der Einstellungen löscht den Time Log"
            Msg_Text(5) = "Histogramm löschen?"
            Msg_Text(6) = "Time Log löschen?"
            Msg_Text(7) = "Event Log löschen?"

        Else
            Form_Name = "Extended diagnostics " & Form_Version
            Me.Text = "QuavoLio " & Form_Name
            Msg_App_Count = "The program is already running. Would you like to open a second instance?"

            Settings_Item1.Text = "Access rights"
            Settings_Item2.Text = "Interface"
            Settings_Item3.Text = "Language/Sprache"
            GroupBox_Password.Text = "Enter password"

            Read_Box_Name(0) = "Reading Histogramm from QuavoLio"
            Read_Box_Name(1) = "Reading Time Log from QuavoLio"
            Read_Box_Name(2) = "Reading Event Log from QuavoLio"
            Button_read_entire.Text = "Read entire Log"
            Button_init_Memory.Text = "Init memory"
            Button_export_Log.Text = "Export log"
            Button_import_Log.Text = "Import log"
            Button_export_csv.Text = "Export csv"
            Button_Print.Text = "Print"
            Button_read_Histogramm.Text = "Read Histogramm"
            Button_clear_Histogramm.Text = "Clear Histogramm"

            Button_read_Time_Log.Text = "Read Time-Log"
            Button_clear_Time_Log.Text = "Clear Time-Log"
            CSV_Label.Text = "separate values with"
            CheckBox_View.Text = "View"
            Time_Base_Str = "Time base"
            Time_Log_Text(0) = "Log start"
            Time_Log_Text(1) = "Log end"
            Time_Log_Text(2) = "Newest frame"
            Time_Log_Text(3) = "passed"
            Time_Log_Name(0) = "Set value"
            Time_Log_Name(1) = "Actual value"
            Time_Log_Name(2) = "Motor current"
            Time_Log_Name(3) = "Temperature"
            Time_Log_Name(4) = "Position"

            For i = 0 To 4
                ' Mono drops the check mark of an entry whose text is replaced, so it is set again.
                Dim View_Checked As Boolean = CheckedListBox_View.GetItemChecked(i)
                CheckedListBox_View.Items(i) = Time_Log_Name(i)
                CheckedListBox_View.SetItemChecked(i, View_Checked)
            Next
            CheckedListBox_View.Items(5) = "Events"
            Label_Threshold.Text = "Threshold"
            Label_Sample_Rate.Text = "Sample rate"
            Button_change_Settings.Text = "Change Settings"
            Memory_Str = "Memory usage"
            Label_Time_Log_Memory.Text = Memory_Str
            Label_Event_Log_Memory.Text = Memory_Str
            Button_read_Event_Log.Text = "Read Event-Log"
            Button_clear_Event_log.Text = "Clear Event-Log"

            Event_Log_Name(0) = "Past operating time"
            Event_Log_Name(1) = "Time since power on"
            Event_Log_Name(2) = "Event"
            Event_Log_Name(3) = "Info"
            Event_Log_Name(4) = "Operating time"
            Button_cancel_Log.Text = "Cancel"

            Button_cancel_Pas.Text = "Cancel"

            Error_Code = "Error code "
            Error_Codes(0) = "Normal operation"
            Error_Codes(1) = "Actuator doing auto-commissioning"
            Error_Codes(2) = "Actuator not commissioned to the valve"
            Error_Codes(3) = "Set value error"
            Error_Codes(4) = "Torque error"
            Error_Codes(5) = "Failsafe action is started"
            Error_Codes(6) = "Set value error of the process sensor"
            Error_Codes(7) = "Mechanical / positioning error"
            Error_Codes(8) = "Critical / maximum temperature reached"
            Error_Codes(9) = "Electronics error / CRC"
            Error_Codes(10) = "Limit of wear reached"
            Error_Codes(11) = "Undervoltage at supply"
            Error_Codes(12) = "Position passed over"
            Error_Codes(13) = "Position not reached"
            Error_Codes(14) = "Actuator not in AUTO mode"
            Error_Codes(Reboot_Error) = "Power on"
            Error_Codes(21) = "Flash memory not initialized"
            Error_Codes(22) = "Time stamp overflow"

            Counter_Array_Name(0) = "Counter values:"
            Counter_Array_Name(1) = "Total operating time"
            Counter_Array_Name(2) = "Motor running time"
            Counter_Array_Name(3) = "at critical temp."
            Counter_Array_Name(4) = "Power on"
            Counter_Array_Name(5) = "Motor starts"
            Counter_Array_Name(6) = "Travel distance"
            Counter_Array_Name(7) = "Travel angle"
            Counter_Array_Name(8) = "Average load"
            Counter_Array_Name(9) = "Reaction"
            Counter_Array_Name(10) = "Valve position"
            Counter_Array_Name(11) = "Stop"
            Counter_Array_Name(12) = "Drive"
            Counter_Array_Name(13) = "Oscillate"
            Msg_Text(0) = "not available"
            Msg_Text(1) = "CRC Error"
            Msg_Text(2) = "Invalide Log file"
            Msg_Text(3) = "Initialize entire flash?"
            Msg_Text(4) = "Changing the setting will clear the Time Log"
            Msg_Text(5) = "Clear Histogramm?"
            Msg_Text(6) = "Clear Time Log?"
            Msg_Text(7) = "Clear Event Log?"

        End If

        ' Histogramm
        Counter_PictureBox.Refresh()
        Histogramm_PictureBox.Refresh()

        ' Event_Log
        init_Event_Log()
        Event_Log_decompress(Event_Log_compressed_Size)

        ' Time Log Memory (Übersetzung)
        Set_Time_Log_Memory_usage()

        ' Event Log Memory (Übersetzung)
        Set_Event_Log_Memory_usage()

    End Sub

    Private Sub Form_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' The full path of this executable is the key for counting running copies further down.
        Dim Own_File_Name As String = Process.GetCurrentProcess.MainModule.FileName
        Dim Copy_Count As Integer = 0

        ' KeyPreview makes the form get key events before the focused control, so the F5 handler
        ' works whichever control has focus.
        KeyPreview = True
        Background_Image = Me.BackgroundImage ' Hintergrundbild zwischenspeichern

        ' Arbeitsverzeichnis des Systems einstellen
        read_PSCS_Registry()

        ' Level 0 hides all reading, clearing and settings controls until a password is entered.
        Set_User_Level(0) ' Zugriffsberechtigung initialisieren

        ' Language umstellen
        Set_Language(Language)

        ' Checken ob das Programm schon läuft, dann Erlaubnis einholen, oder gleich abbrechen
        For Each p As Process In Process.GetProcesses
            Try
                If p.MainModule.FileName = Own_File_Name Then
                    Copy_Count = Copy_Count + 1
                End If
            Catch
            End Try
        Next

        ' OK keeps loading. Cancel closes the window while it is still being loaded.
        If Copy_Count > 1 Then
            If MessageBox.Show(Msg_App_Count, "QuavoLio " & Form_Name, MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = Windows.Forms.DialogResult.OK Then

            Else
                Me.Close()
            End If
        End If

        ' Settings initialisieren
        Create_Settings_Menu()

        ' CSV Settings initialisieren
        Create_CSV_Menu()

        ' Text für Main-Windows Form final zuweisen (wird ansonsten unabsichtlich übersetzt)
        Me.Text = "QuavoLio " & Form_Name

        ' Größe des Windows Form einstellen
        Me.Width = 1025
        ' The height 1015 is below the 1025 threshold in the Resize handler, so the time and event
        ' log groups start at their base heights.
        Me.Height = 1015

        'Versionsnummer einstellen
        Debug.Text = "Debug (Build " & Build_Version & ")"

        'CSV Settings laden
        Try
            ' ed_Settings index 0 holds the CSV separator and indexes 1 to 6 hold the check states
            ' of view items 0 to 5. Any failure, such as an empty or too short collection, falls
            ' back to ";" with every item checked.
            CSV_Separator.Text = My.Settings.ed_Settings(0)
            CheckedListBox_View.SetItemChecked(0, My.Settings.ed_Settings(1))
            CheckedListBox_View.SetItemChecked(1, My.Settings.ed_Settings(2))
            CheckedListBox_View.SetItemChecked(2, My.Settings.ed_Settings(3))
            CheckedListBox_View.SetItemChecked(3, My.Settings.ed_Settings(4))
            CheckedListBox_View.SetItemChecked(4, My.Settings.ed_Settings(5))
            CheckedListBox_View.SetItemChecked(5, My.Settings.ed_Settings(6))
        Catch
            CSV_Separator.Text = ";"
            CheckedListBox_View.SetItemChecked(0, True)
            CheckedListBox_View.SetItemChecked(1, True)
            CheckedListBox_View.SetItemChecked(2, True)
            CheckedListBox_View.SetItemChecked(3, True)
            CheckedListBox_View.SetItemChecked(4, True)
            CheckedListBox_View.SetItemChecked(5, True)
        End Try

        ' Passwort maskieren
        TextBox_Password.PasswordChar = "*"c

        ' These start indexes depend on the item lists defined in the designer.
        ComboBox_Zoom.SelectedIndex = 6
        ComboBox_Sample_Rate.SelectedIndex = 0
        ComboBox_Threshold.SelectedIndex = 1

        ' CSV_Box einstellen
        CheckedListBox_View.Left = CheckBox_View.Left + 5
        ' The view list is placed just under its "View" checkbox.
        CheckedListBox_View.Top = CheckBox_View.Top + 24

        Histogramm_PictureBox.Refresh()

        ' Für Print, PrintPreview initialisieren:
        PrintDialog = New PrintDialog()
        PrintPreviewDialog = New PrintPreviewDialog()

        ' The preview dialog opens at the same position and size as the main window.
        PrintPreviewDialog.Location = New Point(Me.Left, Me.Top)
        PrintPreviewDialog.ClientSize = New Size(Me.Width, Me.Height)
        PrintPreviewDialog.UseAntiAlias = True
    End Sub

    Private Sub Erweiterte_Diagnose_Form_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' The Lies_Diagnose call is made only if the port can be opened. It is the same call that
        ' read_entire_Log makes after a full read.
        If open_Com() = 1 Then
            Lies_Diagnose(98, 0, 0, 0, 0, 0, 1)
            MSComm1.Close()
        End If

        My.Settings.ed_Settings(0) = CSV_Separator.Text
        ' Each check state is stored as the byte 1 or 0 at index i+1. If that index does not exist
        ' yet, the assignment throws and the value is appended instead. On a first run the slots
        ' are therefore filled in order 1 to 6.
        For i As Long = 0 To 5
            Try
                My.Settings.ed_Settings(i + 1) = Convert.ToByte(CheckedListBox_View.GetItemChecked(i))
            Catch
                My.Settings.ed_Settings.Add(Convert.ToByte(CheckedListBox_View.GetItemChecked(i)))
            End Try
        Next
        ' Mono writes a collection changed in place as empty while it still counts as its default; set
        ' through the property, it is written whole.
        My.Settings.ed_Settings = My.Settings.ed_Settings
        ' Save writes the values assigned above, so the reassignment must come first.
        My.Settings.Save()

    End Sub

    ''' <summary>
    ''' Fills the unit, scale and offset tables for the five time log channels and the event log
    ''' units, then builds the ten grid columns. Column keys "0" to "9" match the column indexes.
    ''' Because the headers come from the name arrays, Set_Language has to fill those arrays before
    ''' this runs.
    ''' </summary>
    Private Sub init_Event_Log()
        ' Time Log Daten:
        Time_Log_Unit(0) = ""
        Time_Log_Scale(0) = &H400
        Time_Log_Offset(0) = &H400
        Time_Log_Unit(1) = ""
        Time_Log_Scale(1) = &H400
        Time_Log_Offset(1) = &H400
        Time_Log_Unit(2) = "A"
        Time_Log_Scale(2) = &H400
        Time_Log_Offset(2) = &H400
        Time_Log_Unit(3) = "°C"
        Time_Log_Scale(3) = 150
        Time_Log_Offset(3) = 120
        Time_Log_Unit(4) = ""
        Time_Log_Scale(4) = &H400
        Time_Log_Offset(4) = &H400

        ' Event Log Daten:

        Event_Log_Unit(0) = "%"
        Event_Log_Unit(1) = "%"
        Event_Log_Unit(2) = "%"
        Event_Log_Unit(3) = "°C"
        Event_Log_Unit(4) = ""
        DataGrid_Event_Log.Columns.Clear()
        For i = 0 To 3
            DataGrid_Event_Log.Columns.Add(CStr(i), Event_Log_Name(i))
        Next
        DataGrid_Event_Log.Columns.Add(CStr(4), Time_Log_Name(0))
        DataGrid_Event_Log.Columns.Add(CStr(5), Time_Log_Name(1))
        DataGrid_Event_Log.Columns.Add(CStr(6), Time_Log_Name(2))
        DataGrid_Event_Log.Columns.Add(CStr(7), Time_Log_Name(3))
        DataGrid_Event_Log.Columns.Add(CStr(8), Time_Log_Name(4))
        ' Column 9 gets no header and is hidden, so it can hold per-row data that is not shown.
        DataGrid_Event_Log.Columns.Add(CStr(9), "")
        DataGrid_Event_Log.Columns(9).Visible = False

        DataGrid_Event_Log.Columns(0).Width = 120
        DataGrid_Event_Log.Columns(1).Width = 120
        DataGrid_Event_Log.Columns(2).Width = 90
        DataGrid_Event_Log.Columns(3).Width = 250
        DataGrid_Event_Log.Columns(4).Width = 55
        DataGrid_Event_Log.Columns(5).Width = 55
        DataGrid_Event_Log.Columns(6).Width = 60
        DataGrid_Event_Log.Columns(7).Width = 65
        DataGrid_Event_Log.Columns(8).Width = 55

        ' Column 1, the time since power on, cannot be used to re-sort the rows.
        DataGrid_Event_Log.Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable

    End Sub


    ''' <summary>
    ''' Lays out the three group boxes from the window size. Widths are kept 40 pixels inside the
    ''' window, and any height above 1025 is split evenly between the time log and event log groups.
    ''' </summary>
    Private Sub Erweiterte_Diagnose_Form_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        PictureBox_Schloss_0.Left = Me.Width - 50
        ' Lock icon 1 sits exactly over icon 0. check_Password shows icon 1 only while level 10 or
        ' 20 is active.
        PictureBox_Schloss_1.Location = PictureBox_Schloss_0.Location
        GroupBox_Histogramm.Width = Me.Width - 40
        ' Below 1400 the counter box keeps a fixed width of 235 and the histogram takes the rest.
        ' For example, Me.Width 1025 gives a group width of 985, counter Left 734 and histogram
        ' width 720.
        If GroupBox_Histogramm.Width < 1400 Then
            Counter_PictureBox.Left = GroupBox_Histogramm.Width - 251
            Counter_PictureBox.Width = 235
            Counter_Size = 10
            Histogramm_PictureBox.Width = GroupBox_Histogramm.Width - 265
        Else
            Counter_PictureBox.Left = 1160
            Counter_PictureBox.Width = GroupBox_Histogramm.Width - 1160
            ' Counter_Size grows by 1 for every 10 pixels of counter width beyond 235. For
            ' example, a group width of 1460 gives a counter width of 300 and CInt(16.5) = 16,
            ' because CInt rounds a half to the even number.
            Counter_Size = CInt(10 + (Counter_PictureBox.Width - 235) / 10)
            Histogramm_PictureBox.Width = 1144
        End If
        GroupBox_Time_Log.Width = Me.Width - 40
        Time_Log_PictureBox.Width = GroupBox_Time_Log.Width - 9

        ProgressBar_Time_Log_Memory.Left = GroupBox_Time_Log.Width - 135
        Label_Time_Log_Memory.Left = GroupBox_Time_Log.Width - 135
        Button_change_Settings.Left = GroupBox_Time_Log.Width - 263
        ComboBox_Sample_Rate.Left = GroupBox_Time_Log.Width - 330
        Label_Sample_Rate.Left = GroupBox_Time_Log.Width - 330
        ComboBox_Threshold.Left = GroupBox_Time_Log.Width - 400
        Label_Threshold.Left = GroupBox_Time_Log.Width - 400

        GroupBox_Event_Log.Width = Me.Width - 40
        DataGrid_Event_Log.Width = GroupBox_Event_Log.Width - 35
        ProgressBar_Event_Log_Memory.Left = GroupBox_Event_Log.Width - 135
        Label_Event_Log_Memory.Left = GroupBox_Event_Log.Width - 135

        If Me.Height > 1025 Then
            ' For example, Me.Height 1125 adds 50 to each group, giving 384 and 366, and the event
            ' log group moves down to stay 6 pixels below the time log group.
            GroupBox_Time_Log.Height = CInt(334 + ((Me.Height - 1025) / 2))
            GroupBox_Event_Log.Height = CInt(316 + ((Me.Height - 1025) / 2))
            GroupBox_Event_Log.Top = GroupBox_Time_Log.Top + GroupBox_Time_Log.Height + 6
        Else
            GroupBox_Time_Log.Height = 334
            GroupBox_Event_Log.Height = 316
            ' In the base layout the event log group has a fixed top of 649.
            GroupBox_Event_Log.Top = 649
        End If

        Time_Log_PictureBox.Height = GroupBox_Time_Log.Height - 58
        DataGrid_Event_Log.Height = GroupBox_Event_Log.Height - 67

        ' The memory indicators are refreshed after their labels and progress bars have moved.
        Set_Time_Log_Memory_usage()
        Set_Event_Log_Memory_usage()


        Counter_PictureBox.Refresh()

    End Sub

    Private Sub Erweiterte_Diagnose_Form_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' F5 reloads the registry settings and rebuilds all language-dependent texts and the event
        ' log columns; rebuilding the columns removes the rows, so the grid is filled again.
        If e.KeyData = Keys.F5 Then
            read_PSCS_Registry()
            Set_Language(Language)
            init_Event_Log()
            Event_Log_decompress(Event_Log_compressed_Size)

        End If
    End Sub

    Private Sub PictureBox_Schloss_0_Click(sender As Object, e As EventArgs) Handles PictureBox_Schloss_0.Click
        TextBox_Password.Text = ""
        GroupBox_Password.Visible = True
        TextBox_Password.Select()
    End Sub

    Private Sub PictureBox_Schloss_1_Click(sender As Object, e As EventArgs) Handles PictureBox_Schloss_1.Click
        TextBox_Password.Text = ""
        GroupBox_Password.Visible = True
        TextBox_Password.Select()
    End Sub

    Private Sub Button_ok_Pas_Click(sender As Object, e As EventArgs) Handles Button_ok_Pas.Click
        check_Password()
    End Sub

    ''' <summary>
    ''' This runs on KeyDown despite its name, so Enter submits the password just as the OK button
    ''' does.
    ''' </summary>
    Private Sub TextBox_Password_KeyPress(sender As Object, e As KeyEventArgs) Handles TextBox_Password.KeyDown
        If e.KeyData = Keys.Enter Then
            check_Password()
        End If
    End Sub

    ''' <summary>
    ''' Cancelling also drops any access level granted earlier and hides the reading and clearing
    ''' controls again.
    ''' </summary>
    Private Sub Button_cancel_Pas_Click(sender As Object, e As EventArgs) Handles Button_cancel_Pas.Click
        TextBox_Password.Text = ""
        GroupBox_Password.Visible = False
        PictureBox_Schloss_1.Visible = False
        Diagnose_User_Level = 0
        Set_User_Level(Diagnose_User_Level)
    End Sub

    ''' <summary>
    ''' The text is compared with two fixed strings, which give level 10 or level 20. Any other
    ''' input, including an empty box, leaves level 0. The password box is hidden in every case.
    ''' </summary>
    Private Sub check_Password()
        GroupBox_Password.Visible = False
        Diagnose_User_Level = 0

        If TextBox_Password.Text = "SERVICE_PASSWORD" Then
            PictureBox_Schloss_1.Visible = True
            Diagnose_User_Level = 10
        Else
            If TextBox_Password.Text = "DEVELOPER_PASSWORD" Then
                PictureBox_Schloss_1.Visible = True
                Diagnose_User_Level = 20
            Else
                PictureBox_Schloss_1.Visible = False
                Diagnose_User_Level = 0
            End If
        End If

        Set_User_Level(Diagnose_User_Level)
    End Sub

    ''' <summary>
    ''' Level 10 shows reading and time log settings but hides every clear and init button. Level 20
    ''' also shows those and Button_Debug. Any other value is treated as level 0.
    ''' </summary>
    Private Sub Set_User_Level(ByVal level As Byte)

        Select Case level
            Case 10
                Button_init_Memory.Visible = False
                Button_clear_Histogramm.Visible = False
                Button_clear_Time_Log.Visible = False
                Button_clear_Event_log.Visible = False
                Button_read_Histogramm.Visible = True
                Button_read_Time_Log.Visible = True
                Button_read_Event_Log.Visible = True
                Label_Threshold.Visible = True
                ComboBox_Threshold.Visible = True
                Label_Sample_Rate.Visible = True
                ComboBox_Sample_Rate.Visible = True
                Button_change_Settings.Visible = True
                ' With the read buttons shown, the histogram starts at top 54 and is 204 high. At
                ' level 0 it is 248 high from top 10. Both end at 258, so the histogram takes up
                ' the space freed by the hidden buttons.
                Histogramm_PictureBox.Height = 204
                Histogramm_PictureBox.Top = 54
                Histogramm_PictureBox.Refresh()
                Button_Debug.Visible = False

            Case 20
                Button_init_Memory.Visible = True
                Button_clear_Histogramm.Visible = True
                Button_clear_Time_Log.Visible = True
                Button_clear_Event_log.Visible = True
                Button_read_Histogramm.Visible = True
                Button_read_Time_Log.Visible = True
                Button_read_Event_Log.Visible = True
                Label_Threshold.Visible = True
                ComboBox_Threshold.Visible = True
                Label_Sample_Rate.Visible = True
                ComboBox_Sample_Rate.Visible = True
                Button_change_Settings.Visible = True
                Histogramm_PictureBox.Height = 204
                Histogramm_PictureBox.Top = 54
                Histogramm_PictureBox.Refresh()
                Button_Debug.Visible = True


            Case Else ' = 0 Benutzer
                Button_init_Memory.Visible = False
                Button_clear_Histogramm.Visible = False
                Button_clear_Time_Log.Visible = False
                Button_clear_Event_log.Visible = False
                Button_read_Histogramm.Visible = False
                Button_read_Time_Log.Visible = False
                Button_read_Event_Log.Visible = False
                Label_Threshold.Visible = False
                ComboBox_Threshold.Visible = False
                Label_Sample_Rate.Visible = False
                ComboBox_Sample_Rate.Visible = False
                Button_change_Settings.Visible = False
                Histogramm_PictureBox.Height = 248
                Histogramm_PictureBox.Top = 10
                Histogramm_PictureBox.Refresh()
                Button_Debug.Visible = False
        End Select

    End Sub

    ''' <summary>
    ''' Returns 1 once the port named by Com_Port is open and 0 after ten failed attempts. A port
    ''' that is already open is closed first, so the port name can be changed.
    ''' </summary>
    Public Function open_Com() As Byte
        Dim i As Integer
        Dim i_end As Integer = 10

        If MSComm1.IsOpen Then
            MSComm1.Close()
        End If

        MSComm1.PortName = Com_Port
        ' Den Port mehrmals versuchen zu öffnen
        For i = 0 To i_end - 1
            Try
                MSComm1.Open()

            Catch
            End Try
            If MSComm1.IsOpen Then Exit For
            Cursor.Current = Cursors.WaitCursor
            Thread.Sleep(300)
        Next

        Cursor.Current = Cursors.Default
        If i = i_end Then
            Return 0
        Else
            Return 1
        End If

    End Function

    ''' <summary>
    ''' Builds the settings menu: entries COM1 to COM65 under Settings_Item2, two language entries
    ''' under Settings_Item3, and the three top-level entries with separators between them. Every
    ''' entry created here runs Settings_Menu_Click when clicked.
    ''' </summary>
    Sub Create_Settings_Menu()
        Dim aSettingsItem As ToolStripMenuItem

        ' COM-Ports eintragen
        For i = 1 To 65
            aSettingsItem = Create_Settings_Item("COM" & i.ToString)
            Create_Settings_SubItem(Settings_Item2, aSettingsItem)
        Next
        aSettingsItem.AutoSize = False
        aSettingsItem.Height = -1200

        aSettingsItem = Create_Settings_Item("Deutsch")
        Create_Settings_SubItem(Settings_Item3, aSettingsItem)

        aSettingsItem = Create_Settings_Item("Englisch")
        Create_Settings_SubItem(Settings_Item3, aSettingsItem)

        ' Zugriffsberechtigung, Schnittstelle und Language mit Abständen eintragen
        Settings_Menu.Items.Add(Settings_Item1)
        Settings_Menu.Items.Add(New ToolStripSeparator)
        Settings_Menu.Items.Add(Settings_Item2)
        Settings_Menu.Items.Add(New ToolStripSeparator)
        Settings_Menu.Items.Add(Settings_Item3)

    End Sub

    ''' <summary>
    ''' The name argument is optional and empty by default. The click handler is attached when the
    ''' item is built.
    ''' </summary>
    Private Function Create_Settings_Item(ByVal text As String, Optional name As String = "") As ToolStripMenuItem
        Return New ToolStripMenuItem(text, Nothing, AddressOf Settings_Menu_Click, name)
    End Function

    Private Sub Create_Settings_SubItem(ByVal owner As ToolStripMenuItem, ByVal item As ToolStripMenuItem)
        owner.DropDownItems.Add(item)
        ' Removing the handler from the owner means that opening a drop-down does not run
        ' Settings_Menu_Click for the parent entry itself.
        RemoveHandler owner.Click, AddressOf Settings_Menu_Click
    End Sub

    ''' <summary>
    ''' Finds the action from the clicked entry's text. An entry starting with "COM" only sets
    ''' Com_Port, which takes effect at the next open_Com call.
    ''' </summary>
    Private Sub Settings_Menu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim aItem As ToolStripMenuItem = CType(sender, ToolStripMenuItem)

        'Com_Port
        If Mid(aItem.Text, 1, 3) = "COM" Then
            Com_Port = aItem.Text
        End If

        ' Zugriffberechtigung
        If aItem.Text = Settings_Item1.Text Then
            TextBox_Password.Text = ""
            GroupBox_Password.Visible = True
            TextBox_Password.Select()
        End If

        ' Language
        If aItem.Text = "Deutsch" Then
            ' Language keeps the choice for the rest of the session and for the F5 reload.
            ' Set_Language applies it at once.
            Language = 1
            Set_Language(Language)
        End If

        If aItem.Text = "Englisch" Then
            Language = 2
            Set_Language(Language)
        End If

    End Sub

    ''' <summary>
    ''' A left click opens the port, reads all three logs and closes the port, or shows the port
    ''' name with the "not available" text if opening fails. A right click opens the settings menu
    ''' instead.
    ''' </summary>
    Private Sub Button_read_entire_MouseDown(sender As Object, e As MouseEventArgs) Handles Button_read_entire.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If open_Com() <> 0 Then
                read_entire_Log()
                MSComm1.Close()
            Else
                MsgBox(Com_Port & " " & Msg_Text(0), MsgBoxStyle.Exclamation)
                Exit Sub
            End If
        End If

        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' „Kontextmenu“ anzeigen

            Settings_Menu.Show(Me, e.Location + CType(Button_read_entire.Location, Size))

        End If

    End Sub

    ''' <summary>
    ''' Reads the histogram, time log and event log in that order, only while the port is open.
    ''' Read_Entire_Log_Flag is 1 for the whole run and is checked again at the end.
    ''' </summary>
    Private Sub read_entire_Log()

        If MSComm1.IsOpen Then
            Read_Entire_Log_Flag = 1
            read_Histogramm()
            ' A read that sets Read_Log_Cancel_Flag to 1 skips the remaining logs.
            If Read_Log_Cancel_Flag <> 1 Then
                read_Time_Log()
                If Read_Log_Cancel_Flag <> 1 Then
                    read_Event_Log()
                End If
            End If
        End If

        ' The cancel flag is reset even when no read ran, so the next single or full read does not
        ' start as cancelled.
        Read_Log_Cancel_Flag = 0

        ' The flag can only be 1 here if the port was open at the start, so the final
        ' Lies_Diagnose call is made only after a full read was attempted, whether or not it was
        ' cancelled.
        If Read_Entire_Log_Flag = 1 Then ' Power ON am Schluss setzen, wenn vorher Read_Entire wurde, ansonsten gibt es bei Power ON ein ERROR
            Lies_Diagnose(98, 0, 0, 0, 0, 0, 1)
            Read_Entire_Log_Flag = 0
        End If
    End Sub

End Class
