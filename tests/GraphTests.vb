''' <summary>
''' The graph's controls, the languages, the view toggles and the stored settings.
''' </summary>
Public Class GraphTests

    ''' <summary>
    ''' Connects and clicks START once. The START click returns only when the run is over, so the
    ''' form comes back with a finished plot.
    ''' </summary>
    Private Shared Function AfterARun(gauge As GaugeStandIn) As Form1
        Dim form As Form1 = GaugeTests.Connected(gauge)
        form.NewToolStripMenuItem1.PerformClick()
        Return form
    End Function

    <Fact>
    Public Sub ClearGraphRestartsThePlot()
        Using gauge As New GaugeStandIn(), form As Form1 = AfterARun(gauge)
            ' Clearing is expected to leave a single point at zero, reset the peak, time and
            ' logger legends, and disable the save, add, clear and ToolStripMenuItem8 items until
            ' the next run.
            form.ClearGraphToolStripMenuItem.PerformClick()
            Assert.Equal(1, form.Chart1.Series(0).Points.Count)
            Assert.Equal(0.0, form.Chart1.Series(0).Points(0).YValues(0))
            Assert.Equal({"Peak Tension : -", "All Time : -", "Data Logger : 0 set"}, {form.Chart1.Series(1).Name, form.Chart1.Series(2).Name, form.Chart1.Series(4).Name})
            Assert.False(form.ToolStripMenuItem1.Enabled Or form.ToolStripMenuItem2.Enabled Or form.ToolStripMenuItem8.Enabled Or form.ClearGraphToolStripMenuItem.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub GraphScaleFixSavesCancelsAndAutoReturns()
        Using form As Form1 = Gui.OpenForm()
            ' The axis is held by reference, so each assert reads its current Maximum.
            Dim axis As Axis = form.Chart1.ChartAreas(0).AxisY
            form.FixToolStripMenuItem.PerformClick()
            Assert.True(form.GroupBox1.Visible)
            Assert.False(form.GroupBox3.Enabled)
            ' Button1 applies the scale. With the box as opened, and then with text that is not a
            ' number, the box stays open, and the bad text turns the field yellow. Only 50 is
            ' accepted: the box closes, the axis maximum is fixed and ScaleGraph stores the value.
            form.Button1.PerformClick()
            Assert.True(form.GroupBox1.Visible)
            form.TextBox2.Text = "fifty"
            form.Button1.PerformClick()
            Assert.True(form.GroupBox1.Visible)
            Assert.Equal(Color.Yellow, form.TextBox2.BackColor)
            form.TextBox2.Text = "50"
            form.Button1.PerformClick()
            Assert.False(form.GroupBox1.Visible)
            Assert.True(form.GroupBox3.Enabled And form.FixToolStripMenuItem.Checked)
            Assert.Equal(50.0, axis.Maximum)
            Assert.Equal(50.0, ValsaRa.My.MySettings.Default.ScaleGraph)

            ' Button2 cancels. The box closes, and the typed 80 is neither applied nor stored, so
            ' the maximum stays at 50.
            form.FixToolStripMenuItem.PerformClick()
            form.TextBox2.Text = "80"
            form.Button2.PerformClick()
            Assert.False(form.GroupBox1.Visible)
            Assert.Equal(50.0, axis.Maximum)

            ' Auto returns the axis to automatic scaling, where Maximum reads NaN, and stores 0 in
            ' ScaleGraph.
            form.AutoToolStripMenuItem1.PerformClick()
            Assert.True(Double.IsNaN(axis.Maximum) And form.AutoToolStripMenuItem1.Checked)
            Assert.Equal(0.0, ValsaRa.My.MySettings.Default.ScaleGraph)
        End Using
    End Sub

    <Fact>
    Public Sub DirectionItemSwitchesAndIsStored()
        Using gauge As New GaugeStandIn(), form As Form1 = GaugeTests.Connected(gauge)
            ' A point is added so the series is not empty when the direction switches; one point
            ' is expected to remain after the switch.
            form.Chart1.Series(0).Points.AddXY(1, 5)
            Dim icon As Image = form.TensionToolStripMenuItem.Image
            ' Each click flips the direction, swaps the item's image and stores the direction in
            ' DirectionGraphStatic: 1 for compression, 0 for tension.
            form.TensionToolStripMenuItem.PerformClick()
            Assert.Equal("Direction : Compression", form.TensionToolStripMenuItem.Text)
            Assert.NotSame(icon, form.TensionToolStripMenuItem.Image)
            Assert.Equal(1, form.Chart1.Series(0).Points.Count)
            Assert.Equal("Peak Compression : ", form.Chart1.Series(1).Name)
            Assert.Equal(1, ValsaRa.My.MySettings.Default.DirectionGraphStatic)
            form.TensionToolStripMenuItem.PerformClick()
            Assert.Equal("Direction : Tension", form.TensionToolStripMenuItem.Text)
            Assert.Equal(0, ValsaRa.My.MySettings.Default.DirectionGraphStatic)
        End Using
    End Sub

    ''' <summary>Finds where a point of the plot is drawn, as the mouse finds it.</summary>
    Private Shared Function Where(chart As Chart, index As Integer) As Point
        ' Samples the chart's client area every 2 pixels and hit-tests each spot. It returns the
        ' first sample on the wanted point, in screen coordinates for the mouse. A marker narrower
        ' than the 2-pixel grid can fall between samples; then nothing is found and it throws.
        For x As Integer = 0 To chart.Width Step 2
            For y As Integer = 0 To chart.Height Step 2
                Dim hit As HitTestResult = chart.HitTest(x, y)
                If hit.ChartElementType = ChartElementType.DataPoint AndAlso hit.PointIndex = index Then Return chart.PointToScreen(New Point(x, y))
            Next
        Next
        Throw New InvalidOperationException("point not drawn")
    End Function

    ''' <summary>
    ''' Moves the real pointer with xdotool and clicks button 1, then pumps messages for 500 ms so
    ''' the form's mouse handlers run before the caller checks.
    ''' </summary>
    Private Shared Sub Click(at As Point)
        Gui.Xdotool("mousemove", CStr(at.X), CStr(at.Y), "click", "1")
        Gui.Wait(500)
    End Sub

    <Fact>
    Public Sub ClickingAPointShowsAndHidesItsLabel()
        Using gauge As New GaugeStandIn("--tests", "100"), form As Form1 = AfterARun(gauge)
            Dim points As DataPointCollection = form.Chart1.Series(0).Points
            ' Index of the first plotted point at the 100 N test force. The clicks below target it
            ' and the point five after it, so at least five points must follow it.
            Dim peak As Integer = points.IndexOf(points.First(Function(p) p.YValues(0) = 100))
            Dim at As Point = Where(form.Chart1, peak)
            ' A first click is expected to label the point with its time and value, grow its
            ' marker to 15 and show a hand cursor. A second click on it undoes both.
            Click(at)
            Assert.Equal("#VALX sec, #VAL N   ", points(peak).Label)
            Assert.Equal(15, points(peak).MarkerSize)
            Assert.Equal(Cursors.Hand, form.Cursor)
            Click(at)
            Assert.Equal("", points(peak).Label)
            Assert.Equal(0, points(peak).MarkerSize)

            Dim other As Point = Where(form.Chart1, peak + 5)
            Click(other)
            Assert.Equal(15, points(peak + 5).MarkerSize)
            ' A click near the top middle of the chart, off any point, is expected to clear the
            ' selected point and restore the default cursor.
            Click(form.Chart1.PointToScreen(New Point(form.Chart1.Width \ 2, 30)))
            Assert.Equal(0, points(peak + 5).MarkerSize)
            Assert.Equal(Cursors.Default, form.Cursor)
        End Using
    End Sub

    <Fact>
    Public Sub LanguagesChangeTheTextsAndAreStored()
        Using form As Form1 = Gui.OpenForm()
            ' Each language item stores its code in SettingL (Japanese 2, Thai 1, English 0),
            ' checks its own item and unchecks the others.
            form.JapanToolStripMenuItem.PerformClick()
            Assert.Equal({"ファイル", "グラフ", "データ(0)", "グラフ開始", "記録表をエクセル保存", "測定値"},
                         {form.FileToolStripMenuItem.Text, form.TabControl1.TabPages(0).Text, form.TabControl1.TabPages(1).Text, form.NewToolStripMenuItem1.Text, form.ToolStripButton3.Text, form.DataGridView1.Columns(2).HeaderText})
            Assert.True(form.JapanToolStripMenuItem.Checked And Not form.EnglishUnitedStatesToolStripMenuItem.Checked)
            Assert.Equal("最大値 : 0 N", form.MaxLabel.Text)
            Assert.Equal(2, ValsaRa.My.MySettings.Default.SettingL)

            form.ไทยToolStripMenuItem.PerformClick()
            Assert.Equal({"แฟ้ม", "กราฟ", "เริ่มทดสอบ", "ชุดข้อมูลที่วัดได้: 0 ชุด"}, {form.FileToolStripMenuItem.Text, form.TabControl1.TabPages(0).Text, form.NewToolStripMenuItem1.Text, form.Chart1.Series(4).Name})
            Assert.True(form.ไทยToolStripMenuItem.Checked And Not form.JapanToolStripMenuItem.Checked)
            Assert.Equal(1, ValsaRa.My.MySettings.Default.SettingL)

            form.EnglishUnitedStatesToolStripMenuItem.PerformClick()
            Assert.Equal({"File", "Graph", "Delete Last"}, {form.FileToolStripMenuItem.Text, form.TabControl1.TabPages(0).Text, form.ToolStripButton1.Text})
            Assert.Equal(0, ValsaRa.My.MySettings.Default.SettingL)
        End Using
    End Sub

    <Fact>
    Public Sub StartedInThaiTheEditMenuAndScaleBoxHaveTexts()
        ' OpenForm(1) stores the Thai code before the form is built, so the form starts in Thai.
        ' The test then checks that the texts set at start-up are not empty.
        Using form As Form1 = Gui.OpenForm(1)
            Assert.Equal("แฟ้ม", form.FileToolStripMenuItem.Text)
            Assert.DoesNotContain({form.EditToolStripMenuItem.Text, form.ScaleToolStripMenuItem.Text, form.AutoToolStripMenuItem1.Text, form.FixToolStripMenuItem.Text, form.GroupBox1.Text, form.Button1.Text, form.Button2.Text}, Function(text) String.IsNullOrEmpty(text))
        End Using
    End Sub

    <Fact>
    Public Sub TogglesShowTheToolBarAndCheck()
        Using form As Form1 = Gui.OpenForm()
            ' Hiding the toolbar is expected to switch to the data tab as well. A second click
            ' shows the toolbar again and checks the item.
            form.ToolsToolStripMenuItem.PerformClick()
            Assert.Same(form.TabControl1.TabPages(1), form.TabControl1.SelectedTab)
            Assert.False(form.ToolStrip1.Visible Or form.ToolsToolStripMenuItem.Checked)
            form.ToolsToolStripMenuItem.PerformClick()
            Assert.True(form.ToolStrip1.Visible And form.ToolsToolStripMenuItem.Checked)
            form.PassFailFunctionToolStripMenuItem.PerformClick()
            form.RightMenuToolStripMenuItem.PerformClick()
            Assert.True(form.PassFailFunctionToolStripMenuItem.Checked And form.RightMenuToolStripMenuItem.Checked)
            form.RightMenuToolStripMenuItem.PerformClick()
            Assert.False(form.RightMenuToolStripMenuItem.Checked)
        End Using
    End Sub

    <Fact>
    Public Sub SavePictureAndAddToTableBlinkWhileEnabled()
        Using gauge As New GaugeStandIn(), form As Form1 = AfterARun(gauge)
            ' BackColor is sampled six times, 300 ms apart, about 1.8 s in all, and the set of
            ' colours seen must be exactly Orange and Silver, sorted by name. After the add, its
            ' item must have stopped blinking and stay Silver.
            Dim seen As New HashSet(Of Color)
            For i As Integer = 1 To 6
                seen.Add(form.ToolStripMenuItem1.BackColor)
                Gui.Wait(300)
            Next
            Assert.Equal({Color.Orange, Color.Silver}, seen.OrderBy(Function(c) c.Name))
            form.ToolStripMenuItem2.PerformClick()
            Gui.Wait(1100)
            Assert.Equal(Color.Silver, form.ToolStripMenuItem2.BackColor)
        End Using
    End Sub

    <Fact>
    Public Sub ExitClosesTheProgramAndFreesThePort()
        ' The form is not in a Using block because Exit is expected to dispose it and close the
        ' serial port; only the gauge is disposed at the end.
        Using gauge As New GaugeStandIn()
            Dim form As Form1 = GaugeTests.Connected(gauge)
            Assert.True(form.SerialPort1.IsOpen)
            form.ExitToolStripMenuItem.PerformClick()
            Assert.True(form.IsDisposed)
            Assert.False(form.SerialPort1.IsOpen)
        End Using
    End Sub

    ''' <summary>
    ''' The program runs as it starts, the user picks Japanese, compression and a fixed scale and
    ''' exits; the settings that it saved are in force at the next start.
    ''' </summary>
    <Fact>
    Public Sub SettingsAreSavedOnExitAndInForceAtTheNextStart()
        ' The stored settings start from English, automatic scale and tension.
        Dim settings As ValsaRa.My.MySettings = ValsaRa.My.MySettings.Default
        settings.SettingL = 0
        settings.ScaleGraph = 0
        settings.DirectionGraphStatic = 0
        ' The gauge is made outside a Using block so it can be disposed right after the program's
        ' own run returns and before the second form is built.
        Dim gauge As New GaugeStandIn()
        ' The timer fires about 1 s in, from the message loop that Application.Run starts. The
        ' last open Form1 is the one the program opened, and clicking Exit on it makes Run return.
        Gui.After(1000, Sub()
                            Dim running As Form1 = Application.OpenForms.OfType(Of Form1)().Last()
                            running.ConnectToolStripMenuItem.PerformClick()
                            Gui.Wait(300)
                            running.JapanToolStripMenuItem.PerformClick()
                            running.TensionToolStripMenuItem.PerformClick()
                            running.FixToolStripMenuItem.PerformClick()
                            running.TextBox2.Text = "40"
                            running.Button1.PerformClick()
                            running.ExitToolStripMenuItem.PerformClick()
                        End Sub)
        ValsaRa.My.MyProject.Application.Run(New String() {})
        gauge.Dispose()
        ' SettingL is set to 0 in memory before Reload, so Japanese can only come back from what
        ' was saved on exit; a Reload that did not read the stored values would leave English.
        settings.SettingL = 0
        settings.Reload()
        Try
            ' The new Form1 is built without OpenForm so the stored settings are not overwritten.
            ' It is expected to open in Japanese with compression and the fixed scale; in
            ' compression the fixed 40 shows as an axis minimum of -40.
            Using form As New Form1
                form.Show()
                Assert.Equal("ファイル", form.FileToolStripMenuItem.Text)
                Assert.Equal("圧縮（プッシュ）", form.TensionToolStripMenuItem.Text)
                Assert.True(form.FixToolStripMenuItem.Checked)
                Assert.Equal(-40.0, form.Chart1.ChartAreas(0).AxisY.Minimum)
            End Using
        Finally
            ' Reset returns the stored settings to their defaults whether or not the asserts pass.
            settings.Reset()
        End Try
    End Sub
End Class
