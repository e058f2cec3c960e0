''' <summary>
''' Captures batches of 16 records and files them in a chosen folder. Records come from a serial
''' port or from a ctcap.txt file, and the code's comments name their fields type, time, kWh and sub
''' kWh. Button1 sets the folders FileName2 and FileNameS and loads four setup files into shared
''' variables. Button4 reads the port into st2, Out1 saves those lines as ctcap.txt, and ctcap feeds
''' the file line by line to Process1. On the 16th record of a batch, Process1 calls Process2 to
''' order it and Writefiles to store it, and Alarmout1 then logs ListBox2. The shared state is sw1
''' (layout), sw3 (layout chosen), cnt1 (records in batch), cnt4 (batches wanted) and the batch
''' buffers, and most routines stop with a message until a folder is chosen.
''' </summary>
Public Class Form1

    ''' <summary>
    ''' Resets counters, layout switches and batch buffers when the form opens, so the layout is
    ''' later fixed by Button2, Button3 or the first line read, then refreshes the timestamp
    ''' strings.
    ''' </summary>
    Private Sub Form_Load() _
        Handles Me.Load
        cnt1 = 0
        cnt2 = 0
        cnt3 = 0
        cnt4 = 0
        sw1 = 0
        sw3 = 0
        sw4 = 0
        rec1S = "" : CTCAP1 = "" : MICRO2CAP = ""
        Beep()
        Getdate()
    End Sub

    ''' <summary>
    ''' Refreshes the shared timestamp strings from the clock: date1 as MM-DD-YYYY plus a space,
    ''' date2 as YYYYMMDD, time1 as HH:MM:SS, time3 and a3S as HHMMSS, and a1S as a four-character
    ''' folder tag followed by date2, so a1S &amp; a3S is 18 characters, the prefix width Process2
    ''' counts on.
    ''' </summary>
    Private Sub Getdate()
        If FileNameS = "" Then
            TextBox6.Text = "No folder selected." : Exit Sub
        End If

        Dim temp0 As String
        Dim temp2 As String
        Dim temp3 As String

        With Date.Now : temp0 = .Year : End With
        ' Month, day, hour, minute and second are padded to two digits, e.g. month 3 becomes "03";
        ' the year already has four.
        If Len(temp0) < 2 Then temp0 = "0" & temp0
        With Date.Now : temp2 = .Month : End With
        If Len(temp2) < 2 Then temp2 = "0" & temp2
        With Date.Now : temp3 = .Day : End With
        If Len(temp3) < 2 Then temp3 = "0" & temp3

        date1 = temp2 & "-" & temp3 & "-" & temp0 & " "
        date2 = temp0 & "" & temp2 & "" & temp3 & ""

        temp1 = Mid(TextBox5.Text, 1, 4)
        temp1 = Mid(FileNameS, Len(FileNameS) - 4, 4)
        ' X padding only matters when FileNameS is so short that Mid returns fewer than four
        ' characters; it keeps a1S at 12 characters.
        If Len(temp1) < 4 Then temp1 = temp1 & "X"
        If Len(temp1) < 4 Then temp1 = temp1 & "X"
        If Len(temp1) < 4 Then temp1 = temp1 & "X"
        If Len(temp1) < 4 Then temp1 = temp1 & "X"
        a1S = temp1 & date2

        With Date.Now : temp0 = .Hour : End With
        If Len(temp0) < 2 Then temp0 = "0" & temp0
        With Date.Now : temp2 = .Minute : End With
        If Len(temp2) < 2 Then temp2 = "0" & temp2
        With Date.Now : temp3 = .Second : End With
        If Len(temp3) < 2 Then temp3 = "0" & temp3

        time1 = temp0 & ":" & temp2 & ":" & temp3
        time3 = temp0 & "" & temp2 & "" & temp3

        a3S = time3
        time2 = date1 & a3S

        temp1 = time2
    End Sub

    ''' <summary>
    ''' Handles one record held in c1S: splits it, rewrites every field at a fixed width, appends
    ''' the result to the batch in rec1S, and on the 16th call of a batch hands the batch to
    ''' Process2 and Writefiles; it then checks the record against the circuit limits loaded by
    ''' LoadSetup2.
    ''' </summary>
    Private Sub Process1()
        If FileNameS = "" Then
            TextBox6.Text = "No folder selected." : Exit Sub
        End If

        Dim x As Integer
        Dim temp2(10) As String
        ' cnt1 counts calls in the current batch and is raised before the empty-line check below,
        ' so blank reads still move the batch toward 16.
        cnt1 = cnt1 + 1

        ' clear data names
        a = 0
        b = 0
        c = 0
        d = 0
        e = 0
        f = 0
        g = 0
        h = 0

        If c1S = "" Then Exit Sub

        ' break out data names
        temp2 = Split(c1S, ",")
        ' The record must carry at least four comma-separated fields, or eight when sw1 = 1; Val
        ' turns a non-numeric field into 0.
        a = Val(temp2(0)) ' type
        b = Val(temp2(1)) ' time
        c = Val(temp2(2)) ' kwh
        d = Val(temp2(3)) ' sub kwh
        If sw1 = 1 Then
            e = Val(temp2(4))
            f = Val(temp2(5))
            g = Val(temp2(6))
            h = Val(temp2(7))
        End If
        If CheckBox1.Checked = True Then
            ListBox2.Items.Add(" comm:" & c1S & "end")
        End If

        ' Str puts a leading space before a non-negative number, which Mid from position 2
        ' removes, e.g. Str(42) = " 42" gives "42".
        ast = Mid(Str(a), 2, Len(Str(a))) ' type
        bst = Mid(Str(b), 2, Len(Str(b))) ' time
        cst = Mid(Str(c), 2, Len(Str(c))) ' kwh
        dst = Mid(Str(d), 2, Len(Str(d))) ' sub kwh
        If sw1 = 1 Then
            est = Mid(Str(e), 2, Len(Str(e)))
            fst = Mid(Str(f), 2, Len(Str(f)))
            gst = Mid(Str(g), 2, Len(Str(g)))
            hst = Mid(Str(h), 2, Len(Str(h)))
        Else
            ' In the four-field layout the extra fields get zero strings of the same widths, but
            ' c2S leaves them out.
            est = "000"
            fst = "00000"
            gst = "00000"
            hst = "00000"
        End If

        ' Each pass adds at most one zero, so five passes can pad an empty string to five
        ' characters, e.g. cst "42" becomes "00042". Widths 2, 3, 5, 5 (plus 3, 5, 5, 5) make each
        ' segment 19 or 41 characters with its leading comma, the h that Process2 steps by; a
        ' value wider than its field is not cut and would shift those offsets.
        For x = 1 To 5

            If Len(ast) < 2 Then ast = "0" & ast
            If Len(bst) < 3 Then bst = "0" & bst
            If Len(cst) < 5 Then cst = "0" & cst
            If Len(dst) < 5 Then dst = "0" & dst
            If Len(est) < 3 Then est = "0" & est
            If Len(fst) < 5 Then fst = "0" & fst
            If Len(gst) < 5 Then gst = "0" & gst
            If Len(hst) < 5 Then hst = "0" & hst

        Next

        If sw1 = 0 Then c2S = ast & "," & bst & "," & cst & "," & dst

        If sw1 = 1 Then c2S = ast & "," & bst & "," & cst & "," & dst & "," & est & "," & fst & "," & gst & "," & hst

        ListBox1.Items.Add(c2S)

        ' Each record adds a comma plus its segment to rec1S; rec2S puts the 18-character prefix
        ' from the previous Getdate call in front, so segment m's type field starts at 20 + (m -
        ' 1) * h.
        rec1S = rec1S & "," & c2S
        rec2S = a1S & a3S & "" & rec1S

        ' Getdate runs after rec2S is built, so the batch written on the 16th call carries the
        ' time set during the 15th.
        Getdate()

        ' output files

        CTCAP1 = CTCAP1 & c1S & vbCrLf
        ' CTCAP1 keeps the raw lines and MICRO2CAP one time-and-date line per record until the
        ' batch is written and both are cleared.
        MICRO2CAP = MICRO2CAP & time1 & " " & date1 & vbCrLf

        ' The 15th record marks the batch as one read away from being written.
        If cnt1 = 15 Then
            PictureBox1.BackColor = Color.Green
            Label5.Text = " Update pending ... "
        End If

        ' On the 16th record the batch is ordered, written and cleared; cnt2 counts finished
        ' batches and cnt4, the batches still wanted, falls by one, which is what ends the Button4
        ' loop.
        If cnt1 = 16 Then
            Process2()
            Writefiles()
            PictureBox1.BackColor = Color.Green
            Label5.Text = "We have a good reading "
            cnt1 = 0 : cnt2 = cnt2 + 1
            Label4.Text = cnt2
            rec1S = "" : CTCAP1 = "" : MICRO2CAP = ""
            If cnt4 > 0 Then
                cnt4 = cnt4 - 1
                TextBox7.Text = cnt4
            End If
            Beep()
        End If

        ' check for alarm
        x = a
        ' The record type picks the circuit's limits from ct.dat and the second field b is
        ' compared with them. A high limit of 0, or of 255 and above, turns the high check off,
        ' and a low limit of 0 turns the low check off, so the default ct.dat limits 000 and 999
        ' disable both.
        vlo = Val(LL(x))
        vhi = Val(HL(x))
        If CheckBox1.Checked = True Then
            ListBox2.Items.Add(" alarm " & x & " " & vlo & " " & b & " " & vhi & " ")
        End If
        If vhi < 255 And b > vhi And vhi <> 0 Then
            ListBox2.Items.Add(ast & " high " & a1S & a3S)
        End If
        If vlo > 0 And b < vlo Then
            ListBox2.Items.Add(ast & " low  " & a1S & a3S)
        End If

    End Sub

    ''' <summary>
    ''' Copies the segments of rec2S into rec3S so that the segment whose two-digit type is n lands
    ''' in slot n (1 to 16); h is the segment width, 19 in the four-field layout and 41 in the
    ''' eight-field one, and j is the 18-character prefix length plus one.
    ''' </summary>
    Private Sub Process2()

        Dim j As Long : Dim h As Long
        Dim m As Long : j = 19 : h = 19
        Dim n As Long
        Dim temp1 As String
        If sw1 = 1 Then
            h = 41
        End If
        ' rec3S starts as a copy of rec2S with two spaces of room after slot 16, so a slot whose
        ' type never appears keeps the segment rec2S had there.
        rec3S = rec2S & "  "
        For n = 1 To 16
            For m = 1 To 16 ' 16
                temp1 = Trim(Str(n))
                If Len(temp1) < 2 Then temp1 = "0" & temp1
                ' With h = 19, a segment received third (m = 3) has its type field at d = 19 + 38
                ' + 1 = 58; if that type is "05" it goes to e = 19 + 76 + 1 = 96. Copying h
                ' characters from the type field carries the segment's trailing comma, which
                ' becomes the next slot's leading comma.
                d = j + ((m - 1) * h) + 1 ' condensed
                e = j + ((n - 1) * h) + 1 ' expanded
                If Mid(rec2S, d, 2) = temp1 Then
                    Mid(rec3S, e, h) = Mid(rec2S, d, h)
                End If
            Next
        Next

        ' The first four characters, the folder tag Getdate put in a1S, are overwritten with the
        ' first four of TextBox5.
        Mid(rec3S, 1, 4) = Mid(TextBox5.Text, 1, 4)

    End Sub

    ''' <summary>
    ''' Writes one finished batch to four files in FileNameS: mm.db1 and usage.cap grow with each
    ''' batch, while ct.cap and micro2.cap are replaced with the current batch's raw lines and
    ''' timestamps.
    ''' </summary>
    Private Sub Writefiles()

        Dim appendto As String
        Dim temp1 As String, temp2 As String

        temp1 = "" & vbCrLf

        ' The next-to-last character is the end of slot 16's copy: with h = 19 rec3S is 18 + 16 *
        ' 19 + 2 = 324 long, and blanking position 323 removes a comma carried in from a segment
        ' that was not last.
        lrecl = Len(rec3S)
        Mid(rec3S, lrecl - 1, 1) = " "

        ' write mm.db1
        temp2 = FileNameS & "mm.db1"
        Dim fso As Object
        Dim MyFile As Object

        fso = CreateObject("Scripting.FileSystemObject")

        appendto = ""
        ' Appending works by reading the whole file, closing the reader so the file is free, then
        ' recreating it with CreateTextFile and overwrite True.
        If System.IO.File.Exists(temp2) Then
            Dim fsi As IO.FileStream
            Dim strmi As IO.StreamReader

            fsi = New IO.FileStream(temp2, IO.FileMode.OpenOrCreate, IO.FileAccess.ReadWrite)
            strmi = New IO.StreamReader(fsi)
            strmi.BaseStream.Seek(0, IO.SeekOrigin.Begin)
            appendto = strmi.ReadToEnd()
            strmi.Close()

        End If

        System.IO.Directory.CreateDirectory(FileNameS)
        MyFile = fso.CreateTextFile(temp2, True)
        temp3 = ""
        ' The last two characters, the CRLF of the previous WriteLine, are dropped and temp1 puts
        ' one back before the new record, so the file ends with a single CRLF; a new file starts
        ' with an empty line.
        If Len(appendto) > 0 Then
            temp3 = Mid(appendto, 1, Len(appendto) - 2)
        End If
        MyFile.WriteLine(temp3 & temp1 & rec3S)
        MyFile.Close()

        If CheckBox1.Checked = True Then
            ListBox2.Items.Add("w3 " & temp2)
        End If

        ' write ct.cap
        temp2 = FileNameS & "ct.cap"

        fso = CreateObject("Scripting.FileSystemObject")
        ' From here on, a failure in any file step jumps to erroris1 and skips the remaining
        ' writes.
        On Error GoTo erroris1
        System.IO.Directory.CreateDirectory(FileNameS)
        MyFile = fso.CreateTextFile(temp2, True)
        MyFile.WriteLine(CTCAP1)
        MyFile.Close()

        If CheckBox1.Checked = True Then
            ListBox2.Items.Add("w4 " & temp2)
        End If

        ' write usage.cap
        temp2 = FileNameS & "usage.cap"
        fso = CreateObject("Scripting.FileSystemObject")
        appendto = ""
        If System.IO.File.Exists(temp2) Then
            Dim fsi As IO.FileStream
            Dim strmi As IO.StreamReader

            fsi = New IO.FileStream(temp2, IO.FileMode.OpenOrCreate, IO.FileAccess.ReadWrite)
            strmi = New IO.StreamReader(fsi)
            strmi.BaseStream.Seek(0, IO.SeekOrigin.Begin)
            appendto = strmi.ReadToEnd()
            strmi.Close()

        End If

        System.IO.Directory.CreateDirectory(FileNameS)
        MyFile = fso.CreateTextFile(temp2, True)
        temp3 = ""
        ' CTCAP1 already ends in CRLF, so trimming two characters removes only the CRLF added by
        ' the last WriteLine and usage.cap keeps every batch's raw lines in sequence.
        If Len(appendto) > 0 Then
            temp3 = Mid(appendto, 1, Len(appendto) - 2)
        End If
        MyFile.WriteLine(temp3 & CTCAP1)
        MyFile.Close()

        If CheckBox1.Checked = True Then
            ListBox2.Items.Add("w5 " & temp2)
        End If

        ' write micro2.cap
        temp2 = FileNameS & "micro2.cap"

        fso = CreateObject("Scripting.FileSystemObject")

        System.IO.Directory.CreateDirectory(FileNameS)
        MyFile = fso.CreateTextFile(temp2, True)
        MyFile.WriteLine(MICRO2CAP)
        MyFile.Close()

        If CheckBox1.Checked = True Then
            ListBox2.Items.Add("w6 " & temp2)
        End If

        Exit Sub

erroris1:
        TextBox6.Text = "Problem writing to database."

    End Sub

    ''' <summary>
    ''' Rewrites alarmlog.txt as its old text plus every ListBox2 line added since the previous
    ''' call, using the same read, trim and recreate steps as Writefiles.
    ''' </summary>
    Private Sub Alarmout1()

        If FileNameS = "" Then
            TextBox6.Text = "No folder selected." : Exit Sub
        End If

        Dim temp2 As String

        Dim fso As Object
        Dim fs1 As Object
        ' The items already written to alarmlog.txt by an earlier call.
        Static written As Integer

        temp2 = FileNameS & "alarmlog.txt"
        fso = CreateObject("Scripting.FileSystemObject")
        appendto = ""
        If System.IO.File.Exists(temp2) Then

            Dim fsi As IO.FileStream
            Dim strmi As IO.StreamReader

            fsi = New IO.FileStream(temp2, IO.FileMode.OpenOrCreate, IO.FileAccess.ReadWrite)
            strmi = New IO.StreamReader(fsi)
            strmi.BaseStream.Seek(0, IO.SeekOrigin.Begin)
            appendto = strmi.ReadToEnd()
            strmi.Close()

        End If

        System.IO.Directory.CreateDirectory(FileNameS)
        fs1 = fso.CreateTextFile(temp2, True)
        temp3 = ""
        If Len(appendto) > 0 Then
            temp3 = Mid(appendto, 1, Len(appendto) - 2)
        End If
        fs1.WriteLine(temp3)

        j = ListBox2.Items.Count - 1
        For i = written To j
            temp1 = ListBox2.Items.Item(i)
            fs1.WriteLine(temp1)
        Next
        ' written becomes the current item count, so the next call starts after these lines and
        ' the "w7" line added below is logged next time; if the list has shrunk, the loop runs no
        ' times and written drops to the new count.
        written = j + 1

        fs1.Close()

        If CheckBox1.Checked = True Then
            ListBox2.Items.Add("w7 " & temp2)
        End If

    End Sub

    ''' <summary>
    ''' Reads parm.txt from the parent folder FileName2: the first line is a ruler and is skipped,
    ''' the next four go into parm01 to parm04 as text. A missing file or read error shows a message
    ''' instead.
    ''' </summary>
    Private Sub LoadSetup0()

        Dim fsi As IO.FileStream
        Dim strmi As IO.StreamReader

        Dim temp1 As String
        Dim temp2 As String
        temp2 = FileName2 + "parm.txt"

        On Error GoTo erroris1
        fsi = New IO.FileStream(temp2, IO.FileMode.Open, IO.FileAccess.ReadWrite)
        strmi = New IO.StreamReader(fsi)
        strmi.BaseStream.Seek(0, IO.SeekOrigin.Begin)
        temp1 = strmi.ReadLine()
        parm01 = strmi.ReadLine()
        parm02 = strmi.ReadLine()
        parm03 = strmi.ReadLine()
        parm04 = strmi.ReadLine()
        If CheckBox1.Checked = True Then
            ListBox2.Items.Add(" parm01 " & parm01 & "")
        End If
        strmi.Close()
        Exit Sub
erroris1:
        TextBox6.Text = "Problem with file parm.txt"

    End Sub

    ''' <summary>
    ''' Loads micro.dat from FileNameS: four one-number lines into SCAL, SCA2, PRICE and COL, then
    ''' three lines of four numbers read from columns 1, 15, 29 and 42, five characters wide, into
    ''' C00 to C11.
    ''' </summary>
    Private Sub LoadSetup1()

        Dim fsi As IO.FileStream
        Dim strmi As IO.StreamReader

        Dim temp1 As String
        Dim temp2 As String

        temp2 = FileNameS & "micro.dat"

        On Error GoTo erroris1
        fsi = New IO.FileStream(temp2, IO.FileMode.Open, IO.FileAccess.ReadWrite)
        strmi = New IO.StreamReader(fsi)
        strmi.BaseStream.Seek(0, IO.SeekOrigin.Begin)
        temp1 = strmi.ReadLine()
        SCAL = Val(temp1) : temp1 = strmi.ReadLine()
        SCA2 = Val(temp1) : temp1 = strmi.ReadLine()
        PRICE = Val(temp1) : temp1 = strmi.ReadLine()
        COL = Val(temp1) : temp1 = strmi.ReadLine()
        ' With the default line " 0             1             2             3 " these columns
        ' yield 0, 1, 2 and 3, since Val skips the surrounding spaces.
        C00 = Val(Mid(temp1, 1, 5))
        C01 = Val(Mid(temp1, 15, 5))
        C02 = Val(Mid(temp1, 29, 5))
        C03 = Val(Mid(temp1, 42, 5))
        temp1 = strmi.ReadLine()
        C04 = Val(Mid(temp1, 1, 5))
        C05 = Val(Mid(temp1, 15, 5))
        C06 = Val(Mid(temp1, 29, 5))
        C07 = Val(Mid(temp1, 42, 5))
        temp1 = strmi.ReadLine()
        C08 = Val(Mid(temp1, 1, 5))
        C09 = Val(Mid(temp1, 15, 5))
        C10 = Val(Mid(temp1, 29, 5))
        C11 = Val(Mid(temp1, 42, 5))
        ' cnt5 and cnt6 start ten below C03; with the default file C03 is 3, giving -7.
        cnt5 = C03 - 10 : cnt6 = cnt5
        If CheckBox1.Checked = True Then
            ListBox2.Items.Add(" Scal " & SCAL & "")
        End If
        strmi.Close()
        Exit Sub
erroris1:
        TextBox6.Text = "Problem with file micro.dat"

    End Sub

    ''' <summary>
    ''' Loads 16 fixed-column circuit lines from ct.dat into CKTS, BK, PF, LV, LL and HL, indexed 1
    ''' to 16, with the column ranges noted beside each field.
    ''' </summary>
    Private Sub LoadSetup2()
        Dim fsi As IO.FileStream
        Dim strmi As IO.StreamReader
        Dim temp2 As String
        Dim x As Integer

        temp2 = FileNameS & "ct.dat"

        On Error GoTo erroris1
        fsi = New IO.FileStream(temp2, IO.FileMode.Open, IO.FileAccess.ReadWrite)
        strmi = New IO.StreamReader(fsi)
        strmi.BaseStream.Seek(0, IO.SeekOrigin.Begin)
        For x = 1 To 16
            rec4S = strmi.ReadLine
            CKTS(x) = Mid(rec4S, 1, 25) ' 1-25
            BK(x) = Val(Mid(rec4S, 27, 4)) ' 27-30
            PF(x) = Val(Mid(rec4S, 32, 4)) ' 32-35
            LV(x) = Val(Mid(rec4S, 37, 3)) ' 37-39
            ' Four characters from 41 reach the comma at 44; Val stops there, so the default
            ' "000," gives 0.
            LL(x) = Val(Mid(rec4S, 41, 4)) ' 41-44
            HL(x) = Val(Mid(rec4S, 45, 3)) ' 45-47
            ' A blank or zero LV column falls back to 120, the value the default ct.dat holds.
            If LV(x) = 0 Then LV(x) = 120
        Next
        If CheckBox1.Checked = True Then
            ListBox2.Items.Add(" CKTS " & CKTS(1) & "")
        End If
        strmi.Close()
        Exit Sub
erroris1:
        TextBox6.Text = "Problem with file ct.dat"

    End Sub

    ''' <summary>
    ''' Reads the first line of micro.txt into CoNameS.
    ''' </summary>
    Private Sub LoadSetup3()
        Dim fsi As IO.FileStream
        Dim strmi As IO.StreamReader
        Dim temp2 As String

        temp2 = FileNameS & "micro.txt"

        On Error GoTo erroris1
        fsi = New IO.FileStream(temp2, IO.FileMode.Open, IO.FileAccess.ReadWrite)
        strmi = New IO.StreamReader(fsi)
        strmi.BaseStream.Seek(0, IO.SeekOrigin.Begin)
        CoNameS = strmi.ReadLine
        If CheckBox1.Checked = True Then
            ListBox2.Items.Add(" CoNameS " & CoNameS & "")
        End If
        strmi.Close()
        Exit Sub
erroris1:
        TextBox6.Text = "Problem with file micro.txt"

    End Sub

    ''' <summary>
    ''' Creates a default parm.txt in FileName2 when none exists: a column ruler line, which
    ''' LoadSetup0 skips, then the values 01 to 04.
    ''' </summary>
    Private Sub InitSetup0()

        Dim temp1 As String

        Dim temp2 As String
        temp2 = FileName2 + "parm.txt"
        Dim fso As Object
        Dim MyFile As Object

        fso = CreateObject("Scripting.FileSystemObject")
        If System.IO.File.Exists(temp2) Then Exit Sub
        On Error GoTo erroris1
        System.IO.Directory.CreateDirectory(FileName2)
        MyFile = fso.CreateTextFile(temp2, True)
        temp1 = "....+....1....+....2....+....3....+....4....+....5....+....6....+....7....+....8....+....9"
        MyFile.WriteLine(temp1)
        temp1 = "01"
        MyFile.WriteLine(temp1)
        temp1 = "02"
        MyFile.WriteLine(temp1)
        temp1 = "03"
        MyFile.WriteLine(temp1)
        temp1 = "04"
        MyFile.WriteLine(temp1)
        MyFile.Close()
        Exit Sub
erroris1:
        TextBox6.Text = "Problem creating file parm.txt"
    End Sub


    ''' <summary>
    ''' Creates a default micro.dat in LoadSetup1's line order and columns when the file is absent,
    ''' or testmicro.dat when CheckBox1 is ticked; an existing file is left as it is.
    ''' </summary>
    Private Sub InitSetup1()

        Dim temp1 As String
        Dim temp2 As String
        temp2 = FileNameS & "micro.dat"
        If CheckBox1.Checked = True Then temp2 = FileNameS & "testmicro.dat"

        Dim fso As Object
        Dim MyFile As Object

        fso = CreateObject("Scripting.FileSystemObject")

        If System.IO.File.Exists(temp2) Then Exit Sub
        On Error GoTo erroris1
        System.IO.Directory.CreateDirectory(FileNameS)
        MyFile = fso.CreateTextFile(temp2, True)
        temp1 = " 12.75                                       "
        MyFile.WriteLine(temp1)
        temp1 = " 2516.447                                    "
        MyFile.WriteLine(temp1)
        temp1 = " 16.95                                        "
        MyFile.WriteLine(temp1)
        temp1 = " 1                                           "
        MyFile.WriteLine(temp1)
        temp1 = " 0             1             2             3 "
        MyFile.WriteLine(temp1)
        temp1 = " 4             5             6             7 "
        MyFile.WriteLine(temp1)
        temp1 = " 7             7             0             0 "
        MyFile.WriteLine(temp1)
        MyFile.Close()
        Exit Sub
erroris1:
        TextBox6.Text = "Problem creating file micro.dat"
    End Sub

    ''' <summary>
    ''' Creates a default ct.dat of 16 circuit lines in LoadSetup2's columns: BK 0020, PF 1.00, LV
    ''' 120, low limit 000 and high limit 999, which leave both alarm checks off.
    ''' </summary>
    Private Sub InitSetup2()

        Dim temp1 As String
        Dim temp2 As String
        temp2 = FileNameS & "ct.dat"
        If CheckBox1.Checked = True Then temp2 = FileNameS & "testct.dat"
        Dim fso As Object
        Dim MyFile As Object

        fso = CreateObject("Scripting.FileSystemObject")

        If System.IO.File.Exists(temp2) Then Exit Sub
        On Error GoTo erroris1
        System.IO.Directory.CreateDirectory(FileNameS)
        MyFile = fso.CreateTextFile(temp2, True)
        temp1 = "  1 -                    ,0020,1.00,120,000,999                       ."
        MyFile.WriteLine(temp1)
        temp1 = "  2 -                    ,0020,1.00,120,000,999                       ."
        MyFile.WriteLine(temp1)
        temp1 = "  3 -                    ,0020,1.00,120,000,999                       ."
        MyFile.WriteLine(temp1)
        temp1 = "  4 -                    ,0020,1.00,120,000,999                       ."
        MyFile.WriteLine(temp1)
        temp1 = "  5 -                    ,0020,1.00,120,000,999                       ."
        MyFile.WriteLine(temp1)
        temp1 = "  6 -                    ,0020,1.00,120,000,999                       ."
        MyFile.WriteLine(temp1)
        temp1 = "  7 -                    ,0020,1.00,120,000,999                       ."
        MyFile.WriteLine(temp1)
        temp1 = "  8 -                    ,0020,1.00,120,000,999                       ."
        MyFile.WriteLine(temp1)
        temp1 = "  9 -                    ,0020,1.00,120,000,999                       ."
        MyFile.WriteLine(temp1)
        temp1 = " 10 -                    ,0020,1.00,120,000,999                       ."
        MyFile.WriteLine(temp1)
        temp1 = " 11 -                    ,0020,1.00,120,000,999                       ."
        MyFile.WriteLine(temp1)
        temp1 = " 12 -                    ,0020,1.00,120,000,999                       ."
        MyFile.WriteLine(temp1)
        temp1 = " 13 -                    ,0020,1.00,120,000,999                       ."
        MyFile.WriteLine(temp1)
        temp1 = " 14 -                    ,0020,1.00,120,000,999                       ."
        MyFile.WriteLine(temp1)
        temp1 = " 15 -                    ,0020,1.00,120,000,999                       ."
        MyFile.WriteLine(temp1)
        temp1 = " 16 -                    ,0020,1.00,120,000,999                       ."
        MyFile.WriteLine(temp1)

        MyFile.Close()
        Exit Sub
erroris1:
        TextBox6.Text = "Problem creating file ct.dat"
    End Sub

    ''' <summary>
    ''' Creates a default micro.txt whose first line is the name LoadSetup3 reads into CoNameS,
    ''' followed by fixed text lines.
    ''' </summary>
    Private Sub InitSetup3()

        Dim temp1 As String
        Dim temp2 As String
        temp2 = FileNameS & "micro.txt"
        If CheckBox1.Checked = True Then temp2 = FileNameS & "testmicro.txt"
        Dim fso As Object
        Dim MyFile As Object

        fso = CreateObject("Scripting.FileSystemObject")

        If System.IO.File.Exists(temp2) Then Exit Sub
        On Error GoTo erroris1
        System.IO.Directory.CreateDirectory(FileNameS)
        MyFile = fso.CreateTextFile(temp2, True)
        temp1 = "                               Voltronics Corp.                              "
        MyFile.WriteLine(temp1)
        temp1 = "                                                                             "
        MyFile.WriteLine(temp1)
        temp1 = "         Energy usage charges due and payable for the period ending.         "
        MyFile.WriteLine(temp1)
        temp1 = "         Taxes and customer charges have been added proportionately.         "
        MyFile.WriteLine(temp1)
        temp1 = "         Thank you for your prompt payment.                                  "
        MyFile.WriteLine(temp1)
        temp1 = "            Customer      Billing Period             Usage      Amount Due   "
        MyFile.WriteLine(temp1)
        temp1 = " Rate: Non-demand, Non-TOU - Customer chg incl.      @ xxxx     cts/kwh      "
        MyFile.WriteLine(temp1)
        MyFile.Close()
        Exit Sub
erroris1:
        TextBox6.Text = "Problem creating file micro.txt"
    End Sub

    ''' <summary>
    ''' Sets the working folders from a file picked in the dialog and loads all four setup files; it
    ''' does nothing once a capture run has set sw2.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        If sw2 = 1 Then Exit Sub

        cnt4 = Val(TextBox7.Text)

        OpenFileDialog1.ShowDialog()

        TextBox1.Text = OpenFileDialog1.FileName
        temp1 = OpenFileDialog1.FileName
        Dim k As Integer
        j = 0
        k = 0
        For i = 1 To Len(temp1)
            If Mid(temp1, i, 1) = "\" Then
                k = j
                j = i
            End If
            If Mid(temp1, i, 1) = "/" Then
                k = j
                j = i
            End If
        Next

        ' k < 1 means fewer than two separators, which includes a cancelled dialog with an empty
        ' file name.
        If k < 1 Then
            TextBox6.Text = "No folder selected." : Exit Sub
        End If

        TextBox1.Text = Mid(temp1, 1, k - 1)
        FileName2 = TextBox1.Text & "\"

        TextBox5.Text = Mid(FileName2, Len(FileName2) - 4, 4)

        If CheckBox1.Checked = True Then
            ListBox2.Items.Add("FileName2 = " & FileName2)
        End If

        Timer1.Interval = 1000

        TextBox1.Text = Mid(temp1, 1, j - 1)
        FileNameS = TextBox1.Text & "\"

        ' TextBox5 ends up with the last four characters of the FileNameS folder name, e.g.
        ' "unit", which Process2 stamps on each ordered record.
        TextBox5.Text = Mid(FileNameS, Len(FileNameS) - 4, 4)

        If CheckBox1.Checked = True Then
            ListBox2.Items.Add("FileNameS = " & FileNameS)
        End If

        ' LoadSetup0 reads from FileName2 and the others from FileNameS, so both are set first;
        ' LoadSetup2 fills the limits that Process1's alarm check uses.
        LoadSetup0()

        LoadSetup1()

        LoadSetup2() 'cts

        LoadSetup3()

    End Sub

    ''' <summary>
    ''' The first press of Button2 or Button3 fixes the layout (four fields here, eight with
    ''' Button3) before any data is seen; every later press processes ctcap.txt.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If sw3 = 0 Then
            sw1 = 0 : sw3 = 1 : Label3.Text = "mMI"
        Else
            ctcap()
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If sw3 = 0 Then
            sw1 = 1 : sw3 = 1 : Label3.Text = "mMII"
        Else
            ctcap()
        End If
    End Sub

    ''' <summary>
    ''' Processes the saved capture file, then logs the ListBox2 lines it produced to alarmlog.txt.
    ''' </summary>
    Private Sub ctcap()
        ctcap2()    'reads ctcap.txt data
        Alarmout1()
    End Sub

    ''' <summary>
    ''' Feeds ctcap.txt to Process1 line by line: the first line is a sync line that is only read,
    ''' then up to 16 data lines follow, so a full file completes one batch when cnt1 started at 0.
    ''' </summary>
    Private Sub ctcap2()
        ' sw2 is set before the folder check, so Button1 stops responding after the first attempt.
        sw2 = 1

        If FileNameS = "" Then TextBox6.Text = "No folder selected." : Exit Sub

        Dim j As Integer : Dim temp1 As String

        j = 0 : cnt7 = 0

        temp1 = FileNameS & "ctcap.txt"

        On Error GoTo erroris1

        Dim fsi As IO.FileStream
        Dim strmi As IO.StreamReader

        fsi = New IO.FileStream(temp1, IO.FileMode.Open, IO.FileAccess.Read)
        strmi = New IO.StreamReader(fsi)
        strmi.BaseStream.Seek(0, IO.SeekOrigin.Begin)

        c1S = strmi.ReadLine()

        ListBox1.Items.Add("sync ")
        PictureBox1.BackColor = Color.Yellow

        ' eventually bring in 16 records

        temp1 = ""

        i = 0 : j = 1
        Do Until i = 1
            ' One blank line between records is skipped. Past the end of the file ReadLine returns
            ' Nothing, which VB compares equal to "", so Process1 receives an empty line and only
            ' counts it.
            c1S = strmi.ReadLine() : If c1S = "" Then c1S = strmi.ReadLine()
            j = j + 1 : cnt3 = cnt3 + 1
            ' While no layout has been chosen, the line length decides: more than 18 characters
            ' means the eight-field layout.
            If sw3 = 0 Then
                If Len(c1S) > 18 Then
                    sw1 = 1 : sw3 = 1 : Label3.Text = "mMII"
                Else
                    sw1 = 0 : sw3 = 1 : Label3.Text = "mMI"
                End If
            End If
            If Trim(Mid(c1S, 1, 3)) <> "eof" Then Process1()
            ' cnt4 is read back from TextBox7, which Process1 updates when it finishes a batch, so
            ' edits to the box take effect during the run.
            cnt4 = Val(TextBox7.Text)
            If Trim(Mid(c1S, 1, 3)) = "eof" Then i = 1
            ' j starts at 1 and rises once per data line, so the loop stops after the 16th line
            ' even without an eof marker.
            If j > 16 Then i = 1
            If i = 1 Then
                strmi.Close()
                strmi.Dispose()
                Exit Sub
            End If
        Loop
        Exit Sub
erroris1:
        TextBox6.Text = "Problem with file ctcap.txt - eof"
    End Sub

    ''' <summary>
    ''' Sends the switch code, then repeats serial captures until cnt4 drops below 1; cnt4 falls
    ''' when Process1 finishes a batch and is set to 0 when no port exists.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        writecomport()

        Do Until cnt4 < 1
            ListBox1.Items.Clear()
            readcomport()
        Loop

    End Sub

    ''' <summary>
    ''' Reads 17 lines from the serial port into st2(1) to st2(17), the first shown as the sync
    ''' line, then saves them with Out1 as the capture file and runs ctcap on it.
    ''' </summary>
    Private Sub readcomport()

        PictureBox1.BackColor = Color.DarkRed

        Dim port(100) As String
        eoj = 0 : i = 0 : j = 0 : k = 16 : st1 = ""

        If CheckBox1.Checked = True Then
            ListBox2.Items.Add("Available Ports:")
        End If

        Dim portName As String

        For Each portName In System.IO.Ports.SerialPort.GetPortNames()
            temp1 = "   {0}" & portName
            If CheckBox1.Checked = True Then
                ListBox2.Items.Add(temp1)
            End If
            i = i + 1
            port(i) = portName
        Next

        temp1 = port(1)

        If CheckBox1.Checked = True Then
            ListBox2.Items.Add("Using 1st avail: " & temp1)

        End If

        If port(1) = "" Then
            ListBox2.Items.Add("No port available")
            cnt4 = 0
            Exit Sub
        End If

        ' TextBox2 holds a 1-based index into the port list, e.g. 2 picks the second name returned
        ' by GetPortNames.
        SerialPort1.PortName = port(Val(TextBox2.Text))

        SerialPort1.Open()
        Timer1.Interval = 1000

        Do Until eoj = 1
            ' eoj is set only after j passes k, and the read below still happens on that pass, so
            ' j runs 1 to 17: one sync line plus 16 records, the count ctcap2 expects.
            j = j + 1 : If j > k Then eoj = 1

            ' read 16 records and stuff into st2()

            ' read one note as string
            Try
                temp1 = ""
                ' Timer1 is restarted before each read to drive the TextBox5 flash handled by
                ' Timer1_Tick and Timer2_Tick.
                Timer1.Enabled = True
                st2(j) = SerialPort1.ReadLine
                temp1 = st2(j)
            Catch ex As TimeoutException

            End Try

            If j = 1 Then
                ListBox1.Items.Add("sync")
                PictureBox1.BackColor = Color.Yellow
            Else
                ListBox1.Items.Add(st2(j))
            End If

            If sw3 = 0 Then
                If Len(temp1) > 18 Then
                    sw1 = 1 : sw3 = 1 : Label3.Text = "mMII"
                Else
                    sw1 = 0 : sw3 = 1 : Label3.Text = "mMI"
                End If
            End If

        Loop

        SerialPort1.Close()
        SerialPort1.Dispose()

        PictureBox1.BackColor = Color.Green

        Out1()

        sw4 = 1
        ctcap()

    End Sub

    ''' <summary>
    ''' Sends TextBox3 as one line to the port chosen by TextBox2, using the same port listing as
    ''' readcomport; nothing is sent when TextBox3 is empty.
    ''' </summary>
    Private Sub writecomport()

        If TextBox3.Text = "" Then Exit Sub

        PictureBox1.BackColor = Color.LightSkyBlue

        Dim port(100) As String
        eoj = 0 : i = 0 : j = 0 : k = 16 : st1 = ""

        If CheckBox1.Checked = True Then
            ListBox2.Items.Add("Available Ports:")
        End If

        Dim portName As String

        For Each portName In System.IO.Ports.SerialPort.GetPortNames()
            temp1 = "   {0}" & portName
            If CheckBox1.Checked = True Then
                ListBox2.Items.Add(temp1)
            End If
            i = i + 1
            port(i) = portName
        Next

        temp1 = port(1)

        If CheckBox1.Checked = True Then
            ListBox2.Items.Add("Using 1st avail: " & temp1)

        End If

        If port(1) = "" Then
            ListBox2.Items.Add("No port available")
            Exit Sub
        End If

        SerialPort1.PortName = port(Val(TextBox2.Text))

        SerialPort1.Open()
        Timer1.Interval = 1000

        Try
            SerialPort1.WriteLine(TextBox3.Text)
        Catch ex As TimeoutException

        End Try

        If CheckBox1.Checked = True Then
            ListBox2.Items.Add("Switch code sent: " & TextBox3.Text)
        End If
        SerialPort1.Close()
        SerialPort1.Dispose()
        PictureBox1.BackColor = Color.DarkSlateBlue

    End Sub

    ''' <summary>
    ''' Writes st2(1) to st2(17) as CRLF-terminated lines to ctcap.txt in FileNameS, or to
    ''' testctcap.txt when CheckBox1 is ticked; the StreamWriter replaces the file and any error is
    ''' shown in a message box.
    ''' </summary>
    Public Sub Out1()

        If FileNameS = "" Then
            TextBox6.Text = "No folder selected." : Exit Sub
        End If

        Dim eol As String
        Dim filename As String
        filename = "ctcap.txt"
        If CheckBox1.Checked Then
            filename = "testctcap.txt"
        End If
        Dim newStreamWriter As System.IO.StreamWriter
        eol = vbCrLf

        Try
            newStreamWriter = New System.IO.StreamWriter(FileNameS & filename)
            For i = 1 To 17
                newStreamWriter.Write(st2(i) & eol)
            Next
            newStreamWriter.Flush()
            newStreamWriter.Close()
            newStreamWriter.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Creates any missing default setup files, but only when a folder is chosen and TextBox7 reads
    ''' exactly "0".
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If FileNameS = "" Then
            TextBox6.Text = "No folder selected." : Exit Sub
        End If

        If TextBox7.Text <> "0" Then Exit Sub
        InitSetup0()            'inits parm.txt 

        InitSetup1()            'inits micro.dat

        InitSetup2()            'inits ct.dat

        InitSetup3()            'inits micro.txt

        If CheckBox1.Checked = True And TextBox7.Text = "0" Then
            ListBox2.Items.Add(" init ")
        End If

    End Sub

    ''' <summary>
    ''' Each Timer1 tick hands over to Timer2 for one more tick a second later, and both disable
    ''' themselves, so one enable of Timer1 gives two ticks.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        TextBox5.BackColor = Color.Aqua
        TextBox5.BackColor = Color.White
        Timer2.Interval = 1000
        Timer2.Enabled = True
        Timer1.Enabled = False
    End Sub

    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        TextBox5.BackColor = Color.Aqua
        TextBox5.BackColor = Color.White
        Timer2.Enabled = False
    End Sub

End Class
