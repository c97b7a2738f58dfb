''' <summary>
''' The data table, its files, exports, picture and printing, on rows that a user typed or made.
''' </summary>
Public Class TableTests

    ''' <summary>Opens a .D file, typed by hand, through File > Open.</summary>
    Private Shared Function Opened(data As String) As Form1
        ' Each call writes the text to the same temp name, so the form always opens exactly the
        ' data this test typed.
        Dim path As String = Gui.TempFile("typed.D")
        IO.File.WriteAllText(path, data)
        Dim form As Form1 = Gui.OpenForm()
        ' The answer task is made before the click and handed to Finish after it, so whatever
        ' Answer does for the "Open" dialog runs while the click is still in progress.
        Dim dialog As Task = Gui.Answer("Open", path)
        form.OpenToolStripMenuItem.PerformClick()
        Gui.Finish(dialog)
        Return form
    End Function

    Private Shared Function Statistics(form As Form1) As String
        ' The label texts are joined in a fixed order (max, min, average, SD, COV), so one string
        ' comparison checks all five at once.
        Return String.Join(" | ", form.MaxLabel.Text, form.MinLabel.Text, form.AvgLabel.Text, form.SdLabel.Text, form.CovLabel.Text)
    End Function

    <Fact>
    Public Sub StatisticsFollowTheTableThroughOpenAndDelete()
        Using form As Form1 = Opened("DATA;4;1:Tension:2:N/2:Tension:4:N/3:Compression:6:N/4:Tension:9:N/")
            Assert.Equal("Data(4)", form.TabControl1.TabPages(1).Text)
            ' After this click there are three rows, and the statistics show the 9 N row is the
            ' one removed: 2, 4 and 6 N give mean 4, squared deviations 4+0+4 = 8, 8/3 = 2.6667,
            ' root 1.6330, and 1.6330/4 = 40.8248%, so SD divides by the row count, not count
            ' minus one.
            form.ToolStripButton1.PerformClick()
            Assert.Equal(3, form.DataGridView1.RowCount)
            Assert.Equal("Max : 6.0000N | Min : 2.0000N | Avg : 4.0000N | SD : 1.6330N | COV : 40.8248%", Statistics(form))
            Assert.Equal("Data(3)", form.TabControl1.TabPages(1).Text)
            form.ToolStripButton2.PerformClick()
            Assert.Equal(0, form.DataGridView1.RowCount)
            ' An empty table shows "0 N" with no decimals, a different format from the
            ' four-decimal one used when there are values.
            Assert.Equal("Max : 0 N | Min : 0 N | Avg : 0 N | SD : 0 N | COV : 0 %", Statistics(form))
            form.ToolStripButton1.PerformClick()
            Assert.Equal("Data(0)", form.TabControl1.TabPages(1).Text)

            form.DataGridView1.Rows.Add(1, "Compression", -5, "N")
            form.DataGridView1.Rows.Add(2, "Compression", -3, "N")
            form.DataGridView1.Rows.Add(3, "Compression", -4, "N")
            form.ToolStripButton1.PerformClick()
            ' With all forces negative, Max is -3 and Min is -5, so values are compared with their
            ' sign and not by size.
            Assert.StartsWith("Max : -3.0000N | Min : -5.0000N", Statistics(form))
        End Using
    End Sub

    <Fact>
    Public Sub StatisticsOfANonNumberAreZeros()
        Using form As Form1 = Opened("DATA;2;1:Tension:5:N/2:Tension:abc:N/")
            ' One unparsable force ("abc") zeroes every statistic, even though the other row holds
            ' 5; the result matches the empty table.
            Assert.Equal("Max : 0 N | Min : 0 N | Avg : 0 N | SD : 0 N | COV : 0 %", Statistics(form))
        End Using
    End Sub

    <Fact>
    Public Sub PassFailColoursAndCountsRowsAtTheLimits()
        ' The four forces sit just under, on, on and just over limits 5 and 10, so the check is
        ' seen at both edges.
        Using form As Form1 = Opened("DATA;4;1:Tension:4.9:N/2:Tension:5:N/3:Tension:10:N/4:Tension:10.1:N/")
            form.ToolStripButton9.PerformClick()
            Assert.True(form.ToolStripTextBox5.Enabled And form.ToolStripTextBox7.Enabled And form.ToolStripLabel5.Visible)
            Assert.Equal({50, 50}, {form.ToolStripTextBox5.Width, form.ToolStripTextBox7.Width})
            ' TextBox5 takes the upper limit and TextBox7 the lower one: 10.1 is red and counted
            ' as an upper fail, while 4.9 is orange and counted as a lower fail.
            form.ToolStripTextBox5.Text = "10"
            form.ToolStripTextBox7.Text = "5"
            ' The colours and counts are read only after this pause.
            Gui.Wait(700)
            ' 5 and 10 are both GreenYellow, so each limit counts as a pass.
            Assert.Equal({Color.DarkOrange, Color.GreenYellow, Color.GreenYellow, Color.Red}, form.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.DefaultCellStyle.BackColor))
            Assert.Equal("PASS: 2 | Upper Fail: 1 | Lower Fail: 1", String.Join(" | ", form.ToolStripLabel5.Text, form.ToolStripLabel6.Text, form.ToolStripLabel7.Text))

            ' Text that is not a number is replaced by "0" and the box turns yellow.
            form.ToolStripTextBox5.Text = "ten"
            Assert.Equal("0", form.ToolStripTextBox5.Text)
            Assert.Equal(Color.Yellow, form.ToolStripTextBox5.BackColor)

            ' ToolStripButton10 turns the check off again: every row goes back to white, the limit
            ' box is disabled and the PASS label is hidden.
            form.ToolStripButton10.PerformClick()
            Gui.Wait(700)
            Assert.True(form.DataGridView1.Rows.Cast(Of DataGridViewRow).All(Function(r) r.DefaultCellStyle.BackColor = Color.White))
            Assert.False(form.ToolStripTextBox5.Enabled Or form.ToolStripLabel5.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub SaveWritesTheTableThatOpenReadsBackAndNewClears()
        Dim path As String = Gui.TempFile("saved.D")
        Using form As Form1 = Gui.OpenForm()
            form.DataGridView1.Rows.Add(1, "Tension", 5.2, "N")
            form.DataGridView1.Rows.Add(2, "Compression", 3.1, "N")
            Dim dialog As Task = Gui.Answer("Save", path)
            form.SaveToolStripMenuItem.PerformClick()
            Gui.Finish(dialog)
            ' The file has one header, "DATA;" then the row count, followed by each row as
            ' No:Direction:Force:Unit, with every row ending in "/", the last one included.
            Assert.Equal("DATA;2;1:Tension:5.2:N/2:Compression:3.1:N/", IO.File.ReadAllText(path))

            form.NewToolStripMenuItem.PerformClick()
            Assert.Equal(0, form.DataGridView1.RowCount)
            ' After New the table is empty, but the first chart series still holds one point.
            Assert.Equal(1, form.Chart1.Series(0).Points.Count)
        End Using
        Using form As Form1 = Opened(IO.File.ReadAllText(path))
            ' Row index 1 is the second row, so its order and its text survive the save and
            ' reopen.
            Assert.Equal({"2", "Compression", "3.1", "N"}, Gui.Cells(form, 1))
            Assert.Equal("Max : 5.2000N", form.MaxLabel.Text)
        End Using
    End Sub

    <Fact>
    Public Sub CancelledSaveWritesNothingAndAFailedOneSaysSo()
        Using form As Form1 = Gui.OpenForm()
            form.DataGridView1.Rows.Add(1, "Tension", 5.2, "N")
            ' The DATA.D left in the working directory by another run is deleted first, so only
            ' this save could make the assertion fail.
            IO.File.Delete("DATA.D")
            ' The "Save" answer is an empty name with Escape, which cancels; the check below shows
            ' that no DATA.D is created.
            Dim dialog As Task = Gui.Answer("Save", "", "Escape")
            form.SaveToolStripMenuItem.PerformClick()
            Gui.Finish(dialog)
            Assert.False(IO.File.Exists("DATA.D"))
            Assert.True(Gui.SaveFails(Sub() form.SaveToolStripMenuItem.PerformClick()))
        End Using
    End Sub

    <Fact>
    Public Sub ExportDataTableToTextFileWithPassFail()
        Dim path As String = Gui.TempFile("table.txt")
        Using form As Form1 = Opened("DATA;2;1:Tension:5:N/2:Tension:12:N/")
            form.ToolStripButton9.PerformClick()
            form.ToolStripTextBox5.Text = "10"
            Gui.Wait(700)
            Dim dialog As Task = Gui.Answer("Save", path)
            form.ToolStripButton8.PerformClick()
            Gui.Finish(dialog)
            ' Upper limit 10 alone fails 12 and passes 5. The first line holds the statistics
            ' separated by commas (mean 8.5, both deviations 3.5, 3.5/8.5 = 41.1765%), then comes
            ' a blank line and a tab-separated table with a P/F column, and forces keep their
            ' typed form ("5").
            Assert.Equal({"Max : 12.0000N,Min : 5.0000N,Avg : 8.5000N,SD : 3.5000N,COV : 41.1765%", "",
                          "No" & vbTab & "Direction" & vbTab & "Force" & vbTab & "Unit" & vbTab & "P/F",
                          "1" & vbTab & "Tension" & vbTab & "5" & vbTab & "N" & vbTab & "Pass",
                          "2" & vbTab & "Tension" & vbTab & "12" & vbTab & "N" & vbTab & "Fail"}, IO.File.ReadAllLines(path))
            Assert.True(Gui.SaveFails(Sub() form.ToolStripButton8.PerformClick()))
        End Using
    End Sub

    <Fact>
    Public Sub ExportDataTableToExcel()
        Using form As Form1 = Opened("DATA;2;1:Tension:5:N/2:Compression:12:N/")
            Dim sheet As String() = ExcelSheet(Sub() form.ToolStripButton3.PerformClick())
            ' The table fills columns one to four, and the statistics sit in the eighth column,
            ' one per row, starting beside the first data row.
            Assert.Equal("No" & vbTab & "Direction" & vbTab & "Force" & vbTab & "Unit" & vbTab & vbTab & vbTab & vbTab, sheet(0))
            Assert.Equal("1" & vbTab & "Tension" & vbTab & "5" & vbTab & "N" & vbTab & vbTab & vbTab & vbTab & "Max : 12.0000N", sheet(1))
            Assert.Equal("2" & vbTab & "Compression" & vbTab & "12" & vbTab & "N" & vbTab & vbTab & vbTab & vbTab & "Min : 5.0000N", sheet(2))
            ' Sheet row 5 lies past the two data rows, yet it still carries COV, the fifth
            ' statistic, with its table cells empty.
            Assert.Equal(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "COV : 41.1765%", sheet(5))
        End Using
    End Sub

    <Fact>
    Public Sub ExportDataLoggerToTextFileAfterARun()
        Dim path As String = Gui.TempFile("logger.txt")
        Using gauge As New GaugeStandIn("--tests", "100"), form As Form1 = GaugeTests.Connected(gauge)
            form.NewToolStripMenuItem1.PerformClick()
            Dim dialog As Task = Gui.Answer("Save", path)
            form.ExportDataLoggerToTextFileToolStripMenuItem.PerformClick()
            Gui.Finish(dialog)
            Dim lines As String() = IO.File.ReadAllLines(path)
            ' The unit in the header is padded with spaces to "N   ".
            Assert.Equal("No" & vbTab & "Time(sec)" & vbTab & "Force(N   )", lines(0))
            ' There is one line for each chart point plus the header.
            Assert.Equal(form.Chart1.Series(0).Points.Count + 1, lines.Length)
            Dim peak As String() = lines.First(Function(l) l.EndsWith(vbTab & "100.00")).Split(vbTab)
            ' The time column equals the chart's X value, matched on the first point at 100.
            Assert.Equal(form.Chart1.Series(0).Points.First(Function(p) p.YValues(0) = 100).XValue, CDbl(peak(1)))
            Assert.True(Gui.SaveFails(Sub() form.ExportDataLoggerToTextFileToolStripMenuItem.PerformClick()))
        End Using
    End Sub

    <Fact>
    Public Sub ExportDataLoggerToExcelAfterARun()
        Using gauge As New GaugeStandIn("--tests", "100"), form As Form1 = GaugeTests.Connected(gauge)
            form.NewToolStripMenuItem1.PerformClick()
            Dim count As Integer = form.Chart1.Series(0).Points.Count
            Dim sheet As String() = ExcelSheet(Sub() form.ToolStripMenuItem8.PerformClick())
            Assert.Equal(count + 1, sheet.Length)
            ' The formula covers rows 2 to count+1, which is every data row below the header; with
            ' 50 points it would read =Max(C2:C51).
            Assert.Equal("No." & vbTab & "Time ( Sec )" & vbTab & "Force ( N   )" & vbTab & vbTab & vbTab & "Max Tension" & vbTab & "=Max(C2:C" & count + 1 & ")", sheet(0))
            ' The split is limited to 6 fields, so field 5 keeps "All Time", its tab and
            ' =B{count+1}, the last time cell, together.
            Assert.Equal("All Time" & vbTab & "=B" & count + 1, sheet(7).Split({vbTab}, 6, StringSplitOptions.None)(5))
            Assert.Contains(sheet, Function(line) line.Split(vbTab)(2) = "100.00")
        End Using
    End Sub

    ''' <summary>Runs the export and reads the sheet that the Excel stand-in wrote when it was shown.</summary>
    Friend Shared Function ExcelSheet(export As Action) As String()
        Dim output As New IO.StringWriter
        Dim console As IO.TextWriter = System.Console.Out
        System.Console.SetOut(output)
        Try
            export()
        Finally
            ' It is restored in Finally, so a failing export does not leave later tests writing
            ' into this buffer.
            System.Console.SetOut(console)
        End Try
        ' Trim removes the newline after the printed path before the file is read.
        Return IO.File.ReadAllLines(output.ToString().Trim())
    End Function

    <Fact>
    Public Sub SavePictureWritesThePng()
        Dim path As String = Gui.TempFile("graph.png")
        Using form As Form1 = Gui.OpenForm()
            Dim dialog As Task = Gui.Answer("Save Picture", path)
            form.SavePictureToolStripMenuItem.PerformClick()
            Gui.Finish(dialog)
            Using image As Image = Image.FromFile(path)
                ' The PNG keeps the chart's own size, with no scaling.
                Assert.Equal(form.Chart1.Size, image.Size)
                Assert.Equal(Imaging.ImageFormat.Png, image.RawFormat)
            End Using
        End Using
    End Sub

    ''' <summary>63 rows take two pages: 62 on the first, the last one on the second.</summary>
    <Fact>
    Public Sub PrintPagesTheTableOnTheDefaultPrinter()
        Dim folder As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        IO.Directory.CreateDirectory(folder)
        ' Only PDFs that appear after this count are treated as this test's pages.
        Dim before As Integer = IO.Directory.GetFiles(folder, "*.pdf").Length
        Using form As Form1 = Gui.OpenForm()
            For i As Integer = 1 To 63
                ' Forces run from 101 to 163, so each page can be told apart by the numbers on it:
                ' 162 is the last force on page one.
                form.DataGridView1.Rows.Add(i, "Tension", 100 + i, "N")
            Next
            form.PrintToolStripMenuItem.PerformClick()
        End Using
        Dim until As Date = Date.Now.AddSeconds(60)
        ' The loop waits for two new files, for 60 seconds at most; if they never arrive, the
        ' count assertion fails.
        Do While IO.Directory.GetFiles(folder, "*.pdf").Length < before + 2 And Date.Now < until
            Threading.Thread.Sleep(500)
        Loop
        ' Sorting by write time and skipping the earlier count leaves the new files in page order.
        Dim pages As String() = IO.Directory.GetFiles(folder, "*.pdf").OrderBy(Function(f) IO.File.GetLastWriteTime(f)).Skip(before).Select(AddressOf PdfText).ToArray()
        Assert.Equal(2, pages.Length)
        Assert.Contains("162", pages(0))
        Assert.DoesNotContain("163", pages(0))
        Assert.Contains("163", pages(1))
        ' Every page repeats the column header.
        Assert.All(pages, Sub(page) Assert.Contains("Direction", page))
    End Sub

    Private Shared Function PdfText(path As String) As String
        ' The loop above only sees that a file exists, so there is a pause before reading it.
        Threading.Thread.Sleep(1000)
        ' The "-" argument makes pdftotext write the text to standard output, which is redirected
        ' here and read whole.
        Dim start As New ProcessStartInfo("pdftotext", """" & path & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p As Process = Process.Start(start)
            Return p.StandardOutput.ReadToEnd()
        End Using
    End Function
End Class
