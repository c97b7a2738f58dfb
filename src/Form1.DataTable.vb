' Moves the measurement table in DataGridView1 between the screen and other stores. OpenData reads
' a delimited text file and SaveData writes one. ExportExcel builds an Excel sheet over late-bound
' COM. ReceiveMemory reads the gauge's memory line by line over SerialPort1. Once rows are loaded,
' OpenData and ReceiveMemory call Statistic so the summary labels match the grid, and ExportExcel
' copies those labels beside the data. ReceiveMemory and its button share the _Wait flag: a second
' click while a download runs sets it to zero, which stops the running loop.
Imports System.IO.Ports
Imports System.Drawing.Printing
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The download-from-memory button; its click handler calls ReceiveMemory, which also uses this
    ''' button to show progress.
    ''' </summary>
    Friend WithEvents ToolStripButton6 As System.Windows.Forms.ToolStripButton

    ''' <summary>
    ''' Set to 0 at the start of each download in ReceiveMemory.
    ''' </summary>
    Private _WaitingReceive As Integer
    ''' <summary>
    ''' Zero when no download is running and 1 while ReceiveMemory's read loop is active; a click
    ''' that finds it at 1 sets it back to 0, which cancels the download.
    ''' </summary>
    Private _Wait As Integer
    ''' <summary>
    ''' Loads a file written by SaveData in the form "DATA;count;No:Direction:Force:Unit/..." and
    ''' refills the grid with exactly count rows. Any malformed content throws inside the Try and is
    ''' shown in a message box.
    ''' </summary>
    Public Sub OpenData()
        Dim sValue As String
        Dim sections(), fields(), records() As String
        Dim I As Integer
        Dim FileDialog As New OpenFileDialog
        FileDialog.FileName = "*.D"
        FileDialog.Title = "Open"
        If FileDialog.ShowDialog() <> DialogResult.OK Then
            Exit Sub
        End If
        Try
            Dim myreader As New System.IO.StreamReader(FileDialog.FileName) ' Open File
            sValue = myreader.ReadToEnd
            myreader.Close()

            ' sections(0) is the "DATA" tag, sections(1) the row count and sections(2) all records
            ' joined by "/".
            sections = sValue.Split(";")

            If sections(0) = "DATA" Then
                Dim n As Integer
                ' The string count is converted implicitly, so a non-numeric count throws and
                ' reaches the Catch.
                n = sections(1)
                TabControl1.TabPages(1).Text = "Data(" & n & ")"
                ToolStripLabel1.Text = "Total : " & n
                DataGridView1.Rows.Clear()
                DataGridView1.Rows.Add(n)
                ' SaveData ends every record with "/", so the split leaves one empty element at
                ' the end; the loop reads only the first n elements and never touches it.
                records = sections(2).Split("/")
                For I = 0 To n - 1
                    fields = records(I).Split(":")
                    DataGridView1.Rows(I).Cells(0).Value = fields(0)
                    DataGridView1.Rows(I).Cells(1).Value = fields(1)
                    DataGridView1.Rows(I).Cells(2).Value = fields(2)
                    DataGridView1.Rows(I).Cells(3).Value = fields(3)
                Next I
                ' Statistic is only called when the header matched, but the data tab is selected
                ' either way.
                Statistic()
            End If
            TabControl1.SelectTab(1)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, " ")
        End Try
    End Sub
    ''' <summary>
    ''' Writes every grid row to a file in the format OpenData reads. For example, two rows give
    ''' "DATA;2;1:Tension:5.0:N/2:Compression:3.2:N/". Nothing happens when the grid is empty.
    ''' </summary>
    Public Sub SaveData()
        If DataGridView1.RowCount > 0 Then
            Dim SaveFileDialog As New SaveFileDialog
            ' The count written here is the value OpenData later uses to size the grid.
            Dim allData As String = "DATA;" & DataGridView1.RowCount & ";"
            For i As Integer = 0 To DataGridView1.RowCount - 1
                allData = allData & DataGridView1.Rows(i).Cells(0).Value & ":" & DataGridView1.Rows(i).Cells(1).Value & ":" & DataGridView1.Rows(i).Cells(2).Value & ":" & DataGridView1.Rows(i).Cells(3).Value & "/"
            Next
            SaveFileDialog.FileName = "DATA.D"
            SaveFileDialog.Title = "Save"
            If SaveFileDialog.ShowDialog() <> DialogResult.OK Then
                Exit Sub
            End If

            Try
                ' Write all textvalues to a text file
                Dim myWriter As New System.IO.StreamWriter(SaveFileDialog.FileName)
                myWriter.Write(allData) ' Write all values
                myWriter.Close()

            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical, " ")
            End Try
        End If
    End Sub

    Private Sub NewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewToolStripMenuItem.Click
        NewData()
    End Sub

    ''' <summary>
    ''' A close error, such as the port not being open, is swallowed so the form still closes.
    ''' </summary>
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Try
            SerialPort1.Close()
        Catch ex As Exception

        End Try
        Me.Close()
    End Sub

    ''' <summary>
    ''' Creates an Excel workbook through COM and fills its first sheet. Row 1 holds headers in the
    ''' chosen language, grid rows start at row 2, and the five statistic labels go into column 8,
    ''' rows 2 to 6. Any failure, including Excel being absent, shows the same regional-settings
    ''' hint.
    ''' </summary>
    Public Sub ExportExcel()
        Try
            If DataGridView1.RowCount > 0 Then
                ' Start Excel and get Application object.
                Dim oXL As Object = CreateObject(
                                "Excel.Application")

                ' Get a new workbook.
                Dim oWB As Object = oXL.WorkBooks.Add
                Dim oSheet As Object = oWB.WorkSheets(1)


                ' SettingL selects the language: 0 English, 1 Thai, 2 Japanese.
                Select Case My.Settings.SettingL
                    Case 0
                        oSheet.cells(1, 1) = "No"
                        oSheet.cells(1, 2) = "Direction"
                        oSheet.cells(1, 3) = "Force"
                        oSheet.cells(1, 4) = "Unit"
                        If ToolStripButton10.Enabled = True Then  ' ถ้ากำลังตั้งรับข้อมูลจากซิม ให้ขึ้นคอลัมน์ Pass/Fail
                            oSheet.cells(1, 5) = "Pass/Fail"

                        End If
                    Case 1
                        oSheet.cells(1, 1) = "ลำดับ"
                        oSheet.cells(1, 2) = "ทิศทาง"
                        oSheet.cells(1, 3) = "แรง"
                        oSheet.cells(1, 4) = "หน่วย"
                        If ToolStripButton10.Enabled = True Then
                            oSheet.cells(1, 5) = "ผ่าน/ไม่ผ่าน"
                        End If
                    Case 2
                        oSheet.cells(1, 1) = "番号"
                        oSheet.cells(1, 2) = "測定方向"
                        oSheet.cells(1, 3) = "測定値"
                        oSheet.cells(1, 4) = "単位"
                        If ToolStripButton10.Enabled = True Then
                            oSheet.cells(1, 5) = "判定"
                        End If
                End Select
                oSheet.cells(2, 8) = MaxLabel.Text
                oSheet.cells(3, 8) = MinLabel.Text
                oSheet.cells(4, 8) = AvgLabel.Text
                oSheet.cells(5, 8) = SdLabel.Text
                oSheet.cells(6, 8) = CovLabel.Text


                Dim rec As Integer
                For rec = 0 To DataGridView1.RowCount - 1
                    ' Grid row rec goes to sheet row rec + 2 because row 1 holds the headers.
                    oSheet.cells(rec + 2, 1) = DataGridView1.Rows(rec).Cells(0).Value
                    oSheet.cells(rec + 2, 2) = DataGridView1.Rows(rec).Cells(1).Value
                    oSheet.cells(rec + 2, 3) = DataGridView1.Rows(rec).Cells(2).Value
                    oSheet.cells(rec + 2, 4) = DataGridView1.Rows(rec).Cells(3).Value
                    Select Case My.Settings.SettingL
                        Case 0
                            ' Pass/Fail is read from the row colour: GreenYellow counts as a pass
                            ' and any other colour as a fail. Column 5 is written only while
                            ' ToolStripButton10 is enabled, matching the header logic above.
                            If ToolStripButton10.Enabled = True And DataGridView1.Rows(rec).DefaultCellStyle.BackColor = Color.GreenYellow Then
                                oSheet.cells(rec + 2, 5) = "Pass"
                            Else

                                If ToolStripButton10.Enabled = True Then
                                    oSheet.cells(rec + 2, 5) = "Fail"
                                End If
                            End If
                        Case 1
                            If ToolStripButton10.Enabled = True And DataGridView1.Rows(rec).DefaultCellStyle.BackColor = Color.GreenYellow Then
                                oSheet.cells(rec + 2, 5) = "ผ่าน"
                            Else

                                If ToolStripButton10.Enabled = True Then
                                    oSheet.cells(rec + 2, 5) = "ไม่ผ่าน"
                                End If
                            End If
                        Case 2
                            If ToolStripButton10.Enabled = True And DataGridView1.Rows(rec).DefaultCellStyle.BackColor = Color.GreenYellow Then
                                oSheet.cells(rec + 2, 5) = "OK"
                            Else

                                If ToolStripButton10.Enabled = True Then
                                    oSheet.cells(rec + 2, 5) = "NG"
                                End If
                            End If

                    End Select
                Next rec
                oXL.Visible = True
                oSheet = Nothing
                oWB = Nothing
                oXL = Nothing
            End If

        Catch ex As Exception
            MsgBox("Suggestion: Control Panel>Regional and Language Option > Select 'English(United state)' in stadards and formats box")
        End Try

    End Sub

    Private Sub ToolStripButton6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton6.Click
        ReceiveMemory()
    End Sub
    ''' <summary>
    ''' Downloads stored readings from the gauge and appends them to the grid. Rows are not cleared,
    ''' so the numbers continue from the existing count. Called while a download runs, it only
    ''' clears _Wait, which ends that download's loop. Every path ends at ResetButton, which
    ''' restores the button.
    ''' </summary>
    Public Sub ReceiveMemory()
        If _Wait = 0 Then
            _ReadGraphStatus = 0
            _WaitingReceive = 0

            Application.DoEvents()
            Try
                ' Drains stale bytes so the first line read belongs to the reply to "d". If the
                ' port throws here, ConnectGauge is called and the download is skipped.
                Do Until SerialPort1.BytesToRead = 0
                    Application.DoEvents()
                    SerialPort1.ReadByte()
                Loop

            Catch ex As Exception
                ConnectGauge()
                GoTo ResetButton
            End Try
            Dim caption As String
            Select Case My.Settings.SettingL
                Case 0
                    caption = "Downloading...."
                Case 1
                    caption = "กำลังดาวโหลด...."
                Case 2
                    caption = "ダウンロード...."
            End Select


            ' Repeats the same assignments 10,001 times while pumping messages, so the red caption
            ' is painted and some time passes before the command is sent.
            For I As Double = 0 To 10000
                Me.ToolStripButton6.Text = caption
                Me.ToolStripButton6.BackColor = Color.Red
                _Wait = 1
                Application.DoEvents()
            Next

            ' The "d" command starts the gauge's memory dump, one reading per line.
            SerialPort1.Write("d")
            Dim nowT As DateTime
            Dim Data As String

            ' lastLineT is when the last line came; more than a second without one ends the
            ' download.
            Dim lastLineT As DateTime = Date.Now
            Dim fields() As String

            Do Until _Wait = 0
                ' DoEvents lets a second click reach the Else branch below and cancel.
                Application.DoEvents()
                nowT = Date.Now

                If SerialPort1.BytesToRead > 0 Then
                    lastLineT = Date.Now
                    Try
                        ' Any exception from ReadLine is reported as a completed download and ends
                        ' the loop.
                        Data = SerialPort1.ReadLine
                    Catch ex As Exception
                        Select Case My.Settings.SettingL
                            Case 0
                                MsgBox("Download Complete", MsgBoxStyle.Information, " ")
                            Case 1
                                MsgBox("ดาวโหลดข้อมูลสมบูรณ์", MsgBoxStyle.Information, " ")
                            Case 2
                                MsgBox("ダウンロード完了", MsgBoxStyle.Information, " ")
                        End Select

                        _Wait = 0
                        Exit Do
                    End Try


                    ' Each line is split on single spaces. For a line whose second token starts
                    ' with "C", whose fourth token is 12.5 and whose fifth is N, the new row gets
                    ' Compression (in the current language), 12.5 and N. Any other second token
                    ' gives Tension.
                    fields = Data.Split(" ")
                    DataGridView1.Rows.Add(1)
                    ' After the Add, RowCount includes the new row, so the number is 1-based. With
                    ' 3 rows already present, the new row is numbered 4.
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(0).Value = DataGridView1.RowCount
                    If Microsoft.VisualBasic.Left(fields(1), 1) = "C" Then
                        Select Case My.Settings.SettingL
                            Case 0
                                DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(1).Value = "Compression"

                            Case 1
                                DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(1).Value = "แรงกด"
                            Case 2
                                DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(1).Value = "圧縮（プッシュ）"
                        End Select
                    Else
                        Select Case My.Settings.SettingL
                            Case 0
                                DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(1).Value = "Tension"
                            Case 1
                                DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(1).Value = "แรงดึง"
                            Case 2
                                DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(1).Value = "引張（プル）"
                        End Select
                    End If
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(2).Value = fields(3)
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(3).Value = fields(4)

                End If

                Select Case My.Settings.SettingL
                    Case 0
                        ToolStripLabel1.Text = "Total : " & DataGridView1.RowCount
                        TabControl1.TabPages(1).Text = "Data(" & DataGridView1.RowCount & ")"
                    Case 1
                        ToolStripLabel1.Text = "ข้อมูลทั้งหมด : " & DataGridView1.RowCount
                        TabControl1.TabPages(1).Text = "ตารางข้อมูล(" & DataGridView1.RowCount & ")"
                    Case 2
                        ToolStripLabel1.Text = "合計 : " & DataGridView1.RowCount
                        TabControl1.TabPages(1).Text = "データ(" & DataGridView1.RowCount & ")"
                End Select

                ' nowT is taken before any read this pass, and lastLineT is refreshed whenever
                ' bytes arrive. The loop therefore ends once more than one second passes with
                ' nothing received.
                If nowT.Subtract(lastLineT).TotalSeconds > 1 Then
                    _Wait = 0
                    Exit Do
                End If
            Loop
            Statistic()
        Else
            _Wait = 0
        End If
' Reached after a finished, cancelled or failed download, so the caption and colour are always
' restored.
ResetButton:
        Select Case My.Settings.SettingL
            Case 0
                Me.ToolStripButton6.Text = "Download from memory"
            Case 1
                Me.ToolStripButton6.Text = "ดึงข้อมูลจากหน่วยความจำ"
            Case 2
                Me.ToolStripButton6.Text = "メモリからダウンロード"
        End Select

        Me.ToolStripButton6.BackColor = Color.Silver
    End Sub

    ''' <summary>
    ''' Resets the chart to an empty state: it clears the data series, leaves only an origin point
    ''' and sets a five-unit X view. It then disables the menu items that need logged data and
    ''' resets the legend names to "-" placeholders.
    ''' </summary>
    Private Sub ClearGraphToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearGraphToolStripMenuItem.Click

        Chart1.Series(0).Points.Clear()

        Chart1.ChartAreas(0).AxisX.ScaleView.Size = 5
        ' Setting a limit to NaN returns that axis end to automatic scaling.
        Chart1.ChartAreas(0).AxisY.Maximum = "NaN"
        Chart1.ChartAreas(0).AxisY.Minimum = "NaN"
        'setY
        If My.Settings.ScaleGraph > 0 Then
            ' With a positive ScaleGraph, direction 0 fixes the top of the Y axis and any other
            ' direction fixes the bottom at the negative value. For example, ScaleGraph 50 gives a
            ' maximum of 50 or a minimum of -50.
            If _direction = 0 Then
                Chart1.ChartAreas(0).AxisY.Maximum = My.Settings.ScaleGraph
            Else
                Chart1.ChartAreas(0).AxisY.Minimum = -My.Settings.ScaleGraph
            End If
        End If
        ' The point (0, 0) gives the cleared series a starting point at the origin.
        Chart1.Series(0).Points.AddXY(0, 0)
        ToolStripMenuItem1.Enabled = False
        ToolStripMenuItem2.Enabled = False
        ToolStripMenuItem8.Enabled = False
        ExportDataLoggerToTextFileToolStripMenuItem.Enabled = False
        ClearGraphToolStripMenuItem.Enabled = False
        Select Case My.Settings.SettingL
            Case 0
                If _direction = 0 Then
                    Chart1.Series(1).Name = "Peak Tension : -"
                Else
                    Chart1.Series(1).Name = "Peak Compression : -"
                End If
                Chart1.Series(2).Name = "All Time : -"
                ' Series names serve as legend text, so the counters are shown by renaming the
                ' series.
                Chart1.Series(4).Name = "Data Logger : " & "0" & " set"
            Case 1
                If _direction = 0 Then
                    Chart1.Series(1).Name = "แรงดึงสูงสุด : -"
                Else
                    Chart1.Series(1).Name = "แรงกดสูงสุด : -"
                End If
                Chart1.Series(2).Name = "ระยะเวลาทั้งหมด : -"
                Chart1.Series(4).Name = "ชุดข้อมูลที่วัดได้: " & "0" & " ชุด"
            Case 2
                If _direction = 0 Then
                    Chart1.Series(1).Name = "引張（プル）ピークホールド : -"
                Else
                    Chart1.Series(1).Name = "圧縮（プッシュ）ピークホールド : -"
                End If
                Chart1.Series(2).Name = "経過時間 : -"
                Chart1.Series(4).Name = "記録測定値： " & "0" & " 個"
        End Select

    End Sub

    Private Sub PrintToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintToolStripMenuItem.Click
        prints()
    End Sub

End Class
