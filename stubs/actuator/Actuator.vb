' Stand-in for the actuator on the serial port; it is not the device's firmware. It reads the program's
' request frames (AA cmd b2 b3 b4 chk) from standard input and writes its replies to standard output;
' socat joins both to a pseudo-terminal that the program opens as its port (see README). Every reply is
' read from a memory image that is loaded from the data file named on the command line and written back
' to it by "save now" (Debug window) and by the auto-save time.
Imports System.IO

Module Actuator

    ' The memory image, one table per kind of line in the data file:
    ' P parameters (0x1E), R RAM parameters (0x21), C counters (0x60, address 0 holds their number),
    ' H header values (0x61), T time-log words by ring address (0x63), E event-log words (0x64),
    ' S the stand-in's own settings (S 0 = auto-save time in minutes).
    Private ReadOnly Kinds As String = "PRCHTES"
    Private ReadOnly Image As New Dictionary(Of Char, SortedDictionary(Of Integer, Long))
    Private Data_File As String
    Private Last_Sub As Integer = -1
    Private Last_Save As DateTime = DateTime.Now

    Sub Main(args As String())
        Data_File = args(0)
        For Each k As Char In Kinds
            Image(k) = New SortedDictionary(Of Integer, Long)
        Next
        For Each line As String In File.ReadAllLines(Data_File)
            Dim f() As String = line.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
            If f.Length = 3 AndAlso Kinds.Contains(f(0)) Then
                Image(f(0)(0))(CInt(f(1))) = If(f(2).StartsWith("0x"), Convert.ToInt64(f(2).Substring(2), 16), CLng(f(2)))
            End If
        Next

        Dim input As Stream = Console.OpenStandardInput()
        Dim output As Stream = Console.OpenStandardOutput()
        Dim frame As New List(Of Byte)
        Do
            Dim b As Integer = input.ReadByte()
            If b < 0 Then Exit Do
            ' A frame starts with AA; a frame whose checksum fails loses its first byte and is searched again.
            If frame.Count = 0 AndAlso b <> &HAA Then Continue Do
            frame.Add(CByte(b))
            If frame.Count < 6 Then Continue Do
            If Fold(frame, 6) <> 255 Then
                frame.RemoveAt(0)
                Dim start As Integer = frame.IndexOf(&HAA)
                If start < 0 Then frame.Clear() Else frame.RemoveRange(0, start)
                Continue Do
            End If
            Dim reply() As Byte = Answer(frame(1), frame(2) * 256 + frame(3), frame(4))
            frame.Clear()
            output.Write(reply, 0, 6)
            output.Flush()
            If Get_("S"c, 0) > 0 AndAlso (DateTime.Now - Last_Save).TotalMinutes >= Get_("S"c, 0) Then Save()
        Loop
    End Sub

    ' The end-around-carry sum of SendFrame and crc(): a valid frame folds to exactly 255.
    Private Function Fold(bytes As IList(Of Byte), count As Integer) As Integer
        Dim sum As Integer = 0
        For i As Integer = 0 To count - 1
            sum += bytes(i)
            If sum >= 256 AndAlso i < 5 Then sum -= 255
        Next
        Return sum
    End Function

    Private Function Get_(kind As Char, address As Integer) As Long
        Dim value As Long = 0
        Image(kind).TryGetValue(address, value)
        Return value
    End Function

    Private Function Answer(cmd As Byte, address As Integer, sub_ As Byte) As Byte()
        Select Case cmd
            Case &H1E, &H21
                ' Parameter replies: 55 cmd+1 D0 D1 D2 chk, value D1*256+D2; the parameter number is b2.
                Dim value As Long = Get_(If(cmd = &H1E, "P"c, "R"c), address >> 8)
                Return Reply({&H55, cmd + 1, 0, CByte((value >> 8) And &HFF), CByte(value And &HFF)})
            Case &H60
                Return Diag(Get_("C"c, address))
            Case &H61
                Select Case address
                    Case 0 : Return Diag(Image("E"c).Count)
                    Case 2 : Return Diag(Get_("H"c, 14))
                    Case 12 : Return Diag(Image("T"c).Count)
                    Case Else : Return Diag(Get_("H"c, address))
                End Select
            Case &H63
                Return Diag(Get_("T"c, address))
            Case &H64
                Return Diag(Get_("E"c, address))
            Case &H62
                Command(sub_, address)
                Last_Sub = sub_
        End Select
        Return Diag(0)
    End Function

    ' Diagnostic replies: 56 D0 D1 D2 D3 chk, a big-endian 32-bit value.
    Private Function Diag(value As Long) As Byte()
        Return Reply({&H56, CByte((value >> 24) And &HFF), CByte((value >> 16) And &HFF), CByte((value >> 8) And &HFF), CByte(value And &HFF)})
    End Function

    Private Function Reply(bytes() As Byte) As Byte()
        Return bytes.Concat({CByte(255 - Fold(bytes, 5))}).ToArray()
    End Function

    Private Sub Command(sub_ As Byte, argument As Integer)
        Select Case sub_
            Case 3 : Clear_Time_Log()
            Case 4 : Image("H"c)(10) = argument
            Case 5 : Image("H"c)(15) = argument
            Case 13 : Image("E"c).Clear()
            Case 21 : Set_Counters(0)
            Case &HFF
                ' Init memory is 2 followed by FF.
                If Last_Sub = 2 Then
                    Clear_Time_Log()
                    Image("E"c).Clear()
                    Set_Counters(0)
                End If
            Case &H1F : Image("H"c)(14) = 67108862
            Case &H20
                For n As Integer = 1 To argument
                    Add_Event(n)
                Next
            Case &H21
                For n As Integer = 1 To argument
                    Add_Time_Log_Word(Sample(n))
                Next
            Case &H22
                If Image("T"c).Count = 0 Then Add_Time_Log_Word(Sample(0))
                Add_Time_Log_Word((CLng(argument) << 2) Or 1)
            Case &H23 : Set_Counters(&HFFFFFFF0L)
            Case &H24 : Image("S"c)(0) = argument
            Case &H25 : Save()
        End Select
    End Sub

    Private Sub Clear_Time_Log()
        Image("T"c).Clear()
        Image("H"c)(11) = 0
    End Sub

    Private Sub Set_Counters(value As Long)
        For i As Integer = 1 To CInt(Get_("C"c, 0)) - 1
            Image("C"c)(i) = value
        Next
    End Sub

    ' A plain time-log word: five 6-bit channels at bits 26, 20, 14, 8 and 2, bit 0 clear.
    Private Function Sample(n As Integer) As Long
        Dim set_value As Long = 32 + CLng(24 * Math.Sin(n / 8.0))
        Dim actual As Long = 32 + CLng(24 * Math.Sin((n - 2) / 8.0))
        Return (set_value << 26) Or (actual << 20) Or (CLng(8 + n Mod 16) << 14) Or (CLng(30 + n Mod 4) << 8) Or (actual << 2)
    End Function

    ' Each word goes to the ring address after the newest one; the ring holds H 13 words.
    Private Sub Add_Time_Log_Word(word As Long)
        Dim address As Integer = 0
        If Image("T"c).Count > 0 Then address = CInt((Get_("H"c, 11) + 1) Mod Math.Max(1L, Get_("H"c, 13)))
        Image("T"c)(address) = word
        Image("H"c)(11) = address
        Image("H"c)(14) = Get_("H"c, 14) + Math.Max(1L, Get_("H"c, 10))
    End Sub

    ' An event word: time in bits 31-6, code in bits 5-1, bit 0 set when a value word follows.
    ' Events are kept while the event memory (H 1) has room.
    Private Sub Add_Event(n As Integer)
        Dim codes() As Integer = {0, 3, 4, 7, 8, 11, 13, 20}
        Dim with_value As Boolean = n Mod 2 = 1
        Dim count As Integer = Image("E"c).Count
        If count + If(with_value, 2, 1) > Get_("H"c, 1) Then Exit Sub
        Image("H"c)(14) = Get_("H"c, 14) + 1
        Image("E"c)(count) = ((Get_("H"c, 14) And &H3FFFFFFL) << 6) Or (codes(n Mod codes.Length) << 1) Or If(with_value, 1, 0)
        If with_value Then Image("E"c)(count + 1) = (CLng(20 + n Mod 10) << 26) Or (CLng(n Mod 50) << 20) Or (24L << 14) Or (32L << 6) Or 30L
    End Sub

    Private Sub Save()
        Dim lines As New List(Of String)
        For Each line As String In File.ReadAllLines(Data_File)
            If line.StartsWith("#") Then lines.Add(line)
        Next
        For Each k As Char In Kinds
            For Each entry In Image(k)
                lines.Add(k & " " & entry.Key & " " & If(k = "T"c OrElse k = "E"c, "0x" & entry.Value.ToString("X8"), entry.Value.ToString()))
            Next
        Next
        File.WriteAllLines(Data_File, lines)
        Last_Save = DateTime.Now
    End Sub
End Module
