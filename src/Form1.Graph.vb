' Plots live force readings from a serial force gauge on Chart1, logs each one as "time,force"
' text, and labels chart points the user clicks. PlotGraph is a start/stop toggle: started while
' idle, it reads the gauge's unit, then polls readings in a loop that pumps window messages. A
' second PlotGraph call during that loop, or the auto-stop rule, sets _ReadGraphStatus to 0 and
' ends the loop. Afterwards it asks the gauge for its stored peak, writes that into the logged
' sample where the live peak occurred, and redraws Series(0) from _loggedData. The mouse handlers
' work on those Series(0) points and label them in the unit _UnitGraph that the run leaves behind.
Imports System.IO.Ports
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Start/stop entry: PlotGraph gives it a stop caption on red while reading, and a start
    ''' caption on green-yellow once the run ends.
    ''' </summary>
    Friend WithEvents NewToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TensionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClearGraphToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Link to the gauge: all requests ("v", "r", "p", "c") and replies in PlotGraph go over it,
    ''' and an error while draining it at start hands control to ConnectGauge.
    ''' </summary>
    Friend WithEvents SerialPort1 As System.IO.Ports.SerialPort

    ''' <summary>
    ''' 0 while idle, 1 while the reading loop runs. The loop tests it on each pass, so setting it
    ''' to 0, by auto-stop or by a nested PlotGraph call, ends the run after the current pass.
    ''' </summary>
    Private _ReadGraphStatus As Integer
    ''' <summary>
    ''' Index in Series(0) of the point whose label the mouse handler last showed; starts at 0.
    ''' </summary>
    Private _lastpoint As Integer
    ''' <summary>
    ''' One "time,force" text per reading, indices 0 to 99999, filled in order during a run and read
    ''' back to rebuild the plot.
    ''' </summary>
    Private _loggedData(99999) As String 'เพิ่มเอง
    ''' <summary>
    ''' Count of filled entries in _loggedData and also the next free index; reset to 0 at each
    ''' start.
    ''' </summary>
    Private _loggedCount As Double


    ''' <summary>
    ''' When True, a run ends by itself once the force falls back below a tenth of its peak; see the
    ''' check at the end of the reading loop.
    ''' </summary>
    Private _autostopG As Boolean = True
    ''' <summary>
    ''' Capacity in newtons, held as text; VB converts it to a number when PlotGraph scales it into
    ''' the gauge's unit.
    ''' </summary>
    Private _Capacity As String
    ''' <summary>
    ''' _Unit is the unit field of the "v" reply at start; _UnitGraph is the unit of the last
    ''' reading of a run and is used in point labels.
    ''' </summary>
    Private _Unit, _UnitGraph As String
    ''' <summary>
    ''' Peak of the last run, signed: positive for tension, negative for compression.
    ''' </summary>
    Private _Maxforce As Double
    ''' <summary>
    ''' 0 measures tension (positive forces); any other value measures compression (negative
    ''' forces). It picks captions, which sign is plotted and which peak is tracked.
    ''' </summary>
    Private _direction As Integer '--เพิ่มเอง

    ''' <summary>
    ''' When idle, it runs a whole measurement and returns only when the run ends; when a run is
    ''' already going, it only clears _ReadGraphStatus so that the running call's loop exits.
    ''' </summary>
    Public Sub PlotGraph()
        If _ReadGraphStatus = 0 Then
            Dim CapacityInUnit As Double
            Dim LimitForce As Double
            Dim MaxF, MinF As Double
            Dim peakData As String

            Dim ReadingParts(10) As String
            Dim tmp As String
            Dim nowT As Date
            Dim dataForce As Double
            Dim dataTime As Double
            Dim tempTime As Date
            Dim textline As String
            Dim nowX, nowY As Double
            Dim dAxisX As Double
            Dim i, j As Double
            ' When the request that waits for its reply was sent; Date.MinValue while none waits.
            Dim askT As Date


            'clear  รองรับการเชื่อมต่อจากเดิม
            Try
                ' Discards leftover bytes so the "v" reply read next is the first line in the
                ' buffer; any exception here goes to ConnectGauge and no run starts.
                Do Until SerialPort1.BytesToRead = 0
                    SerialPort1.ReadByte()
                Loop
            Catch ex As Exception
                ConnectGauge()
                Exit Sub
            End Try



            '#########################get max capacity of current gauge
            Try
                ' Reads the reply synchronously; ReadLine blocks until a full line arrives or
                ' ReadTimeout passes.
                SerialPort1.WriteLine("v")
                textline = SerialPort1.ReadLine
                ' The last four characters of the "v" reply are the unit field. The branches
                ' convert _Capacity from newtons into that unit, and 1% of it becomes the
                ' auto-stop threshold. If no branch matches, or the read throws, CapacityInUnit and
                ' LimitForce stay 0, so any peak above 0 arms auto-stop.
                _Unit = Microsoft.VisualBasic.Right(textline, 4)
                ' Example: capacity "500" with unit field "N   " fails the "mN" test and takes the
                ' "N" branch, so CapacityInUnit is 500 and LimitForce is 5; with "mN" they would
                ' be 500000 and 5000.
                If Microsoft.VisualBasic.Left(_Unit, 2) = "mN" Then
                    CapacityInUnit = _Capacity * 1000
                    LimitForce = CapacityInUnit * 0.01
                ElseIf Microsoft.VisualBasic.Left(_Unit, 1) = "N" Then
                    CapacityInUnit = _Capacity
                    LimitForce = CapacityInUnit * 0.01
                ElseIf Microsoft.VisualBasic.Left(_Unit, 3) = " gf" Then
                    CapacityInUnit = _Capacity * 101.971621298
                    LimitForce = CapacityInUnit * 0.01
                ElseIf Microsoft.VisualBasic.Left(_Unit, 3) = "gf " Then
                    CapacityInUnit = _Capacity * 101.971621298
                    LimitForce = CapacityInUnit * 0.01
                ElseIf Microsoft.VisualBasic.Left(_Unit, 3) = "kgf" Then
                    CapacityInUnit = _Capacity * 0.101971621
                    LimitForce = CapacityInUnit * 0.01
                ElseIf Microsoft.VisualBasic.Left(_Unit, 3) = "ozf" Then
                    CapacityInUnit = _Capacity * 3.59694309
                    LimitForce = CapacityInUnit * 0.01
                ElseIf Microsoft.VisualBasic.Left(_Unit, 3) = "lbf" Then
                    CapacityInUnit = _Capacity * 0.224808943
                    LimitForce = CapacityInUnit * 0.01
                ElseIf Microsoft.VisualBasic.Left(_Unit, 2) = "kN" Then
                    CapacityInUnit = _Capacity / 1000
                    LimitForce = CapacityInUnit * 0.01
                End If
            Catch ex As Exception

            End Try


            ' Assigning "NaN" converts to Double.NaN, which lets the chart pick the Y range from
            ' the data while reading.
            Chart1.ChartAreas(0).AxisY.Maximum = "NaN"
            Chart1.ChartAreas(0).AxisY.Minimum = "NaN"

            ' The X view starts 40 s wide and widens by 30 s whenever the elapsed time passes it,
            ' so the newest points stay in view.
            dAxisX = 40
            Chart1.ChartAreas(0).AxisX.ScaleView.Size = dAxisX

            '=====หาค่าที่ต้องใช้ โดยใช้ปุ่ม Start
            _ReadGraphStatus = 1

            ' Entries that would change settings or the chart stay disabled during the run and are
            ' re-enabled after the loop.
            TensionToolStripMenuItem.Enabled = False
            AUTOSTOPb.Enabled = False
            ToolStripMenuItem1.Enabled = False
            ToolStripMenuItem2.Enabled = False

            '=== ลบข้อมูลบน chart ใน series1 (Plot) ทั้งหมด  
            Chart1.Series(0).Points.Clear()


            '============เปลี่ยนชื่อใน series
            Select Case My.Settings.SettingL
                ' SettingL picks the caption language: 0 English, 1 Thai, 2 Japanese. In this code
                ' only Series(0) gets points; Series 1 to 4 act as legend captions for peak, time,
                ' live value and sample count.
                Case 0
                    If _direction = 0 Then
                        Chart1.Series(1).Name = "Peak Tension :"
                    Else
                        Chart1.Series(1).Name = "Peak Compression :"
                    End If

                    Chart1.Series(2).Name = "All Time : "
                    Chart1.Series(4).Name = "Data Logger : -"
                    NewToolStripMenuItem1.Text = "STOP"
                Case 1
                    If _direction = 0 Then
                        Chart1.Series(1).Name = "แรงดึงสูงสุด :"
                    Else
                        Chart1.Series(1).Name = "แรงกดสูงสุด :"
                    End If

                    Chart1.Series(2).Name = "ระยะเวลาทั้งหมด : "
                    Chart1.Series(4).Name = "ชุดข้อมูลที่วัดได้ : -"
                    NewToolStripMenuItem1.Text = "หยุดทดสอบ"
                Case 2
                    If _direction = 0 Then
                        Chart1.Series(1).Name = "引張（プル）ピークホールド :"
                    Else
                        Chart1.Series(1).Name = "圧縮（プッシュ）ピークホールド :"
                    End If

                    Chart1.Series(2).Name = "経過時間 : "

                    Chart1.Series(4).Name = "記録測定値 : -"
                    NewToolStripMenuItem1.Text = "グラフ停止"
            End Select

            NewToolStripMenuItem1.BackColor = Color.Red

            nowT = Date.Now 'หาจำนวนวินาที  
            ' A run stopped before its first reading has lasted 0 s.
            tempTime = nowT
            _loggedCount = 0

            SerialPort1.Write("r")

            ' Any exception inside a pass is swallowed and the loop carries on, so only
            ' _ReadGraphStatus ends the run.
            While _ReadGraphStatus <> 0
                Try

                    ' One reading is requested at a time: the next request goes once the reply has
                    ' been read, or when none came within the read timeout. The reply is only read
                    ' when bytes are already waiting, so it may be collected on a later pass.
                    If Date.Now.Subtract(askT).TotalMilliseconds > SerialPort1.ReadTimeout Then
                        ' askT starts as the default Date, which equals Date.MinValue, so the
                        ' first pass sends a request at once.
                        SerialPort1.WriteLine("v")
                        askT = Date.Now
                    End If

                    ' Lets UI events run, including a click that stops the run; without it the
                    ' form would freeze and only auto-stop could end the loop.
                    Application.DoEvents()

                    If SerialPort1.BytesToRead > 0 Then

                        ' Reads one whole line; if only part has arrived, ReadLine waits for the
                        ' rest up to ReadTimeout, and clearing askT lets the next request go on
                        ' the next pass.
                        tmp = SerialPort1.ReadLine
                        askT = Date.MinValue

                        ' The reply begins with a sign character and six value characters and ends
                        ' with a four-character unit. Example: a leading "-12.345" gives sign "-"
                        ' and text "12.345", so dataForce is -12.345; any other first character is
                        ' dropped and the value is read as positive.
                        ReadingParts(0) = Microsoft.VisualBasic.Left(tmp, 7)
                        ReadingParts(1) = Microsoft.VisualBasic.Left(ReadingParts(0), 1)
                        ReadingParts(2) = Microsoft.VisualBasic.Right(ReadingParts(0), 6)
                        ReadingParts(3) = Microsoft.VisualBasic.Right(tmp, 4)

                        If ReadingParts(1) = "-" Then
                            dataForce = ReadingParts(2) * -1
                        Else
                            dataForce = ReadingParts(2)
                        End If

                        Label3.Text = ReadingParts(3)


                        '=======หาเวลา ในหน่วยวินาที  
                        tempTime = Date.Now
                        ' Seconds since start, rounded to two decimals through FormatNumber's text
                        ' and converted back to Double: 12.3456 s becomes 12.35.
                        dataTime = FormatNumber(tempTime.Subtract(nowT).TotalSeconds, 2)

                        Select Case My.Settings.SettingL
                            Case 0
                                ' The live caption shows the unrounded force and the unit of this
                                ' reply; time is shown in whole seconds.
                                Chart1.Series(3).Name = "Real-Time : " & dataForce & " " & Label3.Text
                                Chart1.Series(2).Name = "Time : " & FormatNumber(dataTime, 0) & " sec"
                            Case 1
                                Chart1.Series(3).Name = "แรงที่วัดได้ : " & dataForce & " " & Label3.Text
                                Chart1.Series(2).Name = "เวลา : " & FormatNumber(dataTime, 0) & " วินาที"
                            Case 2
                                Chart1.Series(3).Name = "リアルタイム測定値 : " & dataForce & " " & Label3.Text
                                Chart1.Series(2).Name = "経過時間 : " & FormatNumber(dataTime, 0) & " 秒"
                        End Select


                        ' Only the side of the chosen direction is drawn: in tension a negative
                        ' reading plots as 0, and in compression a positive one does. The log
                        ' keeps the real sign.
                        If _direction = 0 Then
                            If dataForce < 0 Then
                                Chart1.Series(0).Points.AddXY(dataTime, 0)
                            Else
                                Chart1.Series(0).Points.AddXY(dataTime, dataForce) '----เพิ่มค่าลง chart
                            End If
                        Else
                            If dataForce < 0 Then
                                Chart1.Series(0).Points.AddXY(dataTime, dataForce) '----เพิ่มค่าลง chart
                            Else
                                Chart1.Series(0).Points.AddXY(dataTime, 0)
                            End If
                        End If


                        '============เก็บค่าใน Array  
                        _loggedData(_loggedCount) = (dataTime & "," & dataForce)
                        ' A reading past index 99999 throws at the store above, after it was
                        ' plotted; the Catch swallows it, so that reading is not logged and is not
                        ' checked for peak or auto-stop.
                        _loggedCount = _loggedCount + 1

                        '==loop for find max force
                        If dataForce > MaxF Then '----ข้อมูลกราฟตอนเกิน
                            ' MaxF and MinF start at 0, so MaxF follows only positive readings and
                            ' MinF only negative ones. i and j keep the log index of each peak for
                            ' the later gauge-peak substitution, and stay 0 if no reading crosses
                            ' 0.
                            MaxF = dataForce
                            i = _loggedCount - 1
                        End If
                        If dataForce < MinF Then '----ข้อมูลกราฟตอนเกิน
                            MinF = dataForce
                            j = _loggedCount - 1
                        End If

                        '================================================  
                        'เลื่อน แกน x อัตโนมัติ เพื่อเลือนดูกราฟ
                        If tempTime.Subtract(nowT).TotalSeconds > dAxisX Then
                            ' Checked once per reading: at 41 s elapsed the view grows from 40 to
                            ' 70 s.
                            dAxisX = dAxisX + 30
                            Chart1.ChartAreas(0).AxisX.ScaleView.Size = dAxisX
                        End If
                        '================================================  

                        '====================================
                        'เงื่อนไข หาค่า Max หยุดการทำงาน
                        If _autostopG Then
                            '_autostopG =1 เมื่อกด start ให้เริ่มทำงาน
                            If _direction = 0 Then
                                ' Example with LimitForce 5: after a peak of 40, the run stops at
                                ' the first reading below 4. A peak of 5 or less never triggers
                                ' the stop.
                                If dataForce < (MaxF * 0.1) And MaxF > LimitForce Then
                                    _ReadGraphStatus = 0
                                End If
                            Else
                                ' Mirror of the tension rule: with MinF at -40 and LimitForce 5, a
                                ' reading above -4 stops the run, because -40 is below -5.
                                If dataForce > (MinF * 0.1) And MinF < (LimitForce * -1) Then
                                    _ReadGraphStatus = 0
                                End If
                            End If
                        End If

                    End If

                Catch ex As Exception
                End Try



            End While

            ' Shows the peak found from the live readings. It is replaced further down by the
            ' gauge's own peak when the gauge answers.
            Select Case My.Settings.SettingL
                Case 0
                    If _direction = 0 Then
                        ' Holds the signed live peak for now; it is overwritten after the gauge
                        ' peak query below.
                        _Maxforce = MaxF
                        Chart1.Series(1).Name = "Peak Tension : " & MaxF & " " & ReadingParts(3)
                    Else
                        _Maxforce = MinF
                        Chart1.Series(1).Name = "Peak Compression : " & MinF & " " & ReadingParts(3)
                    End If

                    ' Run time is measured to tempTime, the time of the last reading, not to the
                    ' moment the loop ended; with no reading it is 0.
                    Chart1.Series(2).Name = "All Time : " & FormatNumber(tempTime.Subtract(nowT).TotalSeconds, 2) & " sec"

                    Chart1.Series(3).Name = "Real-Time: -"

                    Chart1.Series(4).Name = "Data Logger : " & _loggedCount & " set"
                    NewToolStripMenuItem1.Text = "START Plot Graph"

                Case 1
                    If _direction = 0 Then
                        _Maxforce = MaxF
                        Chart1.Series(1).Name = "แรงดึงสูงสุด : " & MaxF & " " & ReadingParts(3)
                    Else
                        _Maxforce = MinF
                        Chart1.Series(1).Name = "แรงกดสูงสุด : " & MinF & " " & ReadingParts(3)
                    End If

                    Chart1.Series(2).Name = "ระยะเวลาทั้งหมด : " & FormatNumber(tempTime.Subtract(nowT).TotalSeconds, 2) & " วินาที"

                    Chart1.Series(3).Name = "แรงที่วัดได้: -"

                    Chart1.Series(4).Name = "ชุดข้อมูลที่วัดได้ : " & _loggedCount & " ชุด"
                    NewToolStripMenuItem1.Text = "เริ่มทดสอบ"
                Case 2
                    If _direction = 0 Then
                        _Maxforce = MaxF
                        Chart1.Series(1).Name = "引張（プル）ピークホールド : " & MaxF & " " & ReadingParts(3)
                    Else
                        _Maxforce = MinF
                        Chart1.Series(1).Name = "圧縮（プッシュ）ピークホールド : " & MinF & " " & ReadingParts(3)
                    End If

                    Chart1.Series(2).Name = "経過時間 : " & FormatNumber(tempTime.Subtract(nowT).TotalSeconds, 2) & " 秒"

                    Chart1.Series(3).Name = "リアルタイム測定値 : -"

                    Chart1.Series(4).Name = "記録測定値 : " & _loggedCount & " 個"
                    NewToolStripMenuItem1.Text = "グラフ開始"

            End Select

            ' Unit text of the last reading; it stays Nothing when the run got no reading.
            _UnitGraph = ReadingParts(3)

            ' The menu returns to its idle state whether or not the run logged any reading.
            NewToolStripMenuItem1.BackColor = Color.GreenYellow
            ToolStripMenuItem2.Enabled = True
            ToolStripMenuItem1.Enabled = True
            ToolStripMenuItem8.Enabled = True
            ExportDataLoggerToTextFileToolStripMenuItem.Enabled = True
            ClearGraphToolStripMenuItem.Enabled = True
            AUTOSTOPb.Enabled = True
            TensionToolStripMenuItem.Enabled = True

            ' Temporary view over the whole run; replaced further down by a width rounded up to 5
            ' s.
            Chart1.ChartAreas(0).AxisX.ScaleView.Size = tempTime.Subtract(nowT).TotalSeconds  'ให้แกน x แสดงทั้งหมด
            '===============================================================


            Do While SerialPort1.BytesToRead > 0
                '------Clear Buffer
                SerialPort1.ReadExisting()
            Loop
            '=========ตรงนี้สามาถหา Force สูงสุด ได้ มาใส่ Max Force

            Dim waitingPeak As Boolean
            ' Stays True until a numeric peak reply is parsed; still True after the loop means no
            ' reply came in time.
            waitingPeak = True

            '==================================
            'เงื่อนไข หาค่า Max ได้จาก ค่าด้านล่าง

            ' Asks the gauge for its own stored peak ("p" for tension, "c" for compression), one
            ' request at a time, until a reply comes. The third space-separated field of the reply
            ' is taken as the peak value; a line without a number there, such as the late reply to a
            ' reading request, is passed over and the peak asked again. Without a reply within the
            ' read timeout the peak found from the readings stays.
            askT = Date.MinValue
            Do While waitingPeak
                If _direction = 0 Then
                    If askT = Date.MinValue Then
                        ' A request goes only while none is pending; askT doubles as the pending
                        ' flag.
                        SerialPort1.Write("p")
                        askT = Date.Now
                    End If

                    If SerialPort1.BytesToRead > 0 Then
                        textline = SerialPort1.ReadLine
                        askT = Date.MinValue

                        Dim WhiteSpace() As Char = {CChar(" ")}
                        Dim Parts() As String = textline.Split(WhiteSpace)

                        If Parts.Length < 3 OrElse Not IsNumeric(Parts(2)) Then Continue Do

                        ' A run without readings has no sample here; Split takes the empty slot as "".
                        Dim sample() As String = Microsoft.VisualBasic.Split(_loggedData(i), ",")

                        ' Example: if the live peak was logged as "12.5,38.2" at index i and the
                        ' gauge reports 38.9, peakData becomes "12.5,38.9", keeping the time of
                        ' the live peak.
                        MaxF = Parts(2)
                        peakData = sample(0) & "," & Parts(2)
                        waitingPeak = False
                    ElseIf Date.Now.Subtract(askT).TotalMilliseconds > SerialPort1.ReadTimeout Then
                        ' The port's read timeout is reused as the wait limit for one peak
                        ' request.
                        Exit Do
                    End If
                Else
                    If askT = Date.MinValue Then
                        SerialPort1.Write("c")
                        askT = Date.Now
                    End If

                    If SerialPort1.BytesToRead > 0 Then
                        textline = SerialPort1.ReadLine
                        askT = Date.MinValue

                        Dim WhiteSpace() As Char = {CChar(" ")}
                        Dim Parts() As String = textline.Split(WhiteSpace)

                        If Parts.Length < 3 OrElse Not IsNumeric(Parts(2)) Then Continue Do

                        ' A run without readings has no sample here; Split takes the empty slot as "".
                        Dim sample() As String = Microsoft.VisualBasic.Split(_loggedData(j), ",")

                        ' The gauge value is taken as a magnitude: MinF holds it as reported, and
                        ' the sample gets a minus sign in front, so "12.5,-38.2" with a reply of
                        ' 38.9 becomes "12.5,-38.9".
                        MinF = Parts(2)
                        peakData = sample(0) & ",-" & Parts(2)
                        waitingPeak = False
                    ElseIf Date.Now.Subtract(askT).TotalMilliseconds > SerialPort1.ReadTimeout Then
                        Exit Do
                    End If

                End If

            Loop

            '================
            If waitingPeak Then
                ' No peak reply: the compression peak of the readings becomes a magnitude, as the
                ' gauge's would be.
                MinF = MinF * -1
            ElseIf _direction = 0 Then
                ' With no readings, i and j are 0 and slot 0 is written, but _loggedCount stays 0,
                ' so the redraw below plots nothing from it.
                _loggedData(i) = peakData
            Else
                _loggedData(j) = peakData
            End If

            ' The chart is rebuilt from _loggedData so the replaced peak value appears on the plot.
            Chart1.Series(0).Points.Clear()

            '============================================================================
            '----เพื่อ Plot Graph ใหม่ เนื่องจากจากเปลี่ยนค่า max force

            For i = 0 To _loggedCount - 1

                ' Each entry splits into time and force text, which VB converts to Double on
                ' assignment.
                Dim sample() As String = _loggedData(i).Split(CChar(","))

                nowX = sample(0)
                nowY = sample(1)
                ' Same clamping as during reading, so the redraw matches the live plot except at
                ' the replaced peak.
                If _direction = 0 Then
                    If nowY < 0 Then
                        Chart1.Series(0).Points.AddXY(nowX, 0)
                    Else
                        Chart1.Series(0).Points.AddXY(nowX, nowY) '----เพิ่มค่าลง chart
                    End If
                Else
                    If nowY < 0 Then
                        Chart1.Series(0).Points.AddXY(nowX, nowY)
                    Else
                        Chart1.Series(0).Points.AddXY(nowX, 0) '----เพิ่มค่าลง chart
                    End If
                End If

            Next

            Select Case My.Settings.SettingL
                Case 0
                    If _direction = 0 Then
                        _Maxforce = MaxF
                        Chart1.Series(1).Name = "Peak Tension : " & MaxF & " " & ReadingParts(3)
                    Else
                        ' After the peak query, MinF holds a magnitude on both paths, so it is
                        ' negated back to a signed compression peak.
                        _Maxforce = MinF * -1
                        Chart1.Series(1).Name = "Peak Compression : " & MinF * -1 & " " & ReadingParts(3)
                    End If
                Case 1
                    If _direction = 0 Then
                        _Maxforce = MaxF
                        Chart1.Series(1).Name = "แรงดึงสูงสุด : " & MaxF & " " & ReadingParts(3)
                    Else
                        _Maxforce = MinF * -1
                        Chart1.Series(1).Name = "แรงกดสูงสุด : " & MinF * -1 & " " & ReadingParts(3)
                    End If
                Case 2
                    If _direction = 0 Then
                        _Maxforce = MaxF
                        Chart1.Series(1).Name = "引張（プル）ピークホールド : " & MaxF & " " & ReadingParts(3)
                    Else
                        _Maxforce = MinF * -1
                        Chart1.Series(1).Name = "圧縮（プッシュ）ピークホールド : " & MinF * -1 & " " & ReadingParts(3)
                    End If
            End Select
            '============

            '------หาค่าแกน x สูงสุด
            Dim MaxAxisX As Integer

            ' Example: 23.4 s gives Ceiling(4.68) = 5, so the view spans 25 s, the run length
            ' rounded up to a multiple of 5.
            MaxAxisX = Math.Ceiling((tempTime.Subtract(nowT).TotalSeconds / 5))
            '-----
            Chart1.ChartAreas(0).AxisX.ScaleView.Size = MaxAxisX * 5

            'Rescale ปรับขนาดจอใหม่ หลังหยุดไว้ 
            If AutoToolStripMenuItem1.Checked Then '----AutoScale
                Chart1.ChartAreas(0).AxisY.Maximum = "NaN"
                Chart1.ChartAreas(0).AxisY.Minimum = "NaN"
            Else
                ' Only the limit on the measured side is fixed to ScaleGraph; the other one keeps
                ' the NaN set at start and follows the data.
                If _direction = 0 Then
                    Chart1.ChartAreas(0).AxisY.Maximum = My.Settings.ScaleGraph
                Else
                    Chart1.ChartAreas(0).AxisY.Minimum = -My.Settings.ScaleGraph
                End If
            End If
        Else
            _ReadGraphStatus = 0
        End If

    End Sub

    ''' <summary>
    ''' Toggles a value label on a clicked point of Series(0). A new point is labeled and the
    ''' previous label is cleared; clicking the labeled point again hides it, as does a click on any
    ''' other chart element.
    ''' </summary>
    Private Sub Chart1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Chart1.MouseDown
        ' Check for the element targeted. 
        Dim hit As HitTestResult = Chart1.HitTest(e.X, e.Y)
        ' An invalid index, for example _lastpoint after a new run rebuilt the series with fewer
        ' points, ends the handler through the empty Catch.
        Try
            If hit.ChartElementType = ChartElementType.DataPoint Then


                ' Example: after a second click on point 3, its label stays hidden on further
                ' clicks, because _lastpoint is still 3 and this test keeps failing until another
                ' point is clicked.
                If _lastpoint <> hit.PointIndex Then


                    ' Показываем значение точки. 
                    Chart1.Series(0).Points.Item(hit.PointIndex).Label = "#VALX sec, #VAL " & _UnitGraph
                    ' The label text above uses the chart keywords #VALX and #VAL for the point's
                    ' X and Y, so it reads seconds and force in _UnitGraph; a 15-pixel marker
                    ' highlights the point.
                    Chart1.Series(0).Points.Item(hit.PointIndex).IsValueShownAsLabel = True
                    Chart1.Series(0).Points.Item(hit.PointIndex).MarkerSize = 15


                    ' The previous point is cleared only after the new one is labeled; MarkerSize
                    ' 0 hides its marker again.
                    Chart1.Series(0).Points.Item(_lastpoint).Label = ""
                    Chart1.Series(0).Points.Item(_lastpoint).IsValueShownAsLabel = False
                    Chart1.Series(0).Points.Item(_lastpoint).MarkerSize = 0

                    _lastpoint = hit.PointIndex

                Else
                    Chart1.Series(0).Points.Item(_lastpoint).Label = ""
                    Chart1.Series(0).Points.Item(_lastpoint).IsValueShownAsLabel = False
                    Chart1.Series(0).Points.Item(_lastpoint).MarkerSize = 0

                End If
            Else

                ' ChartElementType.Nothing means empty space; a click there keeps the current
                ' label.
                If hit.ChartElementType <> ChartElementType.Nothing Then
                    Chart1.Series(0).Points.Item(_lastpoint).Label = ""
                    Chart1.Series(0).Points.Item(_lastpoint).IsValueShownAsLabel = False
                    Chart1.Series(0).Points.Item(_lastpoint).MarkerSize = 0

                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Shows a hand over data points and legend items and the default cursor elsewhere; the cursor
    ''' is set on the form.
    ''' </summary>
    Private Sub Chart1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Chart1.MouseMove
        ' Check for the type of element targeted. 
        Dim hit As HitTestResult = Chart1.HitTest(e.X, e.Y)
        ' Change the cursor shape if hovering over a point or a legend element. 
        If hit.ChartElementType = ChartElementType.DataPoint Or hit.ChartElementType = ChartElementType.LegendItem Then
            Me.Cursor = Cursors.Hand
        Else
            Me.Cursor = Cursors.Default
        End If

    End Sub

End Class
