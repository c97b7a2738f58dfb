' Turns measurement results into printable text pages and exports logged readings to a new Excel
' workbook, which is driven late-bound through COM. It also holds the click handlers that toggle
' auto stop and switch between tension and compression. TensionSetting and CompressionSetting set
' _direction and My.Settings.DirectionGraphStatic together. ExportDatalogger reads _direction to
' decide which formulas fill the summary block, and the direction toggle reads the saved setting.
' Every caption is picked by My.Settings.SettingL, where 0, 1 and 2 select the three languages.
Imports System.Data.SqlClient
Imports System.Net.Sockets

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds pages of tab-separated text from the grid, then prints each page in turn. Each page
    ''' opens with the summary labels and a header row in the current language. An empty grid still
    ''' yields one page holding only those two lines.
    ''' </summary>
    Public Sub prints()
        Dim m As Integer
        Dim i As Integer
        Dim j As Integer
        Dim p As New Printer
        Dim DataString(9999) As String
        ' Pages are stored from index 1, so index 0 of DataString stays unused and the final loop
        ' runs from 1 to j.
        j = 1
        DataString(j) = ""
        DataString(j) = MaxLabel.Text & " , " & MinLabel.Text & " , " & AvgLabel.Text & " , " & SdLabel.Text & " , " & CovLabel.Text & vbCrLf

        Select Case My.Settings.SettingL
            Case 0
                DataString(j) += "No" & vbTab & "Direction" & vbTab & vbTab & "Force" & vbTab & vbTab & "Unit" & vbCrLf
            Case 1
                DataString(j) += "ลำดับ" & vbTab & "ทิศทาง" & vbTab & vbTab & "แรง" & vbTab & vbTab & "หน่วย" & vbCrLf
            Case 2
                DataString(j) += "番号" & vbTab & "測定方向" & vbTab & vbTab & "測定値" & vbTab & vbTab & "単位" & vbCrLf
        End Select


        For m = 0 To DataGridView1.RowCount - 1
            DataString(j) &= DataGridView1.Rows(m).Cells(0).Value & vbTab & DataGridView1.Rows(m).Cells(1).Value
            ' The number of tabs depends on the length of the direction text, so the force column
            ' lines up. "Tension" gets three tabs, the two-word tension names and "Compression"
            ' get two, and the compression names get one. Any other direction text gets none.
            If DataGridView1.Rows(m).Cells(1).Value = "Tension" Then
                DataString(j) += vbTab & vbTab & vbTab
            ElseIf DataGridView1.Rows(m).Cells(1).Value = "Compression" Or DataGridView1.Rows(m).Cells(1).Value = "Live Tension" Or DataGridView1.Rows(m).Cells(1).Value = "Peak Tension" Then
                DataString(j) += vbTab & vbTab
            ElseIf DataGridView1.Rows(m).Cells(1).Value = "Live Compression" Or DataGridView1.Rows(m).Cells(1).Value = "Peak Compression" Then
                DataString(j) += vbTab
            End If
            DataString(j) &= DataGridView1.Rows(m).Cells(2).Value & vbTab & vbTab & DataGridView1.Rows(m).Cells(3).Value & vbTab & vbTab & vbCrLf
            ' A row is added to the current page before this check, so the row that trips it ends
            ' page j. With j = 1 the break happens at m = 61, so page 1 holds rows 0 to 61 (62
            ' rows). Page 2 then holds rows 62 to 121, breaking at m = 121.
            If m > j * 60 Then
                j += 1
                DataString(j) = ""
                DataString(j) = MaxLabel.Text & " , " & MinLabel.Text & " , " & AvgLabel.Text & " , " & SdLabel.Text & " , " & CovLabel.Text & vbCrLf
                Select Case My.Settings.SettingL
                    Case 0
                        DataString(j) += "No" & vbTab & "Direction" & vbTab & vbTab & "Force" & vbTab & vbTab & "Unit" & vbCrLf
                    Case 1
                        DataString(j) += "ลำดับ" & vbTab & "ทิศทาง" & vbTab & vbTab & "แรง" & vbTab & vbTab & "หน่วย" & vbCrLf
                    Case 2
                        DataString(j) += "番号" & vbTab & "測定方向" & vbTab & vbTab & "測定値" & vbTab & vbTab & "単位" & vbCrLf
                End Select
            End If
        Next
        ' Each page goes to the printer as a separate p.prt call, in page order.
        For i = 1 To j
            p.prt(DataString(i))
        Next

    End Sub
    ''' <summary>
    ''' Writes every logged reading into a new Excel sheet. Column A holds a running number, column
    ''' B the time and column C the force, with a header on row 1. Labels go in column F and
    ''' formulas in column G. Nothing happens while _loggedCount is 0.
    ''' </summary>
    Private Sub ExportDatalogger()
        Dim i As Integer
        Dim xlapp As Object
        Try
            If _loggedCount > 0 Then
                Dim arr(2) As String
                ' CreateObject fails when Excel cannot be started. That error lands in the Catch
                ' block like any other, so the user sees the same message whatever went wrong.
                xlapp = CreateObject("Excel.Application")
                Dim obook As Object = xlapp.WorkBooks.Add()
                Dim osheet As Object = obook.WorkSheets(1)
                Select Case My.Settings.SettingL
                    Case 0
                        osheet.cells(1, 1) = "No."
                        osheet.cells(1, 2) = "Time ( Sec )"
                        osheet.cells(1, 3) = "Force ( " & Label3.Text & ")"
                    Case 1
                        osheet.cells(1, 1) = "ลำดับ"
                        osheet.cells(1, 2) = "เวลา ( วินาที )"
                        osheet.cells(1, 3) = "แรง ( " & Label3.Text & ")"
                    Case 2
                        osheet.cells(1, 1) = "番号"
                        osheet.cells(1, 2) = "時間 ( 秒 )"
                        osheet.cells(1, 3) = "測定値 ( " & Label3.Text & ")"
                End Select
                Select Case My.Settings.SettingL
                    Case 0
                        osheet.cells(3, 6) = "Avg"
                        osheet.cells(4, 6) = "SD"
                        osheet.cells(5, 6) = "COV"
                        osheet.cells(8, 6) = "All Time"
                    Case 1

                    Case 2
                        osheet.cells(3, 6) = "平均値"
                        osheet.cells(4, 6) = "標準偏差"
                        osheet.cells(5, 6) = "変動係数"
                        osheet.cells(8, 6) = "経過時間"
                End Select

                ' Data starts on row 2 below the header, so the last reading sits on row
                ' _loggedCount + 1. With 100 readings this gives =B101, the time of the last
                ' reading, shown as the total elapsed time.
                osheet.cells(8, 7) = "=B" & _loggedCount + 1
                ' For tension, G1 takes Max and G2 takes Min of column C. The compression branch
                ' swaps the two functions because CompressionSetting fixes the chart's lower bound
                ' at minus ScaleGraph, so compression is charted below zero.
                If _direction = 0 Then
                    Select Case My.Settings.SettingL
                        Case 0
                            osheet.cells(1, 6) = "Max Tension"
                            osheet.cells(2, 6) = "Min Tension"
                        Case 1

                        Case 2
                            osheet.cells(1, 6) = "最大値"
                            osheet.cells(2, 6) = "最小値"
                    End Select

                    ' The range C2:C(_loggedCount + 1) must match the rows written by the loop
                    ' below. With 100 readings it is C2:C101.
                    osheet.cells(1, 7) = "=Max(C2:C" & _loggedCount + 1 & ")"
                    osheet.cells(2, 7) = "=Min(C2:C" & _loggedCount + 1 & ")"
                    osheet.cells(3, 7) = "=AVERAGE(C2:C" & _loggedCount + 1 & ")"
                    osheet.cells(4, 7) = "=STDEV.S(C2:C" & _loggedCount + 1 & ")"

                    ' The coefficient of variation as a percentage, SD divided by average. For
                    ' example, SD 2 and average 50 give 4.
                    osheet.cells(5, 7) = "=(G4/G3)*100"

                Else
                    Select Case My.Settings.SettingL
                        Case 0
                            osheet.cells(1, 6) = "Max Compression"
                            osheet.cells(2, 6) = "Min Compression"
                        Case 1

                        Case 2
                            osheet.cells(1, 6) = "最大値"
                            osheet.cells(2, 6) = "最小値"
                    End Select

                    ' With compression below zero, Min picks the largest compression. For readings
                    ' of -10, -30 and -20, G1 shows -30 and G2 shows -10.
                    osheet.cells(1, 7) = "=Min(C2:C" & _loggedCount + 1 & ")"
                    osheet.cells(2, 7) = "=Max(C2:C" & _loggedCount + 1 & ")"
                    osheet.cells(3, 7) = "=AVERAGE(C2:C" & _loggedCount + 1 & ")"
                    osheet.cells(4, 7) = "=STDEV.S(C2:C" & _loggedCount + 1 & ")"

                    ' The extra factor of -1 turns the ratio positive when the average is
                    ' negative. An SD of 2 with an average of -50 gives (2 / -50) * 100 * -1 = 4.
                    osheet.cells(5, 7) = "=(G4/G3)*100*-1"
                End If

                ' Entries 0 to _loggedCount - 1 fill rows 2 to _loggedCount + 1, which is the
                ' range every formula above refers to.
                For i = 0 To _loggedCount - 1
                    ' Each entry is split on commas into time and force. An entry of "0.1,12.5" at
                    ' i = 0 writes 1, "0.1" and "12.5" on row 2. The values are written as text,
                    ' so Excel reads the decimals according to the regional format, which is why
                    ' the error message points there.
                    arr = _loggedData(i).Split(CChar(","))
                    osheet.cells(i + 2, 1) = i + 1
                    osheet.cells(i + 2, 2) = arr(0)
                    osheet.cells(i + 2, 3) = arr(1)
                Next
                ' The workbook is shown to the user unsaved. Only this code's references to it are
                ' released afterwards.
                xlapp.Visible = True
                osheet = Nothing
                obook = Nothing
                xlapp = Nothing
            End If
        Catch ex As Exception
            MsgBox("Suggestion: Control Panel>Regional and Language Option > Select 'English(United state)' in stadards and formats box")
        End Try

    End Sub
    ''' <summary>
    ''' This menu item and ExportDataLoggerToExcellToolStripMenuItem both run the same Excel export
    ''' of the logged data.
    ''' </summary>
    Private Sub ToolStripMenuItem8_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem8.Click
        ExportDatalogger()
    End Sub

    Private Sub ExportDataTableToExcellToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExportDataTableToExcellToolStripMenuItem.Click
        ExportExcel()
    End Sub

    Private Sub ExportDataLoggerToExcellToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExportDataLoggerToExcellToolStripMenuItem.Click
        ExportDatalogger()
    End Sub

    Private Sub SavePictureToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SavePictureToolStripMenuItem.Click
        SavePictures()
    End Sub

    ''' <summary>
    ''' This toolbar button runs the same export as the "data table to Excel" menu item.
    ''' </summary>
    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        ExportExcel()
    End Sub
    Private Sub AUTOSTOPb_Click(sender As Object, e As EventArgs) Handles AUTOSTOPb.Click
        ' _autostopG starts True, as the caption shows, so the first click turns auto stop off.
        ' The caption follows the current language.
        If _autostopG = True Then
            _autostopG = False
            Select Case My.Settings.SettingL
                Case 0
                    AUTOSTOPb.Text = "AUTO STOP : OFF"
                Case 1
                    AUTOSTOPb.Text = "หยุดอัตโนมัติ : ปิด"
                Case 2
                    AUTOSTOPb.Text = "自動停止：オフ"
            End Select

        Else
            _autostopG = True
            Select Case My.Settings.SettingL
                Case 0
                    AUTOSTOPb.Text = "AUTO STOP : ON"
                Case 1
                    AUTOSTOPb.Text = "หยุดอัตโนมัติ : เปิด"
                Case 2
                    AUTOSTOPb.Text = "自動停止：オン"
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Switches to tension and resets the chart. Series 0 is cleared and seeded with a (0, 0)
    ''' point, the X view shows five units, and Series 1, 2 and 4 get new names. _direction and the
    ''' saved setting change together, because each is read by different code.
    ''' </summary>
    Public Sub TensionSetting()
        _direction = 0
        My.Settings.DirectionGraphStatic = 0
        Chart1.Series(0).Points.Clear()
        ' The string "NaN" converts to Double.NaN, which lets the chart pick both Y bounds
        ' automatically. The next line then fixes only the upper bound when the Fix item is
        ' checked.
        Chart1.ChartAreas(0).AxisY.Maximum = "NaN"
        Chart1.ChartAreas(0).AxisY.Minimum = "NaN"
        If FixToolStripMenuItem.Checked = True Then Chart1.ChartAreas(0).AxisY.Maximum = My.Settings.ScaleGraph
        Chart1.ChartAreas(0).AxisX.ScaleView.Size = 5
        Chart1.Series(0).Points.AddXY(0, 0)
        TensionToolStripMenuItem.Image = My.Resources.comy
        Select Case My.Settings.SettingL
            Case 0
                Chart1.Series(1).Name = "Peak Tension : "
                Chart1.Series(2).Name = "All Time : "
                Chart1.Series(4).Name = "Data Logger : -"
                TensionToolStripMenuItem.Text = "Direction : Tension"
            Case 1
                Chart1.Series(1).Name = "แรงดึงสูงสุด : "
                Chart1.Series(2).Name = "ระยะเวลาทั้งหมด : "
                Chart1.Series(4).Name = "ชุดข้อมูลที่วัดได้ : -"
                TensionToolStripMenuItem.Text = "ทิศทาง : วัดแรงดึง"
            Case 2
                Chart1.Series(1).Name = "引張（プル）ピークホールド : "
                Chart1.Series(2).Name = "経過時間 : "
                Chart1.Series(4).Name = "記録測定値 : -"
                TensionToolStripMenuItem.Text = "引張（プル）"
        End Select
    End Sub

    ''' <summary>
    ''' Mirrors TensionSetting for compression. The icon and captions change, and the Fix option
    ''' pins only the lower Y bound, at minus ScaleGraph.
    ''' </summary>
    Public Sub CompressionSetting()
        _direction = 1
        My.Settings.DirectionGraphStatic = 1
        Chart1.Series(0).Points.Clear()
        Chart1.ChartAreas(0).AxisY.Maximum = "NaN"
        Chart1.ChartAreas(0).AxisY.Minimum = "NaN"
        If FixToolStripMenuItem.Checked = True Then Chart1.ChartAreas(0).AxisY.Minimum = -My.Settings.ScaleGraph
        Chart1.ChartAreas(0).AxisX.ScaleView.Size = 5
        Chart1.Series(0).Points.AddXY(0, 0)
        TensionToolStripMenuItem.Image = My.Resources.comw
        Select Case My.Settings.SettingL
            Case 0
                Chart1.Series(1).Name = "Peak Compression : "
                Chart1.Series(2).Name = "All Time : "
                Chart1.Series(4).Name = "Data Logger : -"
                TensionToolStripMenuItem.Text = "Direction : Compression"
            Case 1
                Chart1.Series(1).Name = "แรงกดสูงสุด : "
                Chart1.Series(2).Name = "ระยะเวลาทั้งหมด : "
                Chart1.Series(4).Name = "ชุดข้อมูลที่วัดได้ : -"
                TensionToolStripMenuItem.Text = "ทิศทาง : วัดแรงกด"
            Case 2
                Chart1.Series(1).Name = "圧縮（プッシュ）ピークホールド : "
                Chart1.Series(2).Name = "経過時間 : "
                Chart1.Series(4).Name = "記録測定値: -"
                TensionToolStripMenuItem.Text = "圧縮（プッシュ）"
        End Select
    End Sub
    ''' <summary>
    ''' The toggle reads the saved DirectionGraphStatic rather than _direction. A value of 1
    ''' switches to tension, and any other value switches to compression.
    ''' </summary>
    Private Sub TensionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TensionToolStripMenuItem.Click
        If My.Settings.DirectionGraphStatic = 1 Then
            TensionSetting()

        Else
            CompressionSetting()
        End If
    End Sub

    Private Sub ExportDataLoggerToTextFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExportDataLoggerToTextFileToolStripMenuItem.Click
        ExportDataLoggerToText()
    End Sub

End Class
