Imports Xunit

' Drives Form1 as a user does: one run of the program, the open dialog answered, meter folders to pick from.
Module Driver

    ' A new meters\m123 folder in the temp folder.
    Function NewFolder() As String
        NewFolder = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName(), "meters", "m123")
        IO.Directory.CreateDirectory(NewFolder)
    End Function

    ' Form1 shown as a new run of the program shows it, with Module1 as it is at the start of a run.
    Function Launch() As Form1
        For Each field In GetType(Module1).GetFields()
            Dim values = TryCast(field.GetValue(Nothing), Array)
            If values IsNot Nothing Then
                Array.Clear(values, 0, values.Length)
            Else
                field.SetValue(Nothing, Nothing)
            End If
        Next
        Launch = New Form1
        Launch.Show()
    End Function

    ' Presses Start and picks path in Mono's open dialog.
    Sub Start(form As Form1, path As String)
        Dim pick As New Timer With {.Interval = 100}
        AddHandler pick.Tick,
            Sub()
                Dim dialog = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(open) open IsNot form)
                If dialog Is Nothing Then Return
                pick.Stop()
                Dim controls = dialog.Controls.Cast(Of Control)()
                controls.OfType(Of ComboBox)().First(Function(box) box.DropDownStyle = ComboBoxStyle.DropDown).Text = path
                controls.OfType(Of Button)().First(Function(button) button.Text = "Open").PerformClick()
            End Sub
        pick.Start()
        form.Button1.PerformClick()
        pick.Dispose()
    End Sub

    ' The line a meter sends for circuit n: four fields, or eight for Type 2, already at their padded widths.
    Function Reading(n As Integer, eight As Boolean) As String
        Reading = String.Format("{0:00},{1:000},{2:00000},{3:00000}", n, n * 10, 1000 + n, n)
        If eight Then Reading &= String.Format(",{0:000},{0:00000},{0:00000},{0:00000}", n)
    End Function

    ' The 16 circuits in the mixed order that the meter folder's ctcap.txt gives them.
    ReadOnly Property Circuits As Integer() = {9, 3, 14, 1, 5, 16, 7, 12, 2, 10, 4, 15, 6, 11, 8, 13}

    ' Writes ctcap.txt: a sync line, then the 16 readings in mixed circuit order.
    Sub WriteCtcap(folder As String, eight As Boolean)
        IO.File.WriteAllLines(IO.Path.Combine(folder, "ctcap.txt"), {"sync"}.Concat(Circuits.Select(Function(n) Reading(n, eight))))
    End Sub

    ' A ct.dat line as InitSetup2 lays it out, with circuit n's low and high limits.
    Function CtLine(n As Integer, low As Integer, high As Integer) As String
        Return String.Format("{0,3} -{1,20},0020,1.00,120,{2:000},{3:000}", n, "", low, high)
    End Function

    ' The file in which stubs/meter keeps what the meter received. A test that opens a port runs only inside it.
    Function MeterReceived() As String
        MeterReceived = Environment.GetEnvironmentVariable("METER_RECEIVED")
        If MeterReceived Is Nothing Then Assert.Fail("This test opens a serial port: run it inside stubs/meter.")
    End Function

End Module
