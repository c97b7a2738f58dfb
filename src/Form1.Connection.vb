' Manages the serial link to a force gauge and the form state that depends on it. ConnectGauge
' either scans COM ports for a device that answers a "!" probe with a line starting "DFS", or, if
' already connected, closes the port. It stores the device's model, capacity, serial number and
' firmware, and switches menus and chart legend text between the connected and disconnected states
' in the language chosen by My.Settings.SettingL. Timer1 blinks pending-action menu items and
' colours grid rows against pass/fail limits. Other handlers add peak readings to DataGridView1,
' from _Maxforce or from one line the device sends, and call Statistic after every grid change.
Imports ValsaRa.ZenvodorEn
Imports ValsaRa.ZenvodorCh
Imports ValsaRa.ZenvodorTh
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.IO
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 0 while no gauge is identified, 1 after a successful "DFS" reply. ConnectGauge reads it to
    ''' choose between scanning and disconnecting, so anything else that closes the port must also
    ''' reset it to 0.
    ''' </summary>
    Private _ConnectStatus As Integer
    ''' <summary>
    ''' Filled from the space-separated fields of the identification reply and shown in Label4,
    ''' Label5 and the chart legend.
    ''' </summary>
    Private _Model, _SN, _Firmware As String
    ''' <summary>
    ''' Set to 0.5 percent of the capacity at connect time, e.g. capacity 500 gives 500 * 0.5 / 100
    ''' = 2.5.
    ''' </summary>
    Private _Preload As Double

    ''''''''''''''''''''''''''''''''''''''''''''''''master connection function'''''''''''''''''''''''''''''''''''''''''''''
    Sub ConnectGauge()

        ' Acts as a toggle: the same menu click connects when _ConnectStatus is 0 and disconnects
        ' otherwise.
        If _ConnectStatus = 0 Then
            Dim reply As String
            Dim words() As String

            ' Tries COM1 through COM255 in order with fixed 38400 8N1 settings. The port is closed
            ' first because PortName cannot be changed while it is open, and an earlier iteration
            ' may have left it open after a failed probe.
            For i As Integer = 1 To 255
                With SerialPort1
                    .Close()
                    .PortName = "COM" & i
                    .DataBits = 8
                    .StopBits = IO.Ports.StopBits.One
                    .Parity = IO.Ports.Parity.None
                    .BaudRate = 38400
                End With
                Try
                    SerialPort1.Open()

                    ' Sends up to 201 probes per port. DoEvents keeps the form responsive during
                    ' the scan, and any reply line that does not start with "DFS" is read and
                    ' discarded.
                    For s = 0 To 200
                        Application.DoEvents()
                        SerialPort1.Write("!")
                        Try
                            ' ReadLine blocks until a newline or the port's read timeout. Any
                            ' exception here, including a short reply that makes words(1) to
                            ' words(3) go out of range, is swallowed so the next probe continues.
                            If SerialPort1.BytesToRead > 0 Then
                                reply = SerialPort1.ReadLine
                                If Microsoft.VisualBasic.Left(reply, 3) = "DFS" Then
                                    ' Splits on single spaces into model, capacity with one
                                    ' trailing character, serial and firmware. For a reply "DFS
                                    ' 500N 123 1.0", Left drops the last character of "500N", so
                                    ' _Capacity gets "500".
                                    words = reply.Split(New [Char]() {" "})
                                    _Model = words(0)
                                    _Capacity = Microsoft.VisualBasic.Left(words(1), words(1).Length - 1)
                                    _SN = words(2)
                                    _Firmware = words(3)
                                    _ConnectStatus = 1

                                    ' Derived only after _Capacity is set, since it scales that
                                    ' value.
                                    _Preload = _Capacity * 0.5 / 100

                                    MenuStrip2.Enabled = True
                                    ToolStripButton6.Enabled = True
                                    ToolStripButton7.Enabled = True
                                    Label5.Text = "SN" & _SN
                                    Label4.Text = _Model & _Capacity
                                    ' Series 5, 6 and 7 act as legend-only status lines. SettingL
                                    ' 0, 1 and 2 match the English, Thai and Japanese setups
                                    ' chosen in Form1_Load.
                                    Select Case My.Settings.SettingL
                                        Case 0
                                            Chart1.Series(5).Name = "Connection : " & _Model & _Capacity
                                            Chart1.Series(6).Name = "Capacity : " & _Capacity & " N"
                                            ConnectToolStripMenuItem.Text = "Disconnect"
                                            Chart1.Series(7).Name = "S/N : " & _SN
                                        Case 1
                                            Chart1.Series(5).Name = "สถานะการเชื่อมต่อ : " & _Model & _Capacity
                                            Chart1.Series(6).Name = "ความสามารถรับแรง : " & _Capacity & " N"
                                            ConnectToolStripMenuItem.Text = "หยุดเชื่อมต่อ"
                                            Chart1.Series(7).Name = "เลขประจำเครื่อง : " & _SN
                                        Case 2
                                            Chart1.Series(5).Name = "接続 : " & _Model & _Capacity
                                            Chart1.Series(6).Name = "レンジ（最大荷重） : " & _Capacity & " N"
                                            ConnectToolStripMenuItem.Text = "**切断**"
                                            Chart1.Series(7).Name = "シリアル番号 : " & _SN
                                    End Select
                                    ' Leaves the port open for later reads and skips the "Not
                                    ' Found" reset that follows the scan loop.
                                    Exit Sub
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                Catch ex As Exception
                    ' Open fails for ports that do not exist or are in use. The port is closed and
                    ' the scan moves on to the next number.
                    SerialPort1.Close()
                End Try
            Next
            ' Reached only when no port produced a "DFS" reply. The controls that need a device
            ' are disabled again.
            _ConnectStatus = 0
            Label4.Text = "Not Found"
            Label5.Text = "SNxxxxxxxx"
            MenuStrip2.Enabled = False
            ToolStripButton6.Enabled = False
            ToolStripButton7.Enabled = False

            Select Case My.Settings.SettingL
                Case 0
                    Chart1.Series(5).Name = "Connection : Not Found"
                    Chart1.Series(6).Name = "Capacity : -"
                    ConnectToolStripMenuItem.Text = ">>Connect<<"
                    Chart1.Series(7).Name = "S/N : -"
                Case 1
                    Chart1.Series(5).Name = "สถานะการเชื่อมต่อ : ไม่เจอ"
                    Chart1.Series(6).Name = "ความสามารถรับแรง : -"
                    ConnectToolStripMenuItem.Text = ">>เชื่อมต่อ<<"
                    Chart1.Series(7).Name = "เลขประจำเครื่อง : -"
                Case 2
                    Chart1.Series(5).Name = "接続機器 ： なし"
                    Chart1.Series(6).Name = "レンジ（最大荷重） : -"
                    ConnectToolStripMenuItem.Text = ">>接続<<"
                    Chart1.Series(7).Name = "シリアル番号 : -"
            End Select
        Else
            ' Disconnect branch: closes the port and restores the same disabled UI as a failed
            ' scan, but with "Disconnect" wording.
            SerialPort1.Close()
            _ConnectStatus = 0
            Label4.Text = "Disconnect"
            Label5.Text = "SNxxxxxxxx"
            MenuStrip2.Enabled = False
            ToolStripButton6.Enabled = False
            ToolStripButton7.Enabled = False

            Select Case My.Settings.SettingL
                Case 0
                    Chart1.Series(5).Name = "Connection : Disconnect"
                    Chart1.Series(6).Name = "Capacity : -"
                    ConnectToolStripMenuItem.Text = ">>Connect<<"
                    Chart1.Series(7).Name = "S/N : -"
                Case 1
                    Chart1.Series(5).Name = "สถานะการเชื่อมต่อ : หยุดเชื่อมต่อ"
                    Chart1.Series(6).Name = "ความสามารถรับแรง : -"
                    ConnectToolStripMenuItem.Text = ">>เชื่อมต่อ<<"
                    Chart1.Series(7).Name = "เลขประจำเครื่อง : -"
                Case 2
                    Chart1.Series(5).Name = "接続機器 ： 切断"
                    Chart1.Series(6).Name = "レンジ（最大荷重） : -"
                    ConnectToolStripMenuItem.Text = ">>接続<<"
                    Chart1.Series(7).Name = "シリアル番号 : -"
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Clears the graph-reading flag and stops Timer1 before releasing the port, so no tick or read
    ''' loop keeps using SerialPort1 while the form closes.
    ''' </summary>
    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        _ReadGraphStatus = 0
        Timer1.Stop()
        SerialPort1.Dispose()
        SerialPort1.Close()
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Fixes the thread culture so that CDbl on the pass/fail limit text boxes and numeric
        ' formatting always use a '.' decimal separator, whatever the machine's regional settings.
        System.Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")

        ' NewData runs before _direction is loaded from settings, so its Y-axis limit and peak
        ' label use whatever _direction already holds. TensionSetting and CompressionSetting run
        ' afterwards.
        Call NewData()
        If My.Settings.ScaleGraph = 0 Then
            AutoToolStripMenuItem1.Checked = True
            FixToolStripMenuItem.Checked = False
        Else
            FixToolStripMenuItem.Checked = True
            AutoToolStripMenuItem1.Checked = False
        End If

        If My.Settings.DirectionGraphStatic = 0 Then
            _direction = 0
            Call TensionSetting()
        Else
            _direction = 1
            Call CompressionSetting()
        End If

        Select Case My.Settings.SettingL
            Case 0
                Call EnglishSetting()
            Case 1
                Call ThaiSetting()
            Case 2
                Call JapaneseSetting()
        End Select

        ' Shows a window of 5 X units at a time; NewData sets the same value when the chart is
        ' cleared.
        Chart1.ChartAreas(0).AxisX.ScaleView.Size = 5

        ' Seeds the origin point so the plotted series starts at 0,0.
        Chart1.Series(0).Points.AddXY(0, 0)
        ' Timer1 drives the menu blinking and grid colouring for the rest of the form's life.
        Timer1.Start()
    End Sub

    Private Sub NewToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles NewToolStripMenuItem1.Click
        Call PlotGraph()
    End Sub

    ''' <summary>
    ''' Disabling this item and setting it to Silver stops Timer1_Tick from blinking it, so each
    ''' peak is added only once until other code enables the item again.
    ''' </summary>
    Private Sub ToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem2.Click
        ToolStripMenuItem2.Enabled = False
        ToolStripMenuItem2.BackColor = Color.Silver
        DataGridView1.Rows.Add()

        ' The row number is read after Rows.Add, so it is 1-based: with 3 rows already present,
        ' the new row gets 4.
        DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(0).Value = DataGridView1.RowCount
        If _direction = 0 Then
            Select Case My.Settings.SettingL
                Case 0
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(1).Value = "Tension"
                Case 1
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(1).Value = "แรงดึง"
                Case 2
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(1).Value = "引張（プル）"
            End Select
            DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(2).Value = _Maxforce
        Else
            Select Case My.Settings.SettingL
                Case 0
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(1).Value = "Compression"
                Case 1
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(1).Value = "แรงกด"
                Case 2
                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(1).Value = "圧縮（プッシュ）"
            End Select
            ' Compression peaks are stored negated, so the value column holds the magnitude, e.g.
            ' a _Maxforce of -12.5 is stored as 12.5.
            DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(2).Value = _Maxforce * -1
        End If
        DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(3).Value = _UnitGraph
        Call Statistic()
    End Sub

    ''' <summary>
    ''' Saves the chart as PNG. After a successful save, the menu item is disabled so the timer
    ''' stops blinking it. Any failure is shown in a message box rather than thrown.
    ''' </summary>
    Private Sub SavePictures()
        Dim file As New SaveFileDialog
        Try
            file.FileName = "Graph"
            file.Filter = "Text Files (*.png)|*.png"
            file.Title = "Save Picture"
            Dim result As DialogResult = file.ShowDialog()
            If (result = DialogResult.OK) Then 'Test result.
                Chart1.SaveImage(file.FileName, System.Drawing.Imaging.ImageFormat.Png)
                ToolStripMenuItem1.Enabled = False
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, " ")
        End Try
    End Sub

    Private Sub ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem1.Click
        Call SavePictures()
    End Sub

    Private Sub ConnectToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ConnectToolStripMenuItem.Click
        Call ConnectGauge()
    End Sub

    ''' <summary>
    ''' Each tick flips an enabled item between Silver and Orange, which makes it blink. Disabled
    ''' items are held at Silver.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        If ToolStripMenuItem1.Enabled = True Then
            If ToolStripMenuItem1.BackColor = Color.Silver Then
                ToolStripMenuItem1.BackColor = Color.Orange
            Else
                ToolStripMenuItem1.BackColor = Color.Silver
            End If
        Else
            ToolStripMenuItem1.BackColor = Color.Silver
        End If
        If ToolStripMenuItem2.Enabled = True Then
            If ToolStripMenuItem2.BackColor = Color.Silver Then
                ToolStripMenuItem2.BackColor = Color.Orange
            Else
                ToolStripMenuItem2.BackColor = Color.Silver
            End If
        Else
            ToolStripMenuItem2.BackColor = Color.Silver
        End If

        ' A disabled ToolStripButton9 is taken to mean pass/fail mode is on. Rows are then
        ' coloured and counted against ToolStripTextBox5 as the upper limit and ToolStripTextBox7
        ' as the lower limit.
        If ToolStripButton9.Enabled = False Then
            Dim upper, lower, pass As Integer
            For i = 0 To DataGridView1.RowCount - 1
                ' A value equal to either limit counts as a pass. With limits 10 and 5, the value
                ' 12 is red, 3 is dark orange, and 10 is green.
                If DataGridView1.Rows(i).Cells(2).Value > CDbl(ToolStripTextBox5.Text) Then
                    DataGridView1.Rows(i).DefaultCellStyle.BackColor = Color.Red
                    upper += 1
                ElseIf DataGridView1.Rows(i).Cells(2).Value < CDbl(ToolStripTextBox7.Text) Then
                    DataGridView1.Rows(i).DefaultCellStyle.BackColor = Color.DarkOrange
                    lower += 1
                Else
                    DataGridView1.Rows(i).DefaultCellStyle.BackColor = Color.GreenYellow
                    pass += 1
                End If
            Next
            Select Case My.Settings.SettingL
                Case 0
                    ToolStripLabel5.Text = "PASS: " & pass
                    ToolStripLabel6.Text = "Upper Fail: " & upper
                    ToolStripLabel7.Text = "Lower Fail: " & lower
                Case 1
                    ToolStripLabel5.Text = "ผ่าน: " & pass
                    ToolStripLabel6.Text = "สูงกว่า: " & upper
                    ToolStripLabel7.Text = "ต่ำกว่า: " & lower
                Case 2
                    ToolStripLabel5.Text = "OK: " & pass
                    ToolStripLabel6.Text = "上限NG: " & upper
                    ToolStripLabel7.Text = "下限NG: " & lower
            End Select
        Else
            For i = 0 To DataGridView1.RowCount - 1
                DataGridView1.Rows(i).DefaultCellStyle.BackColor = Color.White
            Next
        End If
        ' Forces a repaint so the new row colours show at once.
        DataGridView1.Invalidate()
    End Sub

    Private Sub DataGridView1_Resize(sender As Object, e As EventArgs) Handles DataGridView1.Resize
        ' Splits the grid width evenly across the four columns. The Double quotient is rounded to
        ' an Integer, so a width of 402 gives 100.5, which becomes 100.
        DataGridView1.Columns(0).Width = DataGridView1.Width / 4
        DataGridView1.Columns(1).Width = DataGridView1.Width / 4
        DataGridView1.Columns(2).Width = DataGridView1.Width / 4
        DataGridView1.Columns(3).Width = DataGridView1.Width / 4
    End Sub

    Private Sub ToolStripButton4_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub ToolStripButton5_Click(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Clears all logged rows, then recomputes the statistics labels for the empty grid.
    ''' </summary>
    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        DataGridView1.Rows.Clear()
        Call Statistic()
    End Sub

    ''' <summary>
    ''' On an empty grid, RemoveAt(-1) throws and the exception is ignored, so the click does
    ''' nothing.
    ''' </summary>
    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        Try
            DataGridView1.Rows.RemoveAt(DataGridView1.RowCount - 1)
            Call Statistic()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Toggles waiting for one reading sent by the device. The first click starts the wait; a
    ''' second click, handled through DoEvents inside the loop, sets _WaitingReceive to 0 and ends
    ''' it.
    ''' </summary>
    Private Sub ToolStripButton7_Click(sender As Object, e As EventArgs) Handles ToolStripButton7.Click
        Dim received As String
        Dim words() As String = New String(10) {}
        If _WaitingReceive = 0 Then
            Select Case My.Settings.SettingL
                Case 0
                    ToolStripButton7.Text = "Stop Waiting"
                Case 1
                Case 2
                    ToolStripButton7.Text = "キャンセル"
            End Select
            Try
                ' Discards any bytes already buffered so only a line sent after the click is
                ' logged. If reading fails, ConnectGauge is called, which disconnects because
                ' _ConnectStatus is 1 while the port is in use.
                Do While SerialPort1.BytesToRead <> 0
                    SerialPort1.ReadByte()
                Loop
            Catch ex As Exception
                Call ConnectGauge()
                Exit Sub
            End Try
            _WaitingReceive = 1
            ' Busy-waits with DoEvents until one line arrives or the wait is cancelled. Read and
            ' parse exceptions are swallowed and the wait continues.
            Do While _WaitingReceive
                Application.DoEvents()
                Try
                    If SerialPort1.BytesToRead > 0 Then
                        received = SerialPort1.ReadLine
                        ' Expects tab-separated fields: value, unit, then a mode text. Only a mode
                        ' starting "Live T" is logged as tension; any other text is logged as
                        ' compression.
                        words = received.Split(New [Char]() {vbTab})
                        DataGridView1.Rows.Add()
                        DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(0).Value = DataGridView1.RowCount
                        If Microsoft.VisualBasic.Left(words(2), 6) = "Live T" Then
                            Select Case My.Settings.SettingL
                                Case 0
                                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(1).Value = "Tension"
                                Case 1
                                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(1).Value = "แรงดึง"
                                Case 2
                                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(1).Value = "引張（プル）"
                            End Select
                        Else
                            Select Case My.Settings.SettingL
                                Case 0
                                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(1).Value = "Compression"
                                Case 1
                                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(1).Value = "แรงกด"
                                Case 2
                                    DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(1).Value = "圧縮（プッシュ）"
                            End Select
                        End If
                        DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(2).Value = words(0)
                        DataGridView1.Rows(DataGridView1.RowCount - 1).Cells(3).Value = words(1)
                        Call Statistic()
                        ' Ends the wait after one line, so each click logs at most one row.
                        _WaitingReceive = 0
                    End If
                Catch ex As Exception
                End Try
            Loop
            Select Case My.Settings.SettingL
                Case 0
                    ToolStripButton7.Text = "Receive from device"
                Case 1
                Case 2
                    ToolStripButton7.Text = "プリントからダウンロード"
            End Select
        Else
            ' Second-click path: clearing the flag ends the loop still running in the first
            ' click's handler.
            _WaitingReceive = 0
            Select Case My.Settings.SettingL
                Case 0
                    ToolStripButton7.Text = "Receive from device"
                Case 1
                Case 2
                    ToolStripButton7.Text = "プリントからダウンロード"
            End Select
        End If
    End Sub

    Private Sub ToolsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ToolsToolStripMenuItem.Click
        ' Switches to the data tab, then shows or hides ToolStrip1 to match the new check state.
        TabControl1.SelectTab(1)
        If ToolsToolStripMenuItem.Checked = True Then
            ToolStrip1.Visible = False
            ToolsToolStripMenuItem.Checked = False
        Else
            ToolStrip1.Visible = True
            ToolsToolStripMenuItem.Checked = True
        End If
    End Sub

    Private Sub PassFailFunctionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PassFailFunctionToolStripMenuItem.Click
        TabControl1.SelectTab(1)
        If PassFailFunctionToolStripMenuItem.Checked = True Then
            PassFailFunctionToolStripMenuItem.Checked = False


        Else
            PassFailFunctionToolStripMenuItem.Checked = True

        End If
    End Sub

    Private Sub RightMenuToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RightMenuToolStripMenuItem.Click

        If RightMenuToolStripMenuItem.Checked = True Then
            RightMenuToolStripMenuItem.Checked = False
        Else
            RightMenuToolStripMenuItem.Checked = True
        End If
    End Sub

    Private Sub SaveToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveToolStripMenuItem.Click
        SaveData()
    End Sub

    Private Sub OpenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenToolStripMenuItem.Click
        OpenData()
    End Sub

    ''' <summary>
    ''' Resets the data grid, statistics labels, chart and legend to an empty state. It uses
    ''' _direction for the axis limit and the peak label, so _direction should be set before calling
    ''' it.
    ''' </summary>
    Sub NewData()
        DataGridView1.Rows.Clear()

        Select Case My.Settings.SettingL
            Case 0
                MaxLabel.Text = "Max : 0 " & Label3.Text
                MinLabel.Text = "Min : 0 " & Label3.Text
                AvgLabel.Text = "Avg : 0 " & Label3.Text
                SdLabel.Text = "SD : 0 " & Label3.Text
                CovLabel.Text = "COV : 0 %"
            Case 1
            Case 2
                MaxLabel.Text = "最大値 : 0 " & Label3.Text
                MinLabel.Text = "最小値 : 0 " & Label3.Text
                AvgLabel.Text = "平均値 : 0 " & Label3.Text
                SdLabel.Text = "標準偏差 : 0 " & Label3.Text
                CovLabel.Text = "変動係数 : 0 %"
        End Select

        ClearGraphToolStripMenuItem.Enabled = False
        Chart1.Series(0).Points.Clear()
        Chart1.ChartAreas(0).AxisX.ScaleView.Size = 5
        ' The string "NaN" converts to Double.NaN, which returns both axis limits to automatic
        ' scaling.
        Chart1.ChartAreas(0).AxisY.Maximum = "NaN"
        Chart1.ChartAreas(0).AxisY.Minimum = "NaN"
        ' A positive ScaleGraph fixes only the side the measurement grows toward: with ScaleGraph
        ' 50, tension fixes the maximum at 50, while compression fixes the minimum at -50.
        If My.Settings.ScaleGraph > 0 Then
            If _direction = 0 Then
                Chart1.ChartAreas(0).AxisY.Maximum = My.Settings.ScaleGraph
            Else
                Chart1.ChartAreas(0).AxisY.Minimum = -My.Settings.ScaleGraph
            End If
        End If

        ' Re-seeds the origin after clearing, as Form1_Load does.
        Chart1.Series(0).Points.AddXY(0, 0)
        ' Disables the save and export items and the add-peak item, so Timer1_Tick stops blinking
        ' them until new data enables them.
        ToolStripMenuItem1.Enabled = False
        ToolStripMenuItem8.Enabled = False
        ExportDataLoggerToTextFileToolStripMenuItem.Enabled = False
        ToolStripMenuItem2.Enabled = False

        ' Resets the legend lines and the data tab and total labels to zero for the current
        ' language and direction.
        Select Case My.Settings.SettingL
            Case 0
                If _direction = 0 Then
                    Chart1.Series(1).Name = "Peak Tension :"
                Else
                    Chart1.Series(1).Name = "Peak Compression :"
                End If
                Chart1.Series(2).Name = "All Time : -"
                Chart1.Series(3).Name = "Real-Time: - "
                Chart1.Series(4).Name = "Data Logger : 0 set"


                TabControl1.TabPages(1).Text = "Data(0)"
                ToolStripLabel1.Text = "Total: 0"
            Case 1
                If _direction = 0 Then
                    Chart1.Series(1).Name = "แรงดึงสูงสุด : -"
                Else
                    Chart1.Series(1).Name = "แรงกดสูงสุด : -"
                End If
                Chart1.Series(2).Name = "ระยะเวลาทั้งหมด : -"
                Chart1.Series(3).Name = "แรงที่วัดได้ : - "
                Chart1.Series(4).Name = "ชุดข้อมูลที่วัดได้: 0 ชุด"

                TabControl1.TabPages(1).Text = "ตารางข้อมูล(0)"
                ToolStripLabel1.Text = "ข้อมูลทั้งหมด : 0"
            Case 2
                If _direction = 0 Then
                    Chart1.Series(1).Name = "引張（プル）ピークホールド : -"
                Else
                    Chart1.Series(1).Name = "圧縮（プッシュ）ピークホールド : -"
                End If
                Chart1.Series(2).Name = "経過時間 : -"
                Chart1.Series(3).Name = "リアルタイム測定値 : - "
                Chart1.Series(4).Name = "記録測定値：0 個"

                TabControl1.TabPages(1).Text = "データ(0)"
                ToolStripLabel1.Text = "合計 : 0"
        End Select
    End Sub
End Class
