Option Explicit On
Option Infer Off
Imports System.Drawing.Drawing2D

Partial Public Class Erweiterte_Diagnose_Form
    Inherits Form

#Region "Time Log"

    ''' <summary>
    ''' Paints the whole chart on every call. Zoom, drag, measurement and message state survive
    ''' between paints in Static locals.
    ''' </summary>
    Private Sub Time_Log_draw(sender As Object, e As PaintEventArgs) Handles Time_Log_PictureBox.Paint

        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias

        '#Region "Define Variables"

        Dim Samples As Long = Time_Log_Array.GetLength(0)                 'Number of samples in array
        Dim TB As Integer = Diagnose_Time_Base                               'Time Base (Time between samnples)
        ' TB is at least 1, because marker positions divide by it.
        If TB < 1 Then TB = 1
        Dim CT As Long = Diagnose_current_Time                 'Current Time 
        Dim AN As Byte = 5                          'Number of Analog channels
        Dim Xa As Integer = 50                       'draw area x start puosition
        ' The plot area runs from x 50 to 15 px short of the right edge. The bottom 35 px hold the
        ' time labels and the scroll bar.
        Dim Xe As Integer = Xa + Time_Log_PictureBox.Width - 65                       'draw area x end position
        Dim Ya As Integer = 5                       'draw area y start position
        Dim Ye As Integer = Time_Log_PictureBox.Height - 35                       'draw area y end position
        Dim XT As Single, YT As Single        'temporary xy value
        Dim TG0 As Double, TG1 As Double, TG2 As Double, TG3 As Double, TG4 As Double, TG5 As Double 'temporary time scale values
        Dim TB_text As String   'time base text
        Dim PL(10) As Single    'pixel per value of the analog channels
        Dim XH As Integer = CInt((Xe - Xa) / 2)    'half draw area x size
        Dim XP As Long, XP2 As Long, XP3 As Long      'global X pointer, current postion, next position
        Dim YS As Single, YEnd As Single                'start & end postion Y
        Dim G As Long               'Time graph pointer
        Dim C As Integer            'channel pointer
        Dim XT_1 As Long, XT_2 As Long    'position of time line one & time line two
        Dim UL As Integer = Time_Log_Limit_up
        Dim LL As Integer = Time_Log_Limit_down
        Dim EM_T As Long = 0        'error log event marker position
        '#End Region

        '#Region "Check View Options"

        Dim EV As Byte = Convert.ToByte(CheckedListBox_View.GetItemChecked(5))  'event log view

        Dim AV(AN) As Byte                              'analog view
        AV(0) = Convert.ToByte(CheckedListBox_View.GetItemChecked(0))   'Analog 1
        AV(1) = Convert.ToByte(CheckedListBox_View.GetItemChecked(1))   'Analog 2
        AV(2) = Convert.ToByte(CheckedListBox_View.GetItemChecked(2))   'Analog 3
        AV(3) = Convert.ToByte(CheckedListBox_View.GetItemChecked(3))   'Analog 4
        AV(4) = Convert.ToByte(CheckedListBox_View.GetItemChecked(4))   'Analog 5

        ' Event markers are hidden while Read_Event_Log_Flag is 1.
        If Read_Event_Log_Flag = 1 Then EV = 0      'in case event log downlaod is in progress do not draw it (flickering PC is hang)

        Static Event_Log_Error_Text As String = ""

        '#End Region

        'access GDI+ through the graphics object

        '#Region "Draw horizontal graph"

        Dim AW As Integer = CInt((Xe - Xa) / 2)    'half draw area x size
        Dim AH As Integer = CInt((Ye - Ya) / 2)    'half draw area y sie
        Dim DashValue_half() As Single = {2.0F, 2.0F}
        Dim DashValue() As Single = {10.0F, 10.0F}

        '#End Region

        '#Region "calculate horizontal graph pen & brushes"

        Dim F1 As New Font("Arial", 8.0F)
        Dim F2 As New Font("Arial", 7.0F)
        Dim Brush_Black As New SolidBrush(Color.Black)
        Dim Brush_Orange As New SolidBrush(Color.Orange)
        Dim Brush_Green As New SolidBrush(Color.Green)

        Dim SF_H As New StringFormat
        SF_H.Alignment = StringAlignment.Far
        Dim SF_V As New StringFormat
        SF_V.FormatFlags = StringFormatFlags.DirectionVertical
        Dim SF_C As New StringFormat
        SF_C.Alignment = StringAlignment.Center

        Dim Pens_GridV As New Pen(Color.Gray, 1.0F)
        Dim Brush_Background As New SolidBrush(Color.White)

        ' Index matches the channel number. Only the first AN pens are used, both for curves and
        ' for the legend circles.
        Dim Graph_Pens(10) As Pen        'pens of the analog channels
        Graph_Pens(0) = New Pen(Color.Blue, 2.0F)
        Graph_Pens(1) = New Pen(Color.Red, 2.0F)
        Graph_Pens(2) = New Pen(Color.Orange, 2.0F)
        Graph_Pens(3) = New Pen(Color.Green, 2.0F)
        Graph_Pens(4) = New Pen(Color.Magenta, 2.0F)
        Graph_Pens(5) = New Pen(Color.Cyan, 2.0F)
        Graph_Pens(6) = New Pen(Color.YellowGreen, 2.0F)
        Graph_Pens(7) = New Pen(Color.DarkGray, 2.0F)
        Graph_Pens(8) = New Pen(Color.BlueViolet, 2.0F)
        Graph_Pens(9) = New Pen(Color.Black, 2.0F)

        Dim F_Info As New Font("Arial", 8.0F)
        Dim F_Info_Small As New Font("Arial", 7.0F)
        Dim Brush_Text As New SolidBrush(Color.Black)
        Dim Brushes_Time2_text As New SolidBrush(Color.FromArgb(0, 120, 215))
        Dim Pen_Time_2_buffer As New Pen(Color.Red, 3.0F)
        Dim Pen_Time_2_cursor As New Pen(Color.White, 20.0F)
        Dim Pen_Time_1_buffer As New Pen(Color.Blue, 3.0F)
        Dim Pen_Time_1_cursor As New Pen(Color.White, 20.0F)
        Dim F_Time2 As New Font("Arial", 10.0F)
        Dim F_Time2_Bold As New Font("Arial", 10.0F, FontStyle.Bold)
        Dim Brush_Time_2 As New SolidBrush(Color.Red)
        Dim F_Time1 As New Font("Arial", 10.0F)
        Dim F_Time1_Bold As New Font("Arial", 10.0F, FontStyle.Bold)
        Dim Brush_Time_1 As New SolidBrush(Color.Blue)
        Dim F_Limit As New Font("Arial", 7.0F)
        Dim Brush_Limit_Text As New SolidBrush(Color.Black)
        Dim Pen_Limit As New Pen(Color.DarkGray, 1.0F)
        Pen_Limit.DashPattern = DashValue_half
        Dim Brush_Limit As New SolidBrush(Color.FromArgb(100, 200, 200, 200))
        Dim Pens_MouseTime As New Pen(Color.Gray, 2.0F)
        Pens_MouseTime.DashPattern = DashValue_half
        Dim Pen_MouseTime_Shadow As New Pen(Color.FromArgb(200, 255, 255, 255), 4.0F)
        Dim Brushes_Time2 As New SolidBrush(Color.FromArgb(0, 120, 215))
        Dim PolygonPoints(2) As Drawing.Point
        Dim Pen_Time_Measure_dash As New Pen(Color.FromArgb(0, 120, 215), 1.0F)
        Dim Pen_Time_Measure As New Pen(Color.FromArgb(0, 120, 215), 2.0F)
        Pen_Time_Measure_dash.DashPattern = DashValue
        Pen_Time_Measure.DashPattern = DashValue_half
        Dim Pen_Time_Measure_Shadow As New Pen(Color.FromArgb(200, 255, 255, 255), 3.0F)
        Dim Pens_ErrorbarMiddleError As New Pen(Color.Red, 1.0F)
        Pens_ErrorbarMiddleError.DashPattern = DashValue_half
        Dim Pens_ErrorbarMiddleOK As New Pen(Color.DarkGreen, 1.0F)
        Pens_ErrorbarMiddleOK.DashPattern = DashValue_half
        Dim Pens_ErrorbarMiddleINFO As New Pen(Color.DarkBlue, 1.0F)
        Pens_ErrorbarMiddleINFO.DashPattern = DashValue_half
        Dim PenErrorbar As New Pen(Color.FromArgb(200, 255, 255, 255), 3.0F)
        Dim Brushes_ErrorbarError As New SolidBrush(Color.FromArgb(220, 255, 255, 0))
        Dim Pens_ErrorbarError As New Pen(Color.Red, 1.0F)
        Dim F_Errorbar As New Font("Arial", 8.0F)
        Dim Brushes_ErrorbarErrorText As New SolidBrush(Color.Red)
        Dim Brushes_ErrorbarOK As New SolidBrush(Color.FromArgb(220, 0, 255, 0))
        Dim Pens_ErrorbarOK As New Pen(Color.DarkGreen, 1.0F)
        Dim Brushes_ErrorbarOKText As New SolidBrush(Color.DarkGreen)
        Dim Brushes_ErrorbarINFO As New SolidBrush(Color.FromArgb(220, 0, 0, 255))
        Dim Pens_ErrorbarINFO As New Pen(Color.DarkBlue, 1.0F)
        Dim Brushes_ErrorbarINFOText As New SolidBrush(Color.White)
        Dim PolygonPoints_Event(2) As Drawing.Point
        Dim Brushes_EventLogBuffer As New SolidBrush(Color.FromArgb(30, 255, 0, 0))
        Dim Brushes_EventLogMarker As New SolidBrush(Color.FromArgb(220, 0, 120, 215))
        Dim Brushes_InfoBox As New SolidBrush(Color.FromArgb(220, 240, 240, 240))
        Dim Pen_Message As New Pen(Color.Red, 2.0F)
        Dim F_Message As New Font("Arial", 12.0F)
        Dim Brush_Message As New SolidBrush(Color.Red)

        '#End Region

        '#Region "check mouse for zoom or move"

        Dim XP_Mouse As Integer = Time_Log_PictureBox.PointToClient(MousePosition).X
        Dim YP_Mouse As Integer = Time_Log_PictureBox.PointToClient(MousePosition).Y
        Static Time_Log_Zoom_XT As Integer = 0
        Static StatZoom As Single
        Static Time_Log_Event_Store As Long
        Static Event_Log_Flag As Integer
        Static Time_Log_Mouse_Left_Button_Flag As Integer
        Static Time_Log_Mouse_Left_Button_Coordinates As Integer
        Static Time_Log_Mouse_Right_Button_Flag As Integer
        Static Time_Log_Mouse_Right_Button_Coordinates_X As Integer
        Static Time_Log_Mouse_Right_Button_Coordinates_Y As Integer
        Dim Time_Log_Mouse_Left_Button_Coordinates_New As Integer
        Dim TempTlz As Single = Time_Log_Zoom
        Dim ZXP As Long             'global zoom point
        Dim Time_Log_Zoom_ScrollPos As Long

        ' The scroll bar is placed inside the picture box on every paint so it follows size
        ' changes of the plot area.
        Time_Log_ScrollBar.Parent = Time_Log_PictureBox
        Time_Log_ScrollBar.Location = New Drawing.Point(Xa, Ye + 20)
        Time_Log_ScrollBar.Height = 15
        Time_Log_ScrollBar.Width = Xe - Xa + 1
        Time_Log_ScrollBar.SmallChange = 1
        Time_Log_ScrollBar.LargeChange = 1
        Time_Log_ScrollBar.Minimum = 0

        If Time_Log_Jump_Flag = 1 Then
            ' ComboBox_Zoom is set as well so its selection matches the forced zoom of 8.
            Time_Log_Zoom = 8       'reset zoom in case of jump to event
            TempTlz = 8
            ComboBox_Zoom.SelectedIndex = 9
        End If

        ' The ratio is taken before Maximum is changed below, so a zoom change keeps the same
        ' relative scroll position.
        Dim TempSc As Single = Time_Log_ScrollBar.Value / Time_Log_ScrollBar.Maximum
        ' XH*2 is about the plot width, so the scroll bar is only disabled for an empty or nearly
        ' empty array. It is then pinned to Maximum, the newest sample.
        If (Samples * TempTlz + (XH * 2)) <= (Xe - Xa) Then
            Time_Log_ScrollBar.Enabled = False
            Time_Log_ScrollBar.Value = Time_Log_ScrollBar.Maximum
        Else
            Time_Log_ScrollBar.Enabled = True
            ' One scroll unit per pixel. Example: 2000 samples at zoom 2 give Maximum 4000.
            Time_Log_ScrollBar.Maximum = Samples * TempTlz
        End If

        ' StatZoom starts at 0, so the first paint is handled as a zoom-in. Drag and measurement
        ' states are dropped because their pixel positions no longer match the data.
        If StatZoom <> TempTlz Then     'if zoom factor was changed
            If TempTlz > StatZoom Then  'zoom in
                ' Zoom-in keeps the point under the mouse in place; Xe - XH is the centre of the
                ' plot area.
                Time_Log_Zoom_XT = Xe - XP_Mouse - XH   'Mouse position
            Else
                ' Zoom-out shifts by only half the mouse offset from the centre, with the opposite
                ' sign.
                Time_Log_Zoom_XT = (XP_Mouse - Xe + XH) / 2 'Zoom out relative to center
            End If
            ' A NaN or negative ratio fails this test, leaving the position at 0.
            If TempSc >= 0 Then Time_Log_Zoom_ScrollPos = (Time_Log_ScrollBar.Maximum * TempSc) - Time_Log_Zoom_XT
            If Time_Log_Zoom_ScrollPos < 0 Then Time_Log_Zoom_ScrollPos = 0
            If Time_Log_Zoom_ScrollPos > Time_Log_ScrollBar.Maximum Then Time_Log_Zoom_ScrollPos = Time_Log_ScrollBar.Maximum

            Time_Log_ScrollBar.Value = Time_Log_Zoom_ScrollPos
            Time_Log_Mouse_Left_Button_Flag = 0
            Time_Log_Mouse_Left_Button_Coordinates_New = 0
            Time_Log_Mouse_Right_Button_Flag = 0
            StatZoom = TempTlz

        End If

        ' Mouse buttons are polled during paint rather than taken from events, and only while this
        ' form is the active window. Otherwise any drag or measurement in progress is dropped.
        If GetActiveWindow() = Me.Handle Then   'is it the activ window

            ' A drag starts only when scrolling is possible, the press is inside the plot area and
            ' no drag is already running. It cancels an open time measurement.
            If Time_Log_ScrollBar.Enabled = True And MouseButtons = Windows.Forms.MouseButtons.Left And XP_Mouse > Xa And XP_Mouse < Xe And YP_Mouse > Ya And YP_Mouse < Ye And Time_Log_Mouse_Left_Button_Flag = 0 Then
                Time_Log_Mouse_Left_Button_Coordinates = XP_Mouse
                Time_Log_Mouse_Left_Button_Flag = 1
                Time_Log_Mouse_Right_Button_Flag = 0
            End If

            If Time_Log_Mouse_Left_Button_Flag = 1 Then
                ' While dragging, the offset is added into ZXP so the chart follows the mouse
                ' without moving the scroll bar.
                Time_Log_Mouse_Left_Button_Coordinates_New = XP_Mouse - Time_Log_Mouse_Left_Button_Coordinates
            End If

            ' On release the drag offset is committed into the scroll value, clamped to
            ' 0..Maximum. Example: Value 500 dragged 120 px right becomes 380.
            If MouseButtons = Windows.Forms.MouseButtons.None And Time_Log_Mouse_Left_Button_Flag = 1 Then
                If Time_Log_ScrollBar.Value - Time_Log_Mouse_Left_Button_Coordinates_New < 0 Then
                    Time_Log_ScrollBar.Value = 0
                ElseIf Time_Log_ScrollBar.Value - Time_Log_Mouse_Left_Button_Coordinates_New > Time_Log_ScrollBar.Maximum Then
                    Time_Log_ScrollBar.Value = Time_Log_ScrollBar.Maximum
                Else
                    Time_Log_ScrollBar.Value = Time_Log_ScrollBar.Value - Time_Log_Mouse_Left_Button_Coordinates_New
                End If
                Time_Log_Mouse_Left_Button_Flag = 0
                Time_Log_Mouse_Left_Button_Coordinates_New = 0

            End If

            ' The right-button press point is the anchor of the time measurement and is kept until
            ' the button is released.
            If MouseButtons = Windows.Forms.MouseButtons.Right And XP_Mouse > Xa And XP_Mouse < Xe And YP_Mouse > Ya And YP_Mouse < Ye And Time_Log_Mouse_Right_Button_Flag = 0 Then
                Time_Log_Mouse_Right_Button_Coordinates_X = XP_Mouse
                Time_Log_Mouse_Right_Button_Coordinates_Y = YP_Mouse
                Time_Log_Mouse_Right_Button_Flag = 1
            End If

            If MouseButtons = Windows.Forms.MouseButtons.None And Time_Log_Mouse_Right_Button_Flag = 1 Then
                Time_Log_Mouse_Right_Button_Flag = 0
            End If

        Else
            Time_Log_Mouse_Left_Button_Flag = 0
            Time_Log_Mouse_Left_Button_Coordinates_New = 0
            Time_Log_Mouse_Right_Button_Flag = 0
        End If

        ' A change in sample count means new data. The view jumps to the newest sample and mouse
        ' states are reset; this also happens on the first paint.
        If Time_Log_Event_Store <> Samples Then 'new Event (not the same as first)

            Time_Log_ScrollBar.Value = Time_Log_ScrollBar.Maximum

            Time_Log_Mouse_Left_Button_Flag = 0
            Time_Log_Mouse_Left_Button_Coordinates_New = 0
            Time_Log_Mouse_Right_Button_Flag = 0
        End If

        Time_Log_Event_Store = Samples  'store last Event

        If Time_Log_Jump_Flag = 1 Then 'jump to event flag
            Time_Log_Jump_Flag = 0
            XT_2 = Xe - (Samples - 2) * TempTlz + ZXP                  'position of time line two on the screen
            ' Scroll value that places the jump time, counted back from the newest sample at
            ' Maximum. The last term is only the rounding difference between half the width and
            ' XH.
            Dim TempScrPos As Long = Time_Log_ScrollBar.Maximum - ((CT - Time_Log_Jump_Time) / TB * TempTlz) + ((Xe - Xa) / 2 - XH)    'calculate requiered scroll bar positon

            ' Values from half the width up to Maximum are applied directly. Beyond Maximum the
            ' view is pinned to the newest sample, and the message is shown only when the target
            ' lies more than half a width past it.
            If TempScrPos >= (Xe - Xa) / 2 And TempScrPos <= Time_Log_ScrollBar.Maximum Then    'if the new position is inside the range (Min - Max)
                Time_Log_ScrollBar.Value = TempScrPos                                           'set scroll bar position
                Event_Log_Error_Text = ""
                Event_Log_Flag = 0                                                              'clear event log error in task bar Print Message "VALUE IN RANGE"
            ElseIf TempScrPos > Time_Log_ScrollBar.Maximum Then
                Time_Log_ScrollBar.Value = Time_Log_ScrollBar.Maximum
                If TempScrPos > (Time_Log_ScrollBar.Maximum + ((Xe - Xa) / 2)) Then                                                      'check if the event is outside the range of the sample in the RAM
                    Event_Log_Error_Text = "Event out of range"                                 'place text in Print Message "VALUE OUT OF RANGE"
                    ' Event_Log_Flag counts paints, so the message stays for that many redraws
                    ' (see the countdown at the end).
                    Event_Log_Flag = 20                                               'set event log error alert flag
                End If
            Else
                If TempScrPos < (Xe - Xa) / 2 Then 'out of range
                    Time_Log_ScrollBar.Value = 0                                                'set scroll bar to min and....
                End If

            End If
        End If
        '#End Region

        ZXP = Time_Log_ScrollBar.Maximum - Time_Log_ScrollBar.Value + Time_Log_Mouse_Left_Button_Coordinates_New - XH    'global zoom point

        '#Region "Start plotting backgrond graph"
        e.Graphics.FillRectangle(Brush_Background, Xa, Ya, Xe - Xa, Ye - Ya)    'draw background
        '#End Region

        '#Region "Start plotting horizontal graph"

        XT = Xe + ZXP   'real X pointer postion on screen
        ' YT starts as the pixel width of 100 samples. TG1 is halved or doubled with it until a
        ' grid step lies within 75..150 px, giving at most 11 steps. Example: zoom 8 gives 800 →
        ' 400 → 200 → 100 px, with TG1 = TB*100/8.
        YT = 100 * TempTlz 'Time Zoom; value = time between main time line
        TG0 = 0             'time scale zero
        TG1 = TB * 100      'Time base; Time between samples * 100 = Sec
        For G = 0 To 10 Step 1
            If YT > 150 Then
                YT = YT / 2
                TG1 = TG1 / 2
            ElseIf YT < 75 Then
                YT = YT * 2
                TG1 = TG1 * 2
            Else
                Exit For
            End If
        Next


        ' Cursor one and the "0s" grid line both sit at the x of the newest sample.
        XT_1 = XT       'position of time line one
        For G = 1 To (Samples / 100 + 10) * TempTlz Step 1  'draw 10% more that the xtpc sample
            If XT >= Xa And XT <= Xe Then       'check if the grid line is in the visible range
                e.Graphics.DrawLine(Pens_GridV, XT, Ya, XT, Ye + 5)     'draw grid line
                ' Labels count back from the newest sample, hence the minus sign.
                If TG0 = 0 Then     'convert value to text
                    TB_text = "0s"
                Else
                    TB_text = "-" & Convert_time(TG0, 0, 20)
                End If
                e.Graphics.DrawString(TB_text, F1, Brush_Black, XT - 4, Ye + 6)    'print convert value
            End If

            XT -= YT
            TG0 += TG1
            If XT < Xa Then Exit For
        Next
        e.Graphics.DrawLine(Pens_GridV, Xa, Ya, Xa, Ye)     'draw grid line
        e.Graphics.DrawLine(Pens_GridV, Xe, Ya, Xe, Ye)  'draw Cursor position line

        '#End Region

        '#Region "Start plotting data graph"

        XT = Ya 'Real Y pointer on screen 
        ' Five lines at quarter height. Each label starts at the channel offset at the top and
        ' drops by Scale/4 per line, so the bottom line shows Offset - Scale.
        YT = (Ye - Ya) / 4    'Division of Y channel
        TG0 = Time_Log_Offset(0)          'offset value set to 0 
        TG1 = Time_Log_Scale(0) / 4       'real value/division
        TG2 = Time_Log_Offset(2)          'offset value set to 0 
        TG3 = Time_Log_Scale(2) / 4       'real value/division
        TG4 = Time_Log_Offset(3)          'offset value set to 0 
        TG5 = Time_Log_Scale(3) / 4       'real value/division

        For G = 1 To 5 Step 1
            e.Graphics.DrawLine(Pens_GridV, Xa - 10, XT, Xe, XT)
            'draw value normal
            TB_text = Int(TG0)
            e.Graphics.DrawString(TB_text.PadLeft(4), F1, Brush_Black, Xa - 10, XT - 7, SF_H)
            'print text change for each channel
            TB_text = Format(Int(TG2) * 4.88 / 1000, "0.##") & Time_Log_Unit(2)
            e.Graphics.DrawString(TB_text.PadLeft(4), F2, Brush_Orange, Xa - 10, XT + 5, SF_H)

            'Load Cell
            TB_text = Int(TG4) & Time_Log_Unit(3)
            e.Graphics.DrawString(TB_text.PadLeft(4), F2, Brush_Green, Xa - 10, XT + 15, SF_H)

            XT += YT
            TG0 -= TG1
            TG2 -= TG3
            TG4 -= TG5
        Next

        ' First index that can be visible, derived from the scroll distance; negative values are
        ' clamped to 0.
        XP = ZXP / TempTlz
        If XP < 0 Then XP = 0
        For G = XP To Samples - 2 Step 1
            ' Array row G+1 is drawn at the x of index G, so the plot sits one row behind its
            ' index. The info box reads IFS+1 and IFS+2 to match this, and the loop ends at
            ' Samples-2 so row G+1 stays inside the array.
            If G > 0 And G < Samples Then  'don't  process first sample & last sample
                ' Index G lies G*TempTlz pixels left of Xe, shifted right by ZXP, the scroll
                ' distance back from the newest sample plus any drag offset not yet committed.
                XP2 = Xe - (G * TempTlz) + ZXP   'correct the postion for zoom & move (first on sreen point)
                XP3 = Xe - ((G - 1) * TempTlz) + ZXP   'correct the postion for zoom & move (second on sreen point)

                If XP3 > Xa And XP2 < Xe Then 'check if Gxtpc are in the visible range

                    For C = 0 To AN - 1 Step 1
                        If AV(C) = 1 Then
                            ' A channel before may have moved the end points to the edge.
                            XP2 = Xe - (G * TempTlz) + ZXP
                            XP3 = Xe - ((G - 1) * TempTlz) + ZXP
                            ' Time_Log_Scale(C) must be non-zero. The full Scale range spans the
                            ' plot height; e.g. Scale 1000 over 400 px gives 0.4 px per unit.
                            PL(C) = (Ye - Ya) / Time_Log_Scale(C) 'pixel per value

                            ' A value equal to the offset lands on the top edge; larger offsets
                            ' minus value move down.
                            YS = ((Time_Log_Offset(C) - Time_Log_Array(G + 1, C)) * PL(C)) + Ya
                            YEnd = ((Time_Log_Offset(C) - Time_Log_Array(G, C)) * PL(C)) + Ya

                            ' Segments crossing an edge are cut by linear interpolation at Xa or
                            ' Xe, so lines never reach the axis labels or the right margin.
                            If XP2 < Xa Then     'adjust pen postion to Visible range
                                YS = ((XP3 - Xa) / (XP3 - XP2)) * (YS - YEnd) + YEnd
                                XP2 = Xa
                            End If
                            If XP3 > Xe Then     'adjust pen postion to Visible range
                                YEnd = ((XP2 - Xe) / (XP2 - XP3)) * (YEnd - YS) + YS
                                XP3 = Xe

                            End If

                            e.Graphics.DrawLine(Graph_Pens(C), XP2, YS, XP3, YEnd)              'plot vector
                        End If
                    Next
                End If
            End If
            ' Segments are drawn right to left, so once one starts left of the control nothing
            ' further is visible.
            If XP2 < 0 Then Exit For
        Next
        '#End Region

        '#Region "Start plotting time cursors (time 1)"

        If XT_1 > Xa And XT_1 < Xe And Samples > 1 Then
            e.Graphics.DrawLine(Pen_Time_1_buffer, XT_1, Ya, XT_1, Ye)     'draw Cursor position line
            If XT_1 < Xe - 22 Then
                e.Graphics.DrawLine(Pen_Time_1_cursor, XT_1 + 11, Ya + 1, XT_1 + 11, Ye - 1)
                e.Graphics.DrawLine(Pen_Time_1_buffer, XT_1 + 22, Ya, XT_1 + 22, Ye)     'draw Cursor position line
                e.Graphics.DrawString(Time_Log_Text(0), F_Time1_Bold, Brush_Time_1, XT_1 + 3, Ya + 5, SF_V)   'CURSOR 1 and time value
                If Ye > 200 Then e.Graphics.DrawString("(" & Time_Log_Text(2) & ")", F_Time1, Brush_Time_1, XT_1 + 3, Ya + 70, SF_V)
            End If
        End If

        '#End Region

        '#Region "Start plotting time cursors (time 2)"

        XT_2 = Xe - ((Samples - 2) * TempTlz) + ZXP   'correct the postion for zoom & move (first on sreen point)
        If XT_2 > Xa And XT_2 < Xe And Samples > 1 Then
            e.Graphics.DrawLine(Pen_Time_2_buffer, XT_2, Ya, XT_2, Ye)     'draw Cursor position line
            If XT_2 > Xa + 22 Then
                e.Graphics.DrawLine(Pen_Time_2_cursor, XT_2 - 11, Ya + 1, XT_2 - 11, Ye - 1)
                e.Graphics.DrawLine(Pen_Time_2_buffer, XT_2 - 22, Ya, XT_2 - 22, Ye)     'draw Cursor position line
                e.Graphics.DrawString(Time_Log_Text(1), F_Time2_Bold, Brush_Time_2, XT_2 - 19, Ya + 5, SF_V)   'CURSOR 2 and time value
                If Ye > 200 Then e.Graphics.DrawString("(" & Convert_time(Samples * TB, 1, 13) & " " & Time_Log_Text(3) & ")", F_Time2, Brush_Time_2, XT_2 - 19, Ya + 70, SF_V)
            End If
        End If

        '#End Region

        '#Region "plot mouse time line"

        If XP_Mouse > Xa And XP_Mouse < Xe And YP_Mouse > Ya And YP_Mouse < Ye Then
            ' The mouse line is only drawn inside the recorded range.
            If XP_Mouse > Xe - ((Samples - 3) * TempTlz) + ZXP And GetActiveWindow() = Me.Handle Then e.Graphics.DrawLine(Pens_MouseTime, XP_Mouse, Ya + 1, XP_Mouse, Ye - 1)   'if the mouse is moving inside the event log draw a mouse line
        End If

        '#End Region

        '#Region "plot event log points if QUAVOLIO or DRADEREX2X"

        Dim LE As Byte  'current value of the log entry
        Dim LE_Mouse As Byte  'value of the log entry under the mouse
        Dim EL_XP As Long, EL_XP2 As Long, EL_XP3 As Long   'event buffer start, event buffer end, marker position

        ' Event markers need the view option, more than two samples and a loaded event grid.
        ' Column 0 of Event_Log_Array holds a time, column 1 a code.
        If EV = 1 And Time_Log_Array_Size > 2 And DataGrid_Event_Log.Rows.Count > 0 Then  'if check box is enabled, if the file contain cross sectional data and if event log one is loaded
            EM_T = 0                                                        'if there are no events clear characters
            EL_XP2 = XT_1      'set Xp to Time line One
            LE = 0

            ' Walked from the last entry down. EL_XP2 carries the marker x of the entry handled
            ' before, starting at cursor one.
            For G = Event_Log_Array.GetLength(0) - 1 To 0 Step -1 'Seach inside all data base

                '#Region "plot track line"

                If Event_Log_Array(G, 0) < CUInt((2 ^ 26) - 2) Then
                    ' Age in time units, divided by TB, gives samples and times zoom gives pixels.
                    ' Example: CT 10000, time 9000, TB 10, zoom 2 is 200 px left of the newest
                    ' sample before scrolling.
                    EL_XP3 = Xe - ((CT - Event_Log_Array(G, 0)) / TB * TempTlz) + ZXP   'Calculate marker position
                    LE = CByte(Event_Log_Array(G, 1))                      'read last log entry value
                    ' Entries with a non-zero code shade from their marker to the previous marker
                    ' x, clipped to the cursors and the plot area.
                    If LE <> 0 And EL_XP3 > XT_2 Then                          'if the marker is right of time line two
                        EL_XP = EL_XP3
                        If EL_XP < XT_2 Then EL_XP = XT_2
                        If EL_XP > XT_1 Then EL_XP = XT_1
                        If EL_XP < Xa Then EL_XP = Xa
                        If EL_XP > Xe Then EL_XP = Xe
                        If EL_XP2 < Xa Then EL_XP2 = Xa
                        If EL_XP2 > Xe Then EL_XP2 = Xe
                        e.Graphics.FillRectangle(Brushes_EventLogBuffer, EL_XP - 1, Ya, EL_XP2 - EL_XP, Ye - Ya)
                        If EL_XP2 < EL_XP Then EL_XP2 = XT_1
                    End If
                    ' LE_Mouse keeps the code of the band under the mouse and stays 0 when there
                    ' is none. It selects the text in Error_Codes.
                    If XP_Mouse > EL_XP And XP_Mouse < EL_XP2 Then LE_Mouse = LE   'is the maouse inside event marker 

                    EL_XP2 = EL_XP3
                    ' EM_T keeps the rightmost x of a code 1 event; the limit band starts there.
                    If LE = 1 And EM_T < EL_XP3 Then EM_T = EL_XP3 'Store last event time 1 position

                    '#Region "plot current marker"

                    If EL_XP3 >= Xa And EL_XP3 <= Xe And EL_XP3 > XT_2 And EL_XP3 < XT_1 Then

                        PolygonPoints_Event(0) = New Drawing.Point(EL_XP3 - 15, 0)
                        PolygonPoints_Event(1) = New Drawing.Point(EL_XP3 + 15, 0)
                        PolygonPoints_Event(2) = New Drawing.Point(EL_XP3, 20)

                        e.Graphics.DrawLine(PenErrorbar, EL_XP3, Ya + 15, EL_XP3, Ye - 1)

                        ' Code 0 is drawn green, a code equal to Reboot_Error blue, and all others
                        ' yellow with red text.
                        If LE = 0 Then
                            e.Graphics.FillPolygon(Brushes_ErrorbarOK, PolygonPoints_Event)
                            e.Graphics.DrawPolygon(Pens_ErrorbarOK, PolygonPoints_Event)
                            e.Graphics.DrawString(Format(LE, "00"), F_Errorbar, Brushes_ErrorbarOKText, EL_XP3, 0, SF_C)

                            e.Graphics.DrawLine(Pens_ErrorbarMiddleOK, EL_XP3, Ya + 15, EL_XP3, Ye - 1)
                        ElseIf LE = Reboot_Error Then
                            e.Graphics.FillPolygon(Brushes_ErrorbarINFO, PolygonPoints_Event)
                            e.Graphics.DrawPolygon(Pens_ErrorbarINFO, PolygonPoints_Event)
                            e.Graphics.DrawString(Format(LE, "00"), F_Errorbar, Brushes_ErrorbarINFOText, EL_XP3, 0, SF_C)

                            e.Graphics.DrawLine(Pens_ErrorbarMiddleINFO, EL_XP3, Ya + 15, EL_XP3, Ye - 1)
                        Else
                            e.Graphics.FillPolygon(Brushes_ErrorbarError, PolygonPoints_Event)
                            e.Graphics.DrawPolygon(Pens_ErrorbarError, PolygonPoints_Event)
                            e.Graphics.DrawString(Format(LE, "00"), F_Errorbar, Brushes_ErrorbarErrorText, EL_XP3, 0, SF_C)

                            e.Graphics.DrawLine(Pens_ErrorbarMiddleError, EL_XP3, Ya + 20, EL_XP3, Ye - 1)
                        End If
                        ' The dot at the bottom marks the entry last jumped to.
                        If Time_Log_Jump_Time = Event_Log_Array(G, 0) Then e.Graphics.FillEllipse(Brushes_EventLogMarker, EL_XP3 - 5, Ye - 5, 10, 10)

                    End If

                    '#End Region

                End If

                '#End Region

            Next
        End If

        '#End Region

        '#Region "plot range current limits"

        If Samples > 2 And UL > 0 And UL < 1024 And LL > 0 And LL < 1024 Then
            If EM_T > 0 Then
                XP2 = EM_T
            Else
                XP2 = Xa
            End If
            ' The band never starts left of cursor two or the plot area, and is not drawn when its
            ' start is at or past Xe.
            If XP2 < XT_2 Then XP2 = XT_2     'check if XP is on cursor
            If XP2 < Xa Then XP2 = Xa    'if XP is negative make XP 0
            If XP2 < Xe Then

                XP3 = XT_1
                If XP3 > Xe Then XP3 = Xe
                'calculate limit GraphPosX vom Limits in Bits/last 8 bit
                If UL > LL Then 'reverse range if uper limit is lower than the lower limit
                    YS = (1024 - UL) * ((Ye - Ya) / 1024) + Ya
                    YEnd = (1024 - LL) * ((Ye - Ya) / 1024) + Ya
                Else
                    YEnd = (1024 - UL) * ((Ye - Ya) / 1024) + Ya
                    YS = (1024 - LL) * ((Ye - Ya) / 1024) + Ya
                End If
                e.Graphics.FillRectangle(Brush_Limit, XP2, YS, XP3 - XP2, YEnd - YS)
                e.Graphics.DrawLine(Pen_Limit, XP2, YS, XP3, YS)     'drawupper limit line
                e.Graphics.DrawLine(Pen_Limit, XP2, YEnd, XP3, YEnd)     'draw lower limit line
                If XP2 + 20 < Xe Then
                    If UL > LL Then
                        e.Graphics.DrawString(UL, F_Limit, Brush_Limit_Text, XP2 + 1, YS - 12)    'print convert value
                        e.Graphics.DrawString(LL, F_Limit, Brush_Limit_Text, XP2 + 1, YEnd + 2)    'print convert value
                    Else
                        e.Graphics.DrawString(LL, F_Limit, Brush_Limit_Text, XP2 + 1, YS - 12)    'print convert value
                        e.Graphics.DrawString(UL, F_Limit, Brush_Limit_Text, XP2 + 1, YEnd + 2)    'print convert value
                    End If
                End If
            End If
        End If

        '#End Region

        '#Region "Start plotting info boxes"

        e.Graphics.FillRectangle(Brushes_InfoBox, Xe - 63, Ye - 33, 60, 30)
        e.Graphics.DrawRectangle(Pens_GridV, Xe - 63, Ye - 33, 60, 30)
        e.Graphics.DrawString("time base", F1, Brush_Black, Xe - 8, Ye - 32, SF_H)
        e.Graphics.DrawString(Convert_time(TB, 1, 9), F1, Brush_Black, Xe - 6, Ye - 17, SF_H)

        '#End Region

        '#Region "plot time values into the info box"

        Dim IFS As Long = CLng(Int((ZXP + Xe - XP_Mouse) / TempTlz))      'IFS..Integer Part of of the Filtered Samples
        Dim FFS As Single = ((ZXP + Xe - XP_Mouse) Mod TempTlz) / TempTlz 'FFS..Fraction Part of of the Filtered Samples

        ' Requiring the mouse right of the x of index Samples-2 keeps IFS at most Samples-3, so
        ' rows IFS+1 and IFS+2 below are always in range. IFS > 0 drops positions right of the
        ' newest sample.
        If IFS > 0 And XP_Mouse > Xa And XP_Mouse < Xe And YP_Mouse > Ya And YP_Mouse < Ye And XP_Mouse > (Xe - ((Samples - 2) * TempTlz) + ZXP) And GetActiveWindow() = Me.Handle Then 'filter out wrong values

            Dim TV As Integer 'Temp value
            Dim TV2 As Integer 'Temp value 2
            Dim RT As Long      'time diffrence of Two time Marker
            Dim ErrorMarkerDivX As Integer 'size diviation of the error marker

            If Time_Log_Mouse_Right_Button_Flag = 1 Then   'mouse right button was pressed store new time 1

                e.Graphics.DrawLine(Pen_Time_Measure, Time_Log_Mouse_Right_Button_Coordinates_X, Ya + 1, Time_Log_Mouse_Right_Button_Coordinates_X, Ye - 1)
                e.Graphics.DrawLine(Pen_Time_Measure, XP_Mouse, Ya + 1, XP_Mouse, Ye - 1)

                e.Graphics.DrawLine(Pen_Time_Measure_dash, Time_Log_Mouse_Right_Button_Coordinates_X, YP_Mouse, XP_Mouse, YP_Mouse)

                If Time_Log_Mouse_Right_Button_Coordinates_X > XP_Mouse Then 'time difference line
                    ErrorMarkerDivX = -8
                Else
                    ErrorMarkerDivX = 8
                End If

                PolygonPoints(0) = New Drawing.Point(Time_Log_Mouse_Right_Button_Coordinates_X, YP_Mouse)
                PolygonPoints(1) = New Drawing.Point(Time_Log_Mouse_Right_Button_Coordinates_X - ErrorMarkerDivX, YP_Mouse - 5)
                PolygonPoints(2) = New Drawing.Point(Time_Log_Mouse_Right_Button_Coordinates_X - ErrorMarkerDivX, YP_Mouse + 5)
                e.Graphics.FillPolygon(Brushes_Time2, PolygonPoints)

                PolygonPoints(0) = New Drawing.Point(XP_Mouse, YP_Mouse)
                PolygonPoints(1) = New Drawing.Point(XP_Mouse + ErrorMarkerDivX, YP_Mouse - 5)
                PolygonPoints(2) = New Drawing.Point(XP_Mouse + ErrorMarkerDivX, YP_Mouse + 5)
                e.Graphics.FillPolygon(Brushes_Time2, PolygonPoints)

                ' Pixel distance converted back to time. Example: 80 px at TB 10 and zoom 8 gives
                ' 100.
                RT = (Time_Log_Mouse_Right_Button_Coordinates_X - XP_Mouse) * TB / TempTlz 'Calculate time difference
                If RT < 0 Then RT = RT * -1

                ' 25 px taller than the plain box to hold the time measurement rows.
                e.Graphics.FillRectangle(Brushes_InfoBox, XP_Mouse + 10, YP_Mouse, 120, 77 + AN * 12)
                e.Graphics.DrawRectangle(Pens_GridV, XP_Mouse + 10, YP_Mouse, 120, 77 + AN * 12)
            Else
                e.Graphics.FillRectangle(Brushes_InfoBox, XP_Mouse + 10, YP_Mouse, 120, 52 + AN * 12)
                e.Graphics.DrawRectangle(Pens_GridV, XP_Mouse + 10, YP_Mouse, 120, 52 + AN * 12)
                RT = 0
            End If

            e.Graphics.DrawString(Event_Log_Name(0), F_Info_Small, Brush_Text, XP_Mouse + 13, YP_Mouse + 1)  'Time cursors

            'print time value
            e.Graphics.DrawString(Convert_time((IFS * TB) + (FFS * TB), 1, 16), F_Info, Brush_Text, XP_Mouse + 13, YP_Mouse + 11)

            e.Graphics.DrawLine(Pens_GridV, XP_Mouse + 10, YP_Mouse + 25, XP_Mouse + 10 + 120, YP_Mouse + 25) ' plot Information table header line "----"

            For C = 0 To AN - 1 Step 1
                e.Graphics.DrawEllipse(Graph_Pens(C), XP_Mouse + 17, YP_Mouse + 30 + (C * 12), 3, 3)              'draw circle
                e.Graphics.DrawString(Time_Log_Name(C), F_Info, Brush_Text, XP_Mouse + 25, YP_Mouse + 25 + (C * 12)) 'draw text cahnnel 1

                If C = 2 Then
                    ' Channel 2 is converted with 4.88 before interpolating, then shown divided by
                    ' 1000, matching its axis labels.
                    TV = CInt(Time_Log_Array(IFS + 1, C) * 4.88) 'Filtered Samples Value Main
                    TV2 = CInt(Time_Log_Array(IFS + 2, C) * 4.88) 'Filtered Samples Value Compair
                    TV = CInt(TV + ((TV2 - TV) * FFS))
                    e.Graphics.DrawString(Format(TV / 1000, "0.00") & Time_Log_Unit(C), F_Info, Brush_Text, XP_Mouse + 97, YP_Mouse + 25 + (C * 12))
                Else
                    TV = Time_Log_Array(IFS + 1, C) 'Filtered Samples Value Main
                    TV2 = Time_Log_Array(IFS + 2, C) 'Filtered Samples Value Compair
                    ' Linear interpolation between the two rows by the fraction of a sample under
                    ' the mouse.
                    TV = CInt(TV + ((TV2 - TV) * FFS))

                    e.Graphics.DrawString(TV & Time_Log_Unit(C), F_Info, Brush_Text, XP_Mouse + 97, YP_Mouse + 25 + (C * 12))
                End If

            Next
            ' C equals AN after the loop, so this line falls below the last channel row.
            e.Graphics.DrawLine(Pens_GridV, XP_Mouse + 10, YP_Mouse + 27 + (C * 12), XP_Mouse + 10 + 120, YP_Mouse + 27 + (C * 12)) ' plot Information table header line "----"

            ' Error_Codes needs an entry for every code that can occur. The text is cut to 23
            ' characters to fit the 120 px box.
            e.Graphics.DrawString(Strings.Left(Error_Codes(LE_Mouse), 23), F_Info_Small, Brush_Text, XP_Mouse + 13, YP_Mouse + 28 + (AN * 12))   'Print error text  
            e.Graphics.DrawString(Error_Code & LE_Mouse, F_Info, Brush_Text, XP_Mouse + 13, YP_Mouse + 38 + (AN * 12))             'Print error value

            If Time_Log_Mouse_Right_Button_Flag = 1 Then
                e.Graphics.DrawLine(Pens_GridV, XP_Mouse + 10, YP_Mouse + 52 + (C * 12), XP_Mouse + 10 + 120, YP_Mouse + 52 + (C * 12)) ' plot Information table header line "----"
                e.Graphics.DrawString("time measurement", F_Info_Small, Brushes_Time2_text, XP_Mouse + 13, YP_Mouse + 53 + (C * 12))            'Print text time measurement 
                e.Graphics.DrawString(Convert_time(RT, 1, 16), F_Info, Brushes_Time2_text, XP_Mouse + 13, YP_Mouse + 63 + (C * 12))           'Print Time measurment
            End If
        Else                                                                                      'plot mouse pointer info box
            ' When the mouse is outside the data, only the channel legend is shown at the top
            ' right.
            e.Graphics.FillRectangle(Brushes_InfoBox, Xe - 93, Ya + 3, 90, 6 + AN * 12)
            e.Graphics.DrawRectangle(Pens_GridV, Xe - 93, Ya + 3, 90, 6 + AN * 12)

            For C = 0 To AN - 1 Step 1
                e.Graphics.DrawEllipse(Graph_Pens(C), Xe - 88, Ya + 10 + (C * 12), 3, 3)
                e.Graphics.DrawString(Time_Log_Name(C), F_Info, Brush_Text, Xe - 78, Ya + 5 + (C * 12))
            Next
        End If

        '#End Region

        '#Region "Plot Custom Message"

        If Event_Log_Flag > 0 Then
            ' Shown while Event_Log_Flag is above 0. The flag drops by one per paint, so the
            ' message disappears after that many redraws.
            e.Graphics.FillRectangle(Brushes_InfoBox, AW - 80, AH - 15, 180, 30)
            e.Graphics.DrawRectangle(Pen_Message, AW - 80, AH - 15, 180, 30)
            e.Graphics.DrawString(Event_Log_Error_Text, F_Message, Brush_Message, AW + 10, AH - 10, SF_C)
            Event_Log_Flag -= 1
        End If

        '#End Region

        Time_Log_Tick.Enabled = True
    End Sub


#End Region

End Class
