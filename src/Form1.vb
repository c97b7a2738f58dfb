' Computes summary statistics for the numbers in the third column (index 2) of DataGridView1 and
' shows them in labels, in the language that My.Settings.SettingL selects (0, 1 or 2). Statistic
' first writes the row count into ToolStripLabel1 and the second tab's caption. It then finds the
' maximum, minimum, mean, population standard deviation and coefficient of variation in two passes
' over the rows. Each figure is shown with Label3's text appended as its unit, except the
' percentage. A catch block replaces the figures with zeros when the calculation throws.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Label3 is not written here, but its text is appended to every statistic except COV as a unit
    ''' suffix.
    ''' </summary>
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton9 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton10 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator18 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripLabel3 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripTextBox5 As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripTextBox6 As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripLabel9 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripTextBox7 As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator22 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripTextBox8 As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator24 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator25 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator29 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator33 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator34 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator35 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ScaleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AutoToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FixToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button

    Sub Statistic()

        ' The count captions are set outside the Try, so they still update when the statistics
        ' fail; TabPages.Item(1) needs at least two tab pages.
        Select Case My.Settings.SettingL
            Case 0
                Me.ToolStripLabel1.Text = "Total : " & Me.DataGridView1.RowCount
                Me.TabControl1.TabPages.Item(1).Text = "Data(" & Me.DataGridView1.RowCount & ")"
            Case 1
                Me.ToolStripLabel1.Text = "ข้อมูลทั้งหมด : " & Me.DataGridView1.RowCount
                Me.TabControl1.TabPages.Item(1).Text = "ตารางข้อมูล(" & Me.DataGridView1.RowCount & ")"
            Case 2
                Me.ToolStripLabel1.Text = "合計 : " & Me.DataGridView1.RowCount
                Me.TabControl1.TabPages.Item(1).Text = "データ(" & Me.DataGridView1.RowCount & ")"
        End Select
        ' AvgNum and SdNum start at 0 as accumulators. The loop index i is a Double, and it is
        ' converted when passed to Rows.
        Dim AvgNum, CovNum, max, min, SdNum, i As Double
        Try
            ' On an empty grid, Rows(0) throws, which sends control to the zero fallback; seeding
            ' max and min from the first row avoids a sentinel value.
            min = DataGridView1.Rows(0).Cells(2).Value
            max = min
            For i = 0 To DataGridView1.RowCount - 1

                ' Cell values are Objects, so the comparison and the addition below rely on
                ' late-bound conversion to numbers.
                If DataGridView1.Rows(i).Cells(2).Value > max Then
                    max = DataGridView1.Rows(i).Cells(2).Value
                End If

                If DataGridView1.Rows(i).Cells(2).Value < min Then
                    min = DataGridView1.Rows(i).Cells(2).Value
                End If


                ' AvgNum holds the running sum here and becomes the mean after the loop.
                AvgNum = AvgNum + DataGridView1.Rows(i).Cells(2).Value

            Next

            ' RowCount is at least 1 here because Rows(0) succeeded, so this division cannot be by
            ' zero.
            AvgNum = AvgNum / DataGridView1.RowCount
            '-------------------------Sd
            For i = 0 To DataGridView1.RowCount - 1
                ' The second pass needs the finished mean, which is why the squared deviations
                ' cannot be summed in the first loop.
                SdNum = SdNum + (CDbl(DataGridView1.Rows(i).Cells(2).Value) - AvgNum) ^ 2
            Next


            ' Dividing by N rather than N-1 gives the population standard deviation. For example,
            ' 2, 4 and 6 give a mean of 4, squared deviations summing to 8, 8/3 ≈ 2.667, and SD ≈
            ' 1.633.
            SdNum = SdNum / DataGridView1.RowCount
            SdNum = SdNum ^ (1 / 2)
            ' In the example, COV = 1.633 / 4 × 100 ≈ 40.82. A mean of 0 makes this Double
            ' division yield infinity or NaN without throwing, so the catch block does not run.
            CovNum = (SdNum / AvgNum) * 100
            Select Case My.Settings.SettingL
                Case 0
                    ' FormatNumber(…, 4) rounds to four decimal places. The unit is appended with
                    ' no space, while the fallback below inserts one.
                    Me.MaxLabel.Text = "Max : " & FormatNumber(max, 4) & Me.Label3.Text
                    Me.MinLabel.Text = "Min : " & FormatNumber(min, 4) & Me.Label3.Text
                    Me.AvgLabel.Text = "Avg : " & FormatNumber(AvgNum, 4) & Me.Label3.Text
                    Me.SdLabel.Text = "SD : " & FormatNumber(SdNum, 4) & Me.Label3.Text
                    ' COV is a ratio, so it carries a percent sign instead of Label3's unit.
                    Me.CovLabel.Text = "COV : " & FormatNumber(CovNum, 4) & "%"
                Case 1

                Case 2
                    Me.MaxLabel.Text = "最大値 : " & FormatNumber(max, 4) & Me.Label3.Text
                    Me.MinLabel.Text = "最小値 : " & FormatNumber(min, 4) & Me.Label3.Text
                    Me.AvgLabel.Text = "平均値 : " & FormatNumber(AvgNum, 4) & Me.Label3.Text
                    Me.SdLabel.Text = "標準偏差 : " & FormatNumber(SdNum, 4) & Me.Label3.Text
                    Me.CovLabel.Text = "変動係数 : " & FormatNumber(CovNum, 4) & "%"
            End Select
        Catch ex As Exception
            ' Any exception lands here, including an empty grid or a cell value that cannot
            ' convert to Double, and zeros are shown in the current language.
            Select Case My.Settings.SettingL
                Case 0
                    ' The fallback writes a literal "0" instead of formatting a number, so it
                    ' never shows four decimals.
                    Me.MaxLabel.Text = "Max : " & "0" & " " & Me.Label3.Text
                    Me.MinLabel.Text = "Min : " & "0" & " " & Me.Label3.Text
                    Me.AvgLabel.Text = "Avg : " & "0" & " " & Me.Label3.Text
                    Me.SdLabel.Text = "SD : " & "0" & " " & Me.Label3.Text
                    Me.CovLabel.Text = "COV : " & "0" & " %"
                Case 1

                Case 2
                    Me.MaxLabel.Text = "最大値 : " & "0" & " " & Me.Label3.Text
                    Me.MinLabel.Text = "最小値 : " & "0" & " " & Me.Label3.Text
                    Me.AvgLabel.Text = "平均値 : " & "0" & " " & Me.Label3.Text
                    Me.SdLabel.Text = "標準偏差 : " & "0" & " " & Me.Label3.Text
                    Me.CovLabel.Text = "変動係数 : " & "0" & " %"
            End Select
        End Try

    End Sub


End Class
