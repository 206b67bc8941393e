<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Debug
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Button_Event_Overflow = New System.Windows.Forms.Button()
        Me.TextBox_Debug = New System.Windows.Forms.TextBox()
        Me.Button_Clear_Text = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox_create_Events = New System.Windows.Forms.TextBox()
        Me.Button_create_Event = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Button_create_Unchanged = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBox_create_Time_Unchanged = New System.Windows.Forms.TextBox()
        Me.TextBox_create_Time_Changed = New System.Windows.Forms.TextBox()
        Me.Button_create_Changed = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Button_fill_Counter = New System.Windows.Forms.Button()
        Me.Label_Load_Time = New System.Windows.Forms.Label()
        Me.GroupBox_auto_Save = New System.Windows.Forms.GroupBox()
        Me.Button_save_Now = New System.Windows.Forms.Button()
        Me.Button_change_Save_Time = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBox_save_Time = New System.Windows.Forms.TextBox()
        Me.Label_Flash = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox_auto_Save.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button_Event_Overflow
        '
        Me.Button_Event_Overflow.ForeColor = System.Drawing.Color.Red
        Me.Button_Event_Overflow.Location = New System.Drawing.Point(7, 74)
        Me.Button_Event_Overflow.Name = "Button_Event_Overflow"
        Me.Button_Event_Overflow.Size = New System.Drawing.Size(144, 23)
        Me.Button_Event_Overflow.TabIndex = 0
        Me.Button_Event_Overflow.Text = "Time Stamp overflow"
        Me.Button_Event_Overflow.UseVisualStyleBackColor = True
        '
        'TextBox_Debug
        '
        Me.TextBox_Debug.BackColor = System.Drawing.Color.Black
        Me.TextBox_Debug.ForeColor = System.Drawing.Color.White
        Me.TextBox_Debug.Location = New System.Drawing.Point(175, 12)
        Me.TextBox_Debug.Multiline = True
        Me.TextBox_Debug.Name = "TextBox_Debug"
        Me.TextBox_Debug.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox_Debug.Size = New System.Drawing.Size(298, 443)
        Me.TextBox_Debug.TabIndex = 1
        '
        'Button_Clear_Text
        '
        Me.Button_Clear_Text.Location = New System.Drawing.Point(19, 14)
        Me.Button_Clear_Text.Name = "Button_Clear_Text"
        Me.Button_Clear_Text.Size = New System.Drawing.Size(144, 23)
        Me.Button_Clear_Text.TabIndex = 2
        Me.Button_Clear_Text.Text = "Clear terminal"
        Me.Button_Clear_Text.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.TextBox_create_Events)
        Me.GroupBox1.Controls.Add(Me.Button_create_Event)
        Me.GroupBox1.Controls.Add(Me.Button_Event_Overflow)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 239)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(157, 105)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Event Log"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(27, 51)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Events"
        '
        'TextBox_create_Events
        '
        Me.TextBox_create_Events.Location = New System.Drawing.Point(73, 48)
        Me.TextBox_create_Events.Name = "TextBox_create_Events"
        Me.TextBox_create_Events.Size = New System.Drawing.Size(63, 20)
        Me.TextBox_create_Events.TabIndex = 2
        Me.TextBox_create_Events.Text = "100"
        '
        'Button_create_Event
        '
        Me.Button_create_Event.ForeColor = System.Drawing.Color.Red
        Me.Button_create_Event.Location = New System.Drawing.Point(6, 19)
        Me.Button_create_Event.Name = "Button_create_Event"
        Me.Button_create_Event.Size = New System.Drawing.Size(145, 23)
        Me.Button_create_Event.TabIndex = 1
        Me.Button_create_Event.Text = "Create Events"
        Me.Button_create_Event.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Button_create_Unchanged)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.TextBox_create_Time_Unchanged)
        Me.GroupBox2.Controls.Add(Me.TextBox_create_Time_Changed)
        Me.GroupBox2.Controls.Add(Me.Button_create_Changed)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 101)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(157, 132)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Time Log"
        '
        'Button_create_Unchanged
        '
        Me.Button_create_Unchanged.ForeColor = System.Drawing.Color.Red
        Me.Button_create_Unchanged.Location = New System.Drawing.Point(6, 72)
        Me.Button_create_Unchanged.Name = "Button_create_Unchanged"
        Me.Button_create_Unchanged.Size = New System.Drawing.Size(145, 23)
        Me.Button_create_Unchanged.TabIndex = 7
        Me.Button_create_Unchanged.Text = "Create unchanged entries"
        Me.Button_create_Unchanged.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 104)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(63, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Unchanged"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(11, 51)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(58, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Changeing"
        '
        'TextBox_create_Time_Unchanged
        '
        Me.TextBox_create_Time_Unchanged.Location = New System.Drawing.Point(73, 101)
        Me.TextBox_create_Time_Unchanged.Name = "TextBox_create_Time_Unchanged"
        Me.TextBox_create_Time_Unchanged.Size = New System.Drawing.Size(63, 20)
        Me.TextBox_create_Time_Unchanged.TabIndex = 4
        Me.TextBox_create_Time_Unchanged.Text = "100"
        '
        'TextBox_create_Time_Changed
        '
        Me.TextBox_create_Time_Changed.Location = New System.Drawing.Point(73, 48)
        Me.TextBox_create_Time_Changed.Name = "TextBox_create_Time_Changed"
        Me.TextBox_create_Time_Changed.Size = New System.Drawing.Size(63, 20)
        Me.TextBox_create_Time_Changed.TabIndex = 3
        Me.TextBox_create_Time_Changed.Text = "100"
        '
        'Button_create_Changed
        '
        Me.Button_create_Changed.ForeColor = System.Drawing.Color.Red
        Me.Button_create_Changed.Location = New System.Drawing.Point(6, 19)
        Me.Button_create_Changed.Name = "Button_create_Changed"
        Me.Button_create_Changed.Size = New System.Drawing.Size(145, 23)
        Me.Button_create_Changed.TabIndex = 2
        Me.Button_create_Changed.Text = "Create changing entries"
        Me.Button_create_Changed.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Button_fill_Counter)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 43)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(157, 52)
        Me.GroupBox3.TabIndex = 5
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Histogramm"
        '
        'Button_fill_Counter
        '
        Me.Button_fill_Counter.ForeColor = System.Drawing.Color.Red
        Me.Button_fill_Counter.Location = New System.Drawing.Point(6, 19)
        Me.Button_fill_Counter.Name = "Button_fill_Counter"
        Me.Button_fill_Counter.Size = New System.Drawing.Size(145, 23)
        Me.Button_fill_Counter.TabIndex = 2
        Me.Button_fill_Counter.Text = "Fill counter values"
        Me.Button_fill_Counter.UseVisualStyleBackColor = True
        '
        'Label_Load_Time
        '
        Me.Label_Load_Time.AutoSize = True
        Me.Label_Load_Time.Location = New System.Drawing.Point(9, 462)
        Me.Label_Load_Time.Name = "Label_Load_Time"
        Me.Label_Load_Time.Size = New System.Drawing.Size(39, 13)
        Me.Label_Load_Time.TabIndex = 6
        Me.Label_Load_Time.Text = "FPS: 0"
        '
        'GroupBox_auto_Save
        '
        Me.GroupBox_auto_Save.Controls.Add(Me.Button_save_Now)
        Me.GroupBox_auto_Save.Controls.Add(Me.Button_change_Save_Time)
        Me.GroupBox_auto_Save.Controls.Add(Me.Label4)
        Me.GroupBox_auto_Save.Controls.Add(Me.TextBox_save_Time)
        Me.GroupBox_auto_Save.Location = New System.Drawing.Point(13, 350)
        Me.GroupBox_auto_Save.Name = "GroupBox_auto_Save"
        Me.GroupBox_auto_Save.Size = New System.Drawing.Size(156, 105)
        Me.GroupBox_auto_Save.TabIndex = 7
        Me.GroupBox_auto_Save.TabStop = False
        Me.GroupBox_auto_Save.Text = "Auto Save"
        '
        'Button_save_Now
        '
        Me.Button_save_Now.ForeColor = System.Drawing.Color.Red
        Me.Button_save_Now.Location = New System.Drawing.Point(5, 74)
        Me.Button_save_Now.Name = "Button_save_Now"
        Me.Button_save_Now.Size = New System.Drawing.Size(145, 23)
        Me.Button_save_Now.TabIndex = 9
        Me.Button_save_Now.Text = "Save now"
        Me.Button_save_Now.UseVisualStyleBackColor = True
        '
        'Button_change_Save_Time
        '
        Me.Button_change_Save_Time.ForeColor = System.Drawing.Color.Red
        Me.Button_change_Save_Time.Location = New System.Drawing.Point(5, 19)
        Me.Button_change_Save_Time.Name = "Button_change_Save_Time"
        Me.Button_change_Save_Time.Size = New System.Drawing.Size(145, 23)
        Me.Button_change_Save_Time.TabIndex = 8
        Me.Button_change_Save_Time.Text = "Change Time Setting"
        Me.Button_change_Save_Time.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(9, 51)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(55, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Time (min)"
        '
        'TextBox_save_Time
        '
        Me.TextBox_save_Time.Location = New System.Drawing.Point(73, 48)
        Me.TextBox_save_Time.Name = "TextBox_save_Time"
        Me.TextBox_save_Time.Size = New System.Drawing.Size(63, 20)
        Me.TextBox_save_Time.TabIndex = 5
        Me.TextBox_save_Time.Text = "1440"
        '
        'Label_Flash
        '
        Me.Label_Flash.AutoSize = True
        Me.Label_Flash.Location = New System.Drawing.Point(66, 462)
        Me.Label_Flash.Name = "Label_Flash"
        Me.Label_Flash.Size = New System.Drawing.Size(77, 13)
        Me.Label_Flash.TabIndex = 8
        Me.Label_Flash.Text = "Flash cycles: 0"
        '
        'Debug
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 482)
        Me.Controls.Add(Me.Label_Flash)
        Me.Controls.Add(Me.GroupBox_auto_Save)
        Me.Controls.Add(Me.Label_Load_Time)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Button_Clear_Text)
        Me.Controls.Add(Me.TextBox_Debug)
        Me.Name = "Debug"
        Me.Text = "Debug"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox_auto_Save.ResumeLayout(False)
        Me.GroupBox_auto_Save.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Button_Event_Overflow As Button
    Friend WithEvents TextBox_Debug As TextBox
    Friend WithEvents Button_Clear_Text As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Button_create_Event As Button
    Friend WithEvents TextBox_create_Events As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents TextBox_create_Time_Unchanged As TextBox
    Friend WithEvents TextBox_create_Time_Changed As TextBox
    Friend WithEvents Button_create_Changed As Button
    Friend WithEvents Button_create_Unchanged As Button
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents Button_fill_Counter As Button
    Friend WithEvents Label_Load_Time As Label
    Friend WithEvents GroupBox_auto_Save As GroupBox
    Friend WithEvents Button_save_Now As Button
    Friend WithEvents Button_change_Save_Time As Button
    Friend WithEvents Label4 As Label
    Friend WithEvents TextBox_save_Time As TextBox
    Friend WithEvents Label_Flash As Label
End Class
