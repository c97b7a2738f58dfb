''' <summary>
''' The jobs that talk to the gauge, against its stand-in.
''' </summary>
Public Class GaugeTests

    ''' <summary>
    ''' Opens the form with default settings, clicks Connect, then pumps messages for 300 ms so the
    ''' gauge's replies are handled before the test reads the form. Callers build the gauge first;
    ''' its constructor returns only after the gauge process has written its first line, so the
    ''' gauge is already running when Connect looks for it.
    ''' </summary>
    Friend Shared Function Connected(gauge As GaugeStandIn) As Form1
        Dim form As Form1 = Gui.OpenForm()
        form.ConnectToolStripMenuItem.PerformClick()
        Gui.Wait(300)
        Return form
    End Function

    <Fact>
    Public Sub ConnectFindsTheGaugeAndDisconnects()
        ' The identity reply "DFS-200 200N 87654321 2.10" is expected to show the model and the
        ' capacity number run together (DFS-200200), the serial with an SN prefix, and the
        ' capacity with its unit as 200 N in the chart legend.
        Using gauge As New GaugeStandIn("--id", """DFS-200 200N 87654321 2.10"""), form As Form1 = Connected(gauge)
            Assert.Equal("DFS-200200", form.Label4.Text)
            Assert.Equal("SN87654321", form.Label5.Text)
            Assert.Equal("Connection : DFS-200200", form.Chart1.Series(5).Name)
            Assert.Equal("Capacity : 200 N", form.Chart1.Series(6).Name)
            Assert.Equal("S/N : 87654321", form.Chart1.Series(7).Name)
            Assert.True(form.MenuStrip2.Enabled And form.ToolStripButton6.Enabled And form.ToolStripButton7.Enabled)
            Assert.Equal("Disconnect", form.ConnectToolStripMenuItem.Text)

            ' The connect item toggles, so a second click takes the disconnect path; the closed
            ' port, the disabled device menu and the restored >>Connect<< text show that it did.
            form.ConnectToolStripMenuItem.PerformClick()
            Assert.Equal("Disconnect", form.Label4.Text)
            Assert.Equal(">>Connect<<", form.ConnectToolStripMenuItem.Text)
            Assert.False(form.MenuStrip2.Enabled)
            Assert.False(form.SerialPort1.IsOpen)
        End Using
    End Sub

    <Fact>
    Public Sub ConnectWithoutGaugeEndsInNotFound()
        ' No gauge process runs, so no COM7 port file is in the working folder, and the search is
        ' expected to end in Not Found with the device menu left disabled.
        Using form As Form1 = Gui.OpenForm()
            form.ConnectToolStripMenuItem.PerformClick()
            Assert.Equal("Not Found", form.Label4.Text)
            Assert.Equal("Connection : Not Found", form.Chart1.Series(5).Name)
            Assert.False(form.MenuStrip2.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub TensionRunStopsByItselfWithTheGaugesPeak()
        Using gauge As New GaugeStandIn("--tests", "150"), form As Form1 = Connected(gauge)
            Dim started As Date = Date.Now
            ' The START click returns only when the run is over, so the STOP click is scheduled on
            ' a timer beforehand. The timer fires from the message loop at 10 s as a fallback; if
            ' auto stop never ended the run, the 2 to 8 s range below would reject it.
            Gui.After(10000, Sub() form.NewToolStripMenuItem1.PerformClick())
            form.NewToolStripMenuItem1.PerformClick()
            Assert.InRange((Date.Now - started).TotalSeconds, 2, 8)
            Assert.Equal("Peak Tension : 150 N   ", form.Chart1.Series(1).Name)
            Assert.StartsWith("All Time : ", form.Chart1.Series(2).Name)
            ' The logger legend reads like "Data Logger : 57 set". Splitting on spaces gives Data,
            ' Logger, :, 57, set, so element 3 is the count, and it must equal the number of
            ' plotted points.
            Dim logged As Integer = CInt(form.Chart1.Series(4).Name.Split(" "c)(3))
            Assert.InRange(logged, 20, 100)
            Assert.Equal(logged, form.Chart1.Series(0).Points.Count)
            Assert.Equal(150.0, form.Chart1.Series(0).Points.Max(Function(p) p.YValues(0)))
            Assert.Equal("START Plot Graph", form.NewToolStripMenuItem1.Text)
            Assert.True(form.ToolStripMenuItem2.Enabled And form.ClearGraphToolStripMenuItem.Enabled)
        End Using
    End Sub

    ''' <summary>
    ''' Auto stop waits until the peak passes 1 % of the capacity in the gauge's unit: 3 lbf is over
    ''' 1 % of 500 N (1.12 lbf), while 3 N is under it (5 N), so that run goes on until STOP.
    ''' </summary>
    <Theory>
    <InlineData("lbf", True)>
    <InlineData("N", False)>
    Public Sub AutoStopThresholdFollowsTheUnit(unit As String, stopsByItself As Boolean)
        ' With a test force of 3 the outcome depends only on the unit. The timer's STOP at 7 s
        ' ends any run that did not stop by itself, so a run that ends in under 6 s counts as
        ' stopped by itself.
        Using gauge As New GaugeStandIn("--tests", "3", "--unit", unit), form As Form1 = Connected(gauge)
            Dim started As Date = Date.Now
            Gui.After(7000, Sub() form.NewToolStripMenuItem1.PerformClick())
            form.NewToolStripMenuItem1.PerformClick()
            Assert.Equal(stopsByItself, (Date.Now - started).TotalSeconds < 6)
        End Using
    End Sub

    <Fact>
    Public Sub CompressionRunStoppedByHandReportsTheCompressionPeak()
        Using gauge As New GaugeStandIn("--tests", "-80"), form As Form1 = Connected(gauge)
            ' Clicking the direction item switches from tension to compression. AUTO STOP is
            ' turned off so the run lasts until the timer's STOP at 4 s.
            form.TensionToolStripMenuItem.PerformClick()
            form.AUTOSTOPb.PerformClick()
            Assert.Equal("AUTO STOP : OFF", form.AUTOSTOPb.Text)
            Gui.After(4000, Sub() form.NewToolStripMenuItem1.PerformClick())
            form.NewToolStripMenuItem1.PerformClick()
            Assert.Equal("Peak Compression : -80 N   ", form.Chart1.Series(1).Name)
            ' A maximum of 0.0 with only negative readings shows that the plot holds a zero point
            ' from its start, while the minimum is the peak.
            Assert.Equal(-80.0, form.Chart1.Series(0).Points.Min(Function(p) p.YValues(0)))
            Assert.Equal(0.0, form.Chart1.Series(0).Points.Max(Function(p) p.YValues(0)))

            form.ToolStripMenuItem2.PerformClick()
            ' Once added to the table, the compression peak is stored as its magnitude, 80, and
            ' the unit text keeps the trailing spaces that the peak label has.
            Assert.Equal({"1", "Compression", "80", "N   "}, Gui.Cells(form, 0))
        End Using
    End Sub

    <Fact>
    Public Sub AddToTableAddsThePeakAndUpdatesTheStatistics()
        Using gauge As New GaugeStandIn("--tests", "120"), form As Form1 = Connected(gauge)
            ' Auto stop is on by default, so this click returns once the run ends by itself.
            ' Adding the peak then disables the add item.
            form.NewToolStripMenuItem1.PerformClick()
            form.ToolStripMenuItem2.PerformClick()
            Assert.False(form.ToolStripMenuItem2.Enabled)
            Assert.Equal({"1", "Tension", "120", "N   "}, Gui.Cells(form, 0))
            Assert.Equal("Max : 120.0000N   ", form.MaxLabel.Text)
            Assert.Equal("Data(1)", form.TabControl1.TabPages(1).Text)
        End Using
    End Sub

    <Fact>
    Public Sub DownloadFromMemoryAppendsTheStoredReadings()
        Using gauge As New GaugeStandIn("--memory", """T 12.5,C 8.25"""), form As Form1 = Connected(gauge)
            ' A row is put in first so that the downloaded readings append after it: T 12.5 and C
            ' 8.25 become rows 2 and 3, so index 2 is numbered 3. The maximum, 12.5, is taken over
            ' all three rows.
            form.DataGridView1.Rows.Add(1, "Tension", 10, "N")
            ' Answer presses Return in the message box whose title is a single space, which shows
            ' when the download ends. Finish pumps the form's messages until that box has been
            ' dismissed or Answer's 30 s run out.
            Dim message As Task = Gui.Answer(" ", "")
            form.ToolStripButton6.PerformClick()
            Gui.Finish(message)
            Assert.Equal(3, form.DataGridView1.RowCount)
            Assert.Equal({"3", "Compression", "8.25", "N"}, Gui.Cells(form, 2))
            Assert.Equal("Data(3)", form.TabControl1.TabPages(1).Text)
            Assert.Equal("Max : 12.5000N", form.MaxLabel.Text)
            Assert.Equal("Download from memory", form.ToolStripButton6.Text)

            ' After switching to Thai and downloading again, the test expects the direction column
            ' of the first two rows in Thai.
            form.ไทยToolStripMenuItem.PerformClick()
            message = Gui.Answer(" ", "")
            form.ToolStripButton6.PerformClick()
            Gui.Finish(message)
            Assert.Equal({"แรงดึง", "แรงกด"}, {Gui.Cells(form, 0)(1), Gui.Cells(form, 1)(1)})
        End Using
    End Sub

    ''' <summary>Should the download wait on, the gauge speaks again after a while and the download ends late.</summary>
    <Fact>
    Public Sub DownloadEndsWhenTheGaugeIsSilent()
        Using gauge As New GaugeStandIn("--memory", """T 12.5"""), form As Form1 = Connected(gauge)
            ' The gauge process is stopped with SIGSTOP before the download and resumed 8 s later.
            ' The download must give up within 6 s with no rows, so it ends by its own wait limit,
            ' not by the late reply.
            gauge.Pause()
            Task.Delay(8000).ContinueWith(Sub(t) gauge.Pause(False))
            Dim message As Task = Gui.Answer(" ", "")
            Dim started As Date = Date.Now
            form.ToolStripButton6.PerformClick()
            Assert.InRange((Date.Now - started).TotalSeconds, 0, 6)
            Assert.Equal(0, form.DataGridView1.RowCount)
            Assert.Equal("Download from memory", form.ToolStripButton6.Text)
        End Using
    End Sub

    ''' <summary>
    ''' The gauge is silent until the run is stopped, and then answers: the late reply to a reading
    ''' request is passed over, and the peak reply is shown.
    ''' </summary>
    <Fact>
    Public Sub RunStoppedBeforeAnyReadingShowsTheGaugesPeak()
        Using gauge As New GaugeStandIn(), form As Form1 = Connected(gauge)
            ' The gauge is stopped before START, so no readings arrive. STOP is clicked at 1.5 s
            ' and the gauge resumes 300 ms later, so its replies arrive only after the stop. No
            ' set is logged, yet the peak label must show a value other than 0.
            gauge.Pause()
            Gui.After(1500, Sub()
                                form.NewToolStripMenuItem1.PerformClick()
                                Task.Delay(300).ContinueWith(Sub(t) gauge.Pause(False))
                            End Sub)
            form.NewToolStripMenuItem1.PerformClick()
            Assert.Equal("Data Logger : 0 set", form.Chart1.Series(4).Name)
            Assert.StartsWith("Peak Tension : ", form.Chart1.Series(1).Name)
            Assert.NotEqual("Peak Tension : 0 ", form.Chart1.Series(1).Name)
        End Using
    End Sub

    ''' <summary>
    ''' A gauge that falls silent before STOP leaves the peak of the readings, with the sign that
    ''' its direction shows. Should the run wait on, the gauge speaks again after a while.
    ''' </summary>
    <Theory>
    <InlineData("100", "Peak Tension : ")>
    <InlineData("-100", "Peak Compression : ")>
    Public Sub RunEndsWhenTheGaugeFallsSilent(test As String, peak As String)
        Using gauge As New GaugeStandIn("--tests", test), form As Form1 = Connected(gauge)
            ' A negative test force needs the compression direction, which one click on the
            ' direction item gives.
            If test.StartsWith("-") Then form.TensionToolStripMenuItem.PerformClick()
            Dim stopped As Date
            ' At 1 s the gauge is stopped and STOP is clicked at once. The gauge resumes only 6 s
            ' later, so a run that ends within 3 s of STOP did not wait for it.
            Gui.After(1000, Sub()
                                gauge.Pause()
                                Task.Delay(6000).ContinueWith(Sub(t) gauge.Pause(False))
                                stopped = Date.Now
                                form.NewToolStripMenuItem1.PerformClick()
                            End Sub)
            form.NewToolStripMenuItem1.PerformClick()
            Assert.InRange((Date.Now - stopped).TotalSeconds, 0, 3)
            ' The peak label must hold the extreme of the plotted readings, the minimum for
            ' compression and the maximum for tension, as Double's default text, and the table
            ' must hold its magnitude.
            Dim forces As IEnumerable(Of Double) = form.Chart1.Series(0).Points.Select(Function(p) p.YValues(0))
            Dim extreme As Double = If(test.StartsWith("-"), forces.Min(), forces.Max())
            Assert.Equal(peak & extreme & " N   ", form.Chart1.Series(1).Name)
            form.ToolStripMenuItem2.PerformClick()
            Assert.Equal(CStr(Math.Abs(extreme)), Gui.Cells(form, 0)(2))
        End Using
    End Sub

    <Fact>
    Public Sub ReceiveFromPrintButtonAddsTheReading()
        Using gauge As New GaugeStandIn(), form As Form1 = Connected(gauge)
            Dim waiting As String = ""
            ' The button text is captured 1 s into the wait for the Print key. PressPrint then
            ' sends -4.75 as the shown reading, which must land as a compression row of 4.75.
            Gui.After(1000, Sub()
                                waiting = form.ToolStripButton7.Text
                                gauge.PressPrint("-4.75")
                            End Sub)
            form.ToolStripButton7.PerformClick()
            Assert.Equal("Stop Waiting", waiting)
            Assert.Equal({"1", "Compression", "4.75", "N"}, Gui.Cells(form, 0))
            Assert.Equal("Max : 4.7500N", form.MaxLabel.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SecondClickCancelsTheWaitForPrint()
        Using gauge As New GaugeStandIn(), form As Form1 = Connected(gauge)
            ' A second click on the receive button, from the timer at 1 s, must end the wait
            ' without adding a row and must restore the button's text.
            Gui.After(1000, Sub() form.ToolStripButton7.PerformClick())
            form.ToolStripButton7.PerformClick()
            Assert.Equal(0, form.DataGridView1.RowCount)
            Assert.Equal("Receive from device", form.ToolStripButton7.Text)
        End Using
    End Sub
End Class
