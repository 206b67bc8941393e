Partial Class Erweiterte_Diagnose_Form
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Erweiterte_Diagnose_Form))
        Me.MSComm1 = New System.IO.Ports.SerialPort(Me.components)
        Me.Button_read_Time_Log = New System.Windows.Forms.Button()
        Me.Time_Log_Tick = New System.Windows.Forms.Timer(Me.components)
        Me.Button_clear_Time_Log = New System.Windows.Forms.Button()
        Me.Button_change_Settings = New System.Windows.Forms.Button()
        Me.DataGrid_Event_Log = New System.Windows.Forms.DataGridView()
        Me.Button_clear_Event_log = New System.Windows.Forms.Button()
        Me.Button_read_Event_Log = New System.Windows.Forms.Button()
        Me.GroupBox_read_Log = New System.Windows.Forms.GroupBox()
        Me.Label_read_Log = New System.Windows.Forms.Label()
        Me.Button_cancel_Log = New System.Windows.Forms.Button()
        Me.ProgressBar_read_Log = New System.Windows.Forms.ProgressBar()
        Me.Time_Log_PictureBox = New System.Windows.Forms.PictureBox()
        Me.Histogramm_PictureBox = New System.Windows.Forms.PictureBox()
        Me.Button_read_Histogramm = New System.Windows.Forms.Button()
        Me.Label_Time_Log_Memory = New System.Windows.Forms.Label()
        Me.ProgressBar_Time_Log_Memory = New System.Windows.Forms.ProgressBar()
        Me.ProgressBar_Event_Log_Memory = New System.Windows.Forms.ProgressBar()
        Me.Label_Event_Log_Memory = New System.Windows.Forms.Label()
        Me.Button_init_Memory = New System.Windows.Forms.Button()
        Me.Button_export_Log = New System.Windows.Forms.Button()
        Me.Button_import_Log = New System.Windows.Forms.Button()
        Me.Counter_PictureBox = New System.Windows.Forms.PictureBox()
        Me.Button_clear_Histogramm = New System.Windows.Forms.Button()
        Me.Button_read_entire = New System.Windows.Forms.Button()
        Me.GroupBox_Histogramm = New System.Windows.Forms.GroupBox()
        Me.GroupBox_Password = New System.Windows.Forms.GroupBox()
        Me.TextBox_Password = New System.Windows.Forms.TextBox()
        Me.Button_ok_Pas = New System.Windows.Forms.Button()
        Me.Button_cancel_Pas = New System.Windows.Forms.Button()
        Me.GroupBox_Time_Log = New System.Windows.Forms.GroupBox()
        Me.CheckBox_View = New System.Windows.Forms.CheckBox()
        Me.CheckedListBox_View = New System.Windows.Forms.CheckedListBox()
        Me.Label_Threshold = New System.Windows.Forms.Label()
        Me.ComboBox_Threshold = New System.Windows.Forms.ComboBox()
        Me.Label_Sample_Rate = New System.Windows.Forms.Label()
        Me.Label_Time_Log_Zoom = New System.Windows.Forms.Label()
        Me.ComboBox_Sample_Rate = New System.Windows.Forms.ComboBox()
        Me.ComboBox_Zoom = New System.Windows.Forms.ComboBox()
        Me.GroupBox_Event_Log = New System.Windows.Forms.GroupBox()
        Me.Logo_PictureBox = New System.Windows.Forms.PictureBox()
        Me.Timer_View = New System.Windows.Forms.Timer(Me.components)
        Me.Button_Print = New System.Windows.Forms.Button()
        Me.Timer_Delay = New System.Windows.Forms.Timer(Me.components)
        Me.Button_export_csv = New System.Windows.Forms.Button()
        Me.Timer_Com = New System.Windows.Forms.Timer(Me.components)
        Me.PictureBox_Schloss_0 = New System.Windows.Forms.PictureBox()
        Me.PictureBox_Schloss_1 = New System.Windows.Forms.PictureBox()
        Me.Button_Debug = New System.Windows.Forms.Button()
        Me.Timer_FPS = New System.Windows.Forms.Timer(Me.components)
        Me.Timer_Progressbar = New System.Windows.Forms.Timer(Me.components)
        CType(Me.DataGrid_Event_Log, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox_read_Log.SuspendLayout()
        CType(Me.Time_Log_PictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Histogramm_PictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Counter_PictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox_Histogramm.SuspendLayout()
        Me.GroupBox_Password.SuspendLayout()
        Me.GroupBox_Time_Log.SuspendLayout()
        Me.GroupBox_Event_Log.SuspendLayout()
        CType(Me.Logo_PictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox_Schloss_0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox_Schloss_1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MSComm1
        '
        Me.MSComm1.BaudRate = 4800
        Me.MSComm1.PortName = "COM4"
        '
        'Button_read_Time_Log
        '
        Me.Button_read_Time_Log.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Button_read_Time_Log.Location = New System.Drawing.Point(15, 19)
        Me.Button_read_Time_Log.Name = "Button_read_Time_Log"
        Me.Button_read_Time_Log.Size = New System.Drawing.Size(119, 25)
        Me.Button_read_Time_Log.TabIndex = 0
        Me.Button_read_Time_Log.Text = "Read Time Log"
        Me.Button_read_Time_Log.UseVisualStyleBackColor = False
        '
        'Time_Log_Tick
        '
        Me.Time_Log_Tick.Enabled = True
        Me.Time_Log_Tick.Interval = 50
        '
        'Button_clear_Time_Log
        '
        Me.Button_clear_Time_Log.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Button_clear_Time_Log.ForeColor = System.Drawing.Color.Red
        Me.Button_clear_Time_Log.Location = New System.Drawing.Point(140, 19)
        Me.Button_clear_Time_Log.Name = "Button_clear_Time_Log"
        Me.Button_clear_Time_Log.Size = New System.Drawing.Size(119, 25)
        Me.Button_clear_Time_Log.TabIndex = 584
        Me.Button_clear_Time_Log.Text = "Clear Time Log"
        Me.Button_clear_Time_Log.UseVisualStyleBackColor = False
        '
        'Button_change_Settings
        '
        Me.Button_change_Settings.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Button_change_Settings.ForeColor = System.Drawing.Color.Red
        Me.Button_change_Settings.Location = New System.Drawing.Point(722, 19)
        Me.Button_change_Settings.Name = "Button_change_Settings"
        Me.Button_change_Settings.Size = New System.Drawing.Size(119, 25)
        Me.Button_change_Settings.TabIndex = 585
        Me.Button_change_Settings.Text = "Change Settings"
        Me.Button_change_Settings.UseVisualStyleBackColor = False
        '
        'DataGrid_Event_Log
        '
        Me.DataGrid_Event_Log.AllowUserToAddRows = False
        Me.DataGrid_Event_Log.AllowUserToDeleteRows = False
        Me.DataGrid_Event_Log.AllowUserToResizeColumns = False
        Me.DataGrid_Event_Log.AllowUserToResizeRows = False
        DataGridViewCellStyle15.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGrid_Event_Log.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle15
        Me.DataGrid_Event_Log.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DataGrid_Event_Log.BackgroundColor = System.Drawing.Color.White
        Me.DataGrid_Event_Log.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGrid_Event_Log.Location = New System.Drawing.Point(17, 54)
        Me.DataGrid_Event_Log.MultiSelect = False
        Me.DataGrid_Event_Log.Name = "DataGrid_Event_Log"
        Me.DataGrid_Event_Log.ReadOnly = True
        Me.DataGrid_Event_Log.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGrid_Event_Log.ShowEditingIcon = False
        Me.DataGrid_Event_Log.Size = New System.Drawing.Size(950, 249)
        Me.DataGrid_Event_Log.TabIndex = 589
        '
        'Button_clear_Event_log
        '
        Me.Button_clear_Event_log.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Button_clear_Event_log.ForeColor = System.Drawing.Color.Red
        Me.Button_clear_Event_log.Location = New System.Drawing.Point(142, 19)
        Me.Button_clear_Event_log.Name = "Button_clear_Event_log"
        Me.Button_clear_Event_log.Size = New System.Drawing.Size(119, 25)
        Me.Button_clear_Event_log.TabIndex = 590
        Me.Button_clear_Event_log.Text = "Clear Event Log"
        Me.Button_clear_Event_log.UseVisualStyleBackColor = False
        '
        'Button_read_Event_Log
        '
        Me.Button_read_Event_Log.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Button_read_Event_Log.Location = New System.Drawing.Point(17, 19)
        Me.Button_read_Event_Log.Name = "Button_read_Event_Log"
        Me.Button_read_Event_Log.Size = New System.Drawing.Size(119, 25)
        Me.Button_read_Event_Log.TabIndex = 593
        Me.Button_read_Event_Log.Text = "Read Event Log"
        Me.Button_read_Event_Log.UseVisualStyleBackColor = False
        '
        'GroupBox_read_Log
        '
        Me.GroupBox_read_Log.Controls.Add(Me.Label_read_Log)
        Me.GroupBox_read_Log.Controls.Add(Me.Button_cancel_Log)
        Me.GroupBox_read_Log.Controls.Add(Me.ProgressBar_read_Log)
        Me.GroupBox_read_Log.Location = New System.Drawing.Point(330, 753)
        Me.GroupBox_read_Log.Name = "GroupBox_read_Log"
        Me.GroupBox_read_Log.Size = New System.Drawing.Size(401, 84)
        Me.GroupBox_read_Log.TabIndex = 599
        Me.GroupBox_read_Log.TabStop = False
        Me.GroupBox_read_Log.Text = "Reading Time Log from QuavoLio"
        Me.GroupBox_read_Log.Visible = False
        '
        'Label_read_Log
        '
        Me.Label_read_Log.AutoSize = True
        Me.Label_read_Log.Location = New System.Drawing.Point(6, 58)
        Me.Label_read_Log.Name = "Label_read_Log"
        Me.Label_read_Log.Size = New System.Drawing.Size(10, 13)
        Me.Label_read_Log.TabIndex = 2
        Me.Label_read_Log.Text = "-"
        '
        'Button_cancel_Log
        '
        Me.Button_cancel_Log.Location = New System.Drawing.Point(276, 52)
        Me.Button_cancel_Log.Name = "Button_cancel_Log"
        Me.Button_cancel_Log.Size = New System.Drawing.Size(119, 25)
        Me.Button_cancel_Log.TabIndex = 1
        Me.Button_cancel_Log.Text = "Cancel"
        Me.Button_cancel_Log.UseVisualStyleBackColor = True
        '
        'ProgressBar_read_Log
        '
        Me.ProgressBar_read_Log.Location = New System.Drawing.Point(6, 19)
        Me.ProgressBar_read_Log.Maximum = 999
        Me.ProgressBar_read_Log.Name = "ProgressBar_read_Log"
        Me.ProgressBar_read_Log.Size = New System.Drawing.Size(389, 27)
        Me.ProgressBar_read_Log.Step = 1
        Me.ProgressBar_read_Log.TabIndex = 0
        '
        'Time_Log_PictureBox
        '
        Me.Time_Log_PictureBox.BackColor = System.Drawing.Color.Transparent
        Me.Time_Log_PictureBox.Location = New System.Drawing.Point(6, 48)
        Me.Time_Log_PictureBox.Name = "Time_Log_PictureBox"
        Me.Time_Log_PictureBox.Size = New System.Drawing.Size(976, 276)
        Me.Time_Log_PictureBox.TabIndex = 580
        Me.Time_Log_PictureBox.TabStop = False
        '
        'Histogramm_PictureBox
        '
        Me.Histogramm_PictureBox.BackColor = System.Drawing.Color.Transparent
        Me.Histogramm_PictureBox.Location = New System.Drawing.Point(6, 54)
        Me.Histogramm_PictureBox.Name = "Histogramm_PictureBox"
        Me.Histogramm_PictureBox.Size = New System.Drawing.Size(720, 204)
        Me.Histogramm_PictureBox.TabIndex = 608
        Me.Histogramm_PictureBox.TabStop = False
        '
        'Button_read_Histogramm
        '
        Me.Button_read_Histogramm.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Button_read_Histogramm.Location = New System.Drawing.Point(15, 19)
        Me.Button_read_Histogramm.Name = "Button_read_Histogramm"
        Me.Button_read_Histogramm.Size = New System.Drawing.Size(119, 25)
        Me.Button_read_Histogramm.TabIndex = 609
        Me.Button_read_Histogramm.Text = "Read Histogramm"
        Me.Button_read_Histogramm.UseVisualStyleBackColor = False
        '
        'Label_Time_Log_Memory
        '
        Me.Label_Time_Log_Memory.AutoSize = True
        Me.Label_Time_Log_Memory.Location = New System.Drawing.Point(847, 10)
        Me.Label_Time_Log_Memory.Name = "Label_Time_Log_Memory"
        Me.Label_Time_Log_Memory.Size = New System.Drawing.Size(76, 13)
        Me.Label_Time_Log_Memory.TabIndex = 610
        Me.Label_Time_Log_Memory.Text = "Memory usage"
        '
        'ProgressBar_Time_Log_Memory
        '
        Me.ProgressBar_Time_Log_Memory.Location = New System.Drawing.Point(850, 24)
        Me.ProgressBar_Time_Log_Memory.Name = "ProgressBar_Time_Log_Memory"
        Me.ProgressBar_Time_Log_Memory.Size = New System.Drawing.Size(119, 20)
        Me.ProgressBar_Time_Log_Memory.Step = 1
        Me.ProgressBar_Time_Log_Memory.TabIndex = 611
        '
        'ProgressBar_Event_Log_Memory
        '
        Me.ProgressBar_Event_Log_Memory.Location = New System.Drawing.Point(850, 24)
        Me.ProgressBar_Event_Log_Memory.Name = "ProgressBar_Event_Log_Memory"
        Me.ProgressBar_Event_Log_Memory.Size = New System.Drawing.Size(116, 20)
        Me.ProgressBar_Event_Log_Memory.Step = 1
        Me.ProgressBar_Event_Log_Memory.TabIndex = 613
        '
        'Label_Event_Log_Memory
        '
        Me.Label_Event_Log_Memory.AutoSize = True
        Me.Label_Event_Log_Memory.Location = New System.Drawing.Point(847, 10)
        Me.Label_Event_Log_Memory.Name = "Label_Event_Log_Memory"
        Me.Label_Event_Log_Memory.Size = New System.Drawing.Size(76, 13)
        Me.Label_Event_Log_Memory.TabIndex = 612
        Me.Label_Event_Log_Memory.Text = "Memory usage"
        '
        'Button_init_Memory
        '
        Me.Button_init_Memory.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Button_init_Memory.ForeColor = System.Drawing.Color.Red
        Me.Button_init_Memory.Location = New System.Drawing.Point(152, 4)
        Me.Button_init_Memory.Name = "Button_init_Memory"
        Me.Button_init_Memory.Size = New System.Drawing.Size(119, 25)
        Me.Button_init_Memory.TabIndex = 616
        Me.Button_init_Memory.Text = "Init Memory"
        Me.Button_init_Memory.UseVisualStyleBackColor = False
        '
        'Button_export_Log
        '
        Me.Button_export_Log.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Button_export_Log.Location = New System.Drawing.Point(277, 4)
        Me.Button_export_Log.Name = "Button_export_Log"
        Me.Button_export_Log.Size = New System.Drawing.Size(119, 25)
        Me.Button_export_Log.TabIndex = 617
        Me.Button_export_Log.Text = "Export Log"
        Me.Button_export_Log.UseVisualStyleBackColor = False
        '
        'Button_import_Log
        '
        Me.Button_import_Log.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Button_import_Log.Location = New System.Drawing.Point(402, 4)
        Me.Button_import_Log.Name = "Button_import_Log"
        Me.Button_import_Log.Size = New System.Drawing.Size(119, 25)
        Me.Button_import_Log.TabIndex = 618
        Me.Button_import_Log.Text = "Import Log"
        Me.Button_import_Log.UseVisualStyleBackColor = False
        '
        'Counter_PictureBox
        '
        Me.Counter_PictureBox.BackColor = System.Drawing.Color.Transparent
        Me.Counter_PictureBox.Location = New System.Drawing.Point(734, 10)
        Me.Counter_PictureBox.Name = "Counter_PictureBox"
        Me.Counter_PictureBox.Size = New System.Drawing.Size(235, 248)
        Me.Counter_PictureBox.TabIndex = 621
        Me.Counter_PictureBox.TabStop = False
        '
        'Button_clear_Histogramm
        '
        Me.Button_clear_Histogramm.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Button_clear_Histogramm.ForeColor = System.Drawing.Color.Red
        Me.Button_clear_Histogramm.Location = New System.Drawing.Point(140, 19)
        Me.Button_clear_Histogramm.Name = "Button_clear_Histogramm"
        Me.Button_clear_Histogramm.Size = New System.Drawing.Size(119, 25)
        Me.Button_clear_Histogramm.TabIndex = 622
        Me.Button_clear_Histogramm.Text = "Clear Histogramm"
        Me.Button_clear_Histogramm.UseVisualStyleBackColor = False
        '
        'Button_read_entire
        '
        Me.Button_read_entire.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Button_read_entire.Location = New System.Drawing.Point(27, 4)
        Me.Button_read_entire.Name = "Button_read_entire"
        Me.Button_read_entire.Size = New System.Drawing.Size(119, 25)
        Me.Button_read_entire.TabIndex = 623
        Me.Button_read_entire.Text = "Read entire Log"
        Me.Button_read_entire.UseVisualStyleBackColor = False
        '
        'GroupBox_Histogramm
        '
        Me.GroupBox_Histogramm.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox_Histogramm.Controls.Add(Me.GroupBox_Password)
        Me.GroupBox_Histogramm.Controls.Add(Me.Histogramm_PictureBox)
        Me.GroupBox_Histogramm.Controls.Add(Me.Counter_PictureBox)
        Me.GroupBox_Histogramm.Controls.Add(Me.Button_read_Histogramm)
        Me.GroupBox_Histogramm.Controls.Add(Me.Button_clear_Histogramm)
        Me.GroupBox_Histogramm.Location = New System.Drawing.Point(12, 35)
        Me.GroupBox_Histogramm.Name = "GroupBox_Histogramm"
        Me.GroupBox_Histogramm.Size = New System.Drawing.Size(985, 268)
        Me.GroupBox_Histogramm.TabIndex = 624
        Me.GroupBox_Histogramm.TabStop = False
        Me.GroupBox_Histogramm.Text = "Histogramm"
        '
        'GroupBox_Password
        '
        Me.GroupBox_Password.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox_Password.Controls.Add(Me.TextBox_Password)
        Me.GroupBox_Password.Controls.Add(Me.Button_ok_Pas)
        Me.GroupBox_Password.Controls.Add(Me.Button_cancel_Pas)
        Me.GroupBox_Password.Location = New System.Drawing.Point(358, 138)
        Me.GroupBox_Password.Name = "GroupBox_Password"
        Me.GroupBox_Password.Size = New System.Drawing.Size(263, 84)
        Me.GroupBox_Password.TabIndex = 632
        Me.GroupBox_Password.TabStop = False
        Me.GroupBox_Password.Text = "Enter password"
        Me.GroupBox_Password.Visible = False
        '
        'TextBox_Password
        '
        Me.TextBox_Password.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox_Password.Location = New System.Drawing.Point(9, 26)
        Me.TextBox_Password.Name = "TextBox_Password"
        Me.TextBox_Password.Size = New System.Drawing.Size(244, 20)
        Me.TextBox_Password.TabIndex = 3
        '
        'Button_ok_Pas
        '
        Me.Button_ok_Pas.Location = New System.Drawing.Point(9, 52)
        Me.Button_ok_Pas.Name = "Button_ok_Pas"
        Me.Button_ok_Pas.Size = New System.Drawing.Size(119, 25)
        Me.Button_ok_Pas.TabIndex = 2
        Me.Button_ok_Pas.Text = "OK"
        Me.Button_ok_Pas.UseVisualStyleBackColor = True
        '
        'Button_cancel_Pas
        '
        Me.Button_cancel_Pas.Location = New System.Drawing.Point(134, 53)
        Me.Button_cancel_Pas.Name = "Button_cancel_Pas"
        Me.Button_cancel_Pas.Size = New System.Drawing.Size(119, 25)
        Me.Button_cancel_Pas.TabIndex = 1
        Me.Button_cancel_Pas.Text = "Cancel"
        Me.Button_cancel_Pas.UseVisualStyleBackColor = True
        '
        'GroupBox_Time_Log
        '
        Me.GroupBox_Time_Log.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox_Time_Log.Controls.Add(Me.CheckBox_View)
        Me.GroupBox_Time_Log.Controls.Add(Me.CheckedListBox_View)
        Me.GroupBox_Time_Log.Controls.Add(Me.Label_Threshold)
        Me.GroupBox_Time_Log.Controls.Add(Me.ComboBox_Threshold)
        Me.GroupBox_Time_Log.Controls.Add(Me.Label_Sample_Rate)
        Me.GroupBox_Time_Log.Controls.Add(Me.Label_Time_Log_Zoom)
        Me.GroupBox_Time_Log.Controls.Add(Me.ComboBox_Sample_Rate)
        Me.GroupBox_Time_Log.Controls.Add(Me.ComboBox_Zoom)
        Me.GroupBox_Time_Log.Controls.Add(Me.Button_read_Time_Log)
        Me.GroupBox_Time_Log.Controls.Add(Me.Button_clear_Time_Log)
        Me.GroupBox_Time_Log.Controls.Add(Me.Button_change_Settings)
        Me.GroupBox_Time_Log.Controls.Add(Me.Label_Time_Log_Memory)
        Me.GroupBox_Time_Log.Controls.Add(Me.ProgressBar_Time_Log_Memory)
        Me.GroupBox_Time_Log.Controls.Add(Me.Time_Log_PictureBox)
        Me.GroupBox_Time_Log.Location = New System.Drawing.Point(12, 309)
        Me.GroupBox_Time_Log.Name = "GroupBox_Time_Log"
        Me.GroupBox_Time_Log.Size = New System.Drawing.Size(985, 334)
        Me.GroupBox_Time_Log.TabIndex = 625
        Me.GroupBox_Time_Log.TabStop = False
        Me.GroupBox_Time_Log.Text = "Time Log"
        '
        'CheckBox_View
        '
        Me.CheckBox_View.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox_View.Location = New System.Drawing.Point(332, 19)
        Me.CheckBox_View.Name = "CheckBox_View"
        Me.CheckBox_View.Size = New System.Drawing.Size(105, 25)
        Me.CheckBox_View.TabIndex = 623
        Me.CheckBox_View.Text = "View"
        Me.CheckBox_View.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox_View.UseVisualStyleBackColor = True
        '
        'CheckedListBox_View
        '
        Me.CheckedListBox_View.FormattingEnabled = True
        Me.CheckedListBox_View.Items.AddRange(New Object() {"Set value", "Actual value", "Motor current", "Temperature", "Position", "Events"})
        Me.CheckedListBox_View.Location = New System.Drawing.Point(337, 43)
        Me.CheckedListBox_View.Name = "CheckedListBox_View"
        Me.CheckedListBox_View.Size = New System.Drawing.Size(95, 94)
        Me.CheckedListBox_View.TabIndex = 622
        Me.CheckedListBox_View.Visible = False
        '
        'Label_Threshold
        '
        Me.Label_Threshold.AutoSize = True
        Me.Label_Threshold.Location = New System.Drawing.Point(585, 9)
        Me.Label_Threshold.Name = "Label_Threshold"
        Me.Label_Threshold.Size = New System.Drawing.Size(54, 13)
        Me.Label_Threshold.TabIndex = 621
        Me.Label_Threshold.Text = "Threshold"
        '
        'ComboBox_Threshold
        '
        Me.ComboBox_Threshold.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Threshold.FormattingEnabled = True
        Me.ComboBox_Threshold.Items.AddRange(New Object() {"1%", "2%", "3%", "4%", "5%", "6%", "7%", "8%", "9%", "10%"})
        Me.ComboBox_Threshold.Location = New System.Drawing.Point(585, 22)
        Me.ComboBox_Threshold.Name = "ComboBox_Threshold"
        Me.ComboBox_Threshold.Size = New System.Drawing.Size(61, 21)
        Me.ComboBox_Threshold.TabIndex = 620
        '
        'Label_Sample_Rate
        '
        Me.Label_Sample_Rate.AutoSize = True
        Me.Label_Sample_Rate.Location = New System.Drawing.Point(652, 9)
        Me.Label_Sample_Rate.Name = "Label_Sample_Rate"
        Me.Label_Sample_Rate.Size = New System.Drawing.Size(63, 13)
        Me.Label_Sample_Rate.TabIndex = 619
        Me.Label_Sample_Rate.Text = "Sample rate"
        '
        'Label_Time_Log_Zoom
        '
        Me.Label_Time_Log_Zoom.AutoSize = True
        Me.Label_Time_Log_Zoom.Location = New System.Drawing.Point(265, 9)
        Me.Label_Time_Log_Zoom.Name = "Label_Time_Log_Zoom"
        Me.Label_Time_Log_Zoom.Size = New System.Drawing.Size(34, 13)
        Me.Label_Time_Log_Zoom.TabIndex = 618
        Me.Label_Time_Log_Zoom.Text = "Zoom"
        '
        'ComboBox_Sample_Rate
        '
        Me.ComboBox_Sample_Rate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Sample_Rate.FormattingEnabled = True
        Me.ComboBox_Sample_Rate.Items.AddRange(New Object() {"1 sec", "2 sec", "5 sec", "10 sec", "15 sec", "30 sec", "60 sec"})
        Me.ComboBox_Sample_Rate.Location = New System.Drawing.Point(655, 22)
        Me.ComboBox_Sample_Rate.Name = "ComboBox_Sample_Rate"
        Me.ComboBox_Sample_Rate.Size = New System.Drawing.Size(61, 21)
        Me.ComboBox_Sample_Rate.TabIndex = 617
        '
        'ComboBox_Zoom
        '
        Me.ComboBox_Zoom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Zoom.FormattingEnabled = True
        Me.ComboBox_Zoom.Items.AddRange(New Object() {"1.562%", "3.125%", "6.25%", "12.5%", "25%", "50%", "100%", "200%", "400%", "800%", "1600%", "3200%", "6400%", "12800%"})
        Me.ComboBox_Zoom.Location = New System.Drawing.Point(265, 22)
        Me.ComboBox_Zoom.Name = "ComboBox_Zoom"
        Me.ComboBox_Zoom.Size = New System.Drawing.Size(61, 21)
        Me.ComboBox_Zoom.TabIndex = 616
        '
        'GroupBox_Event_Log
        '
        Me.GroupBox_Event_Log.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox_Event_Log.Controls.Add(Me.Logo_PictureBox)
        Me.GroupBox_Event_Log.Controls.Add(Me.DataGrid_Event_Log)
        Me.GroupBox_Event_Log.Controls.Add(Me.Button_read_Event_Log)
        Me.GroupBox_Event_Log.Controls.Add(Me.Button_clear_Event_log)
        Me.GroupBox_Event_Log.Controls.Add(Me.ProgressBar_Event_Log_Memory)
        Me.GroupBox_Event_Log.Controls.Add(Me.Label_Event_Log_Memory)
        Me.GroupBox_Event_Log.Location = New System.Drawing.Point(12, 649)
        Me.GroupBox_Event_Log.Name = "GroupBox_Event_Log"
        Me.GroupBox_Event_Log.Size = New System.Drawing.Size(985, 316)
        Me.GroupBox_Event_Log.TabIndex = 626
        Me.GroupBox_Event_Log.TabStop = False
        Me.GroupBox_Event_Log.Text = "Event Log"
        '
        'Logo_PictureBox
        '
        Me.Logo_PictureBox.BackgroundImage = CType(resources.GetObject("Logo_PictureBox.BackgroundImage"), System.Drawing.Image)
        Me.Logo_PictureBox.Location = New System.Drawing.Point(17, 54)
        Me.Logo_PictureBox.Name = "Logo_PictureBox"
        Me.Logo_PictureBox.Size = New System.Drawing.Size(140, 21)
        Me.Logo_PictureBox.TabIndex = 628
        Me.Logo_PictureBox.TabStop = False
        Me.Logo_PictureBox.Visible = False
        '
        'Timer_View
        '
        Me.Timer_View.Interval = 1000
        '
        'Button_Print
        '
        Me.Button_Print.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Button_Print.Location = New System.Drawing.Point(652, 4)
        Me.Button_Print.Name = "Button_Print"
        Me.Button_Print.Size = New System.Drawing.Size(119, 25)
        Me.Button_Print.TabIndex = 627
        Me.Button_Print.Text = "Print"
        Me.Button_Print.UseVisualStyleBackColor = False
        '
        'Button_export_csv
        '
        Me.Button_export_csv.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Button_export_csv.Location = New System.Drawing.Point(527, 4)
        Me.Button_export_csv.Name = "Button_export_csv"
        Me.Button_export_csv.Size = New System.Drawing.Size(119, 25)
        Me.Button_export_csv.TabIndex = 629
        Me.Button_export_csv.Text = "Export csv"
        Me.Button_export_csv.UseVisualStyleBackColor = False
        '
        'PictureBox_Schloss_0
        '
        Me.PictureBox_Schloss_0.Image = CType(resources.GetObject("PictureBox_Schloss_0.Image"), System.Drawing.Image)
        Me.PictureBox_Schloss_0.InitialImage = Nothing
        Me.PictureBox_Schloss_0.Location = New System.Drawing.Point(953, 4)
        Me.PictureBox_Schloss_0.Name = "PictureBox_Schloss_0"
        Me.PictureBox_Schloss_0.Size = New System.Drawing.Size(19, 25)
        Me.PictureBox_Schloss_0.TabIndex = 630
        Me.PictureBox_Schloss_0.TabStop = False
        '
        'PictureBox_Schloss_1
        '
        Me.PictureBox_Schloss_1.Image = CType(resources.GetObject("PictureBox_Schloss_1.Image"), System.Drawing.Image)
        Me.PictureBox_Schloss_1.InitialImage = Nothing
        Me.PictureBox_Schloss_1.Location = New System.Drawing.Point(978, 4)
        Me.PictureBox_Schloss_1.Name = "PictureBox_Schloss_1"
        Me.PictureBox_Schloss_1.Size = New System.Drawing.Size(19, 25)
        Me.PictureBox_Schloss_1.TabIndex = 631
        Me.PictureBox_Schloss_1.TabStop = False
        Me.PictureBox_Schloss_1.Visible = False
        '
        'Button_Debug
        '
        Me.Button_Debug.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Button_Debug.ForeColor = System.Drawing.Color.Red
        Me.Button_Debug.Location = New System.Drawing.Point(777, 5)
        Me.Button_Debug.Name = "Button_Debug"
        Me.Button_Debug.Size = New System.Drawing.Size(49, 24)
        Me.Button_Debug.TabIndex = 629
        Me.Button_Debug.Text = "Debug"
        Me.Button_Debug.UseVisualStyleBackColor = False
        Me.Button_Debug.Visible = False
        '
        'Timer_FPS
        '
        Me.Timer_FPS.Enabled = True
        Me.Timer_FPS.Interval = 1000
        '
        'Timer_Progressbar
        '
        Me.Timer_Progressbar.Enabled = True
        Me.Timer_Progressbar.Interval = 1000
        '
        'Erweiterte_Diagnose_Form
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(1009, 976)
        Me.Controls.Add(Me.Button_Debug)
        Me.Controls.Add(Me.PictureBox_Schloss_1)
        Me.Controls.Add(Me.PictureBox_Schloss_0)
        Me.Controls.Add(Me.Button_export_csv)
        Me.Controls.Add(Me.Button_Print)
        Me.Controls.Add(Me.GroupBox_read_Log)
        Me.Controls.Add(Me.GroupBox_Event_Log)
        Me.Controls.Add(Me.GroupBox_Time_Log)
        Me.Controls.Add(Me.GroupBox_Histogramm)
        Me.Controls.Add(Me.Button_read_entire)
        Me.Controls.Add(Me.Button_import_Log)
        Me.Controls.Add(Me.Button_export_Log)
        Me.Controls.Add(Me.Button_init_Memory)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(885, 640)
        Me.Name = "Erweiterte_Diagnose_Form"
        Me.Text = "Form1"
        CType(Me.DataGrid_Event_Log, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox_read_Log.ResumeLayout(False)
        Me.GroupBox_read_Log.PerformLayout()
        CType(Me.Time_Log_PictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Histogramm_PictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Counter_PictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox_Histogramm.ResumeLayout(False)
        Me.GroupBox_Password.ResumeLayout(False)
        Me.GroupBox_Password.PerformLayout()
        Me.GroupBox_Time_Log.ResumeLayout(False)
        Me.GroupBox_Time_Log.PerformLayout()
        Me.GroupBox_Event_Log.ResumeLayout(False)
        Me.GroupBox_Event_Log.PerformLayout()
        CType(Me.Logo_PictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox_Schloss_0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox_Schloss_1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
