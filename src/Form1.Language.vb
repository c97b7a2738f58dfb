' Exports the logged samples and the results table to tab-separated text files, and switches the
' window's captions between English, Thai and Japanese. Each language routine stores its index in
' My.Settings.SettingL (0 English, 1 Thai, 2 Japanese), and both export routines read that index
' back to pick their header row, file name and dialog title, so an export follows the language
' last chosen. The pass/fail toggle records its on state only as ToolStripButton10.Enabled, which
' the table export reads to decide whether to append a verdict. The scale panel writes
' My.Settings.ScaleGraph and sets the chart's Y-axis limits.
Imports System.IO
Imports System.Drawing.Printing
Imports System.Windows.Forms.DataVisualization
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Builds the whole file text in memory first, one header line and then one line per logged
    ''' sample from _loggedData(0) to _loggedData(_loggedCount - 1), and only then asks for a file
    ''' name.
    ''' </summary>
    Sub ExportDataLoggerToText()

        ' With no logged samples the routine returns at once, without showing the dialog or
        ' writing a file.
        If _loggedCount > 0 Then


            Dim mData As String
            Dim dialog As New SaveFileDialog()
            Dim ct As Integer
            Dim ColumnSplit(3) As String

            ' If SettingL is outside 0 to 2, no case runs and mData stays Nothing. The & operator
            ' then treats it as an empty string, so the file starts directly with the data lines
            ' and the dialog keeps its default name and title.
            Select Case My.Settings.SettingL
                Case 0
                    ' Header columns are number, time in seconds and force; the force column
                    ' carries the current _Unit in brackets so the file records which unit the
                    ' values were logged in.
                    mData = "No" + vbTab + "Time(sec)" + vbTab + "Force(" & _Unit & ")" + vbCrLf
                    dialog.FileName = "DataLogger" & ".txt"
                    dialog.Title = "Save"
                Case 1
                    mData = "ลำดับ" + vbTab + "เวลา(วินาที)" + vbTab + "แรง(" & _Unit & ")" + vbCrLf 'ฐานข้อมูล
                    dialog.FileName = "ฐานข้อมูล.txt"
                    dialog.Title = "บันทึก"
                Case 2
                    mData = "番号" + vbTab + "時間(秒)" + vbTab + "測定値(" & _Unit & ")" + vbCrLf
                    dialog.FileName = "データ・ロガー" & ".txt"
                    dialog.Title = "保存"
            End Select

            'สร้างข้อมูลสำหรับบันทึก
            For ct = 0 To _loggedCount - 1
                'แยกสตริงของหนึ่วบรรทัดออกมา
                ColumnSplit = _loggedData(ct).Split(",") 'ใส่เครื่องหมายคั่น
                ' Each _loggedData entry must hold at least "time,force"; only the first two fields
                ' are written, and an entry with no comma makes ColumnSplit(1) throw.
                mData = mData & (ct + 1) & vbTab & ColumnSplit(0) & vbTab & vbTab & ColumnSplit(1) & vbCrLf 'เพิ่มเติมเครื่องหมายตัวอักษร
            Next

            ' Cancelling the dialog throws away the text already built and writes nothing.
            If dialog.ShowDialog() <> DialogResult.OK Then
                Exit Sub
            End If


            'save
            Try
                ' The StreamWriter path constructor overwrites an existing file and writes with
                ' its default UTF-8 encoding, so the Thai and Japanese headers are kept.
                Dim writetext As New System.IO.StreamWriter(dialog.FileName)
                writetext.Write(mData)
                writetext.Close()
            Catch ex As System.Exception
                ' Any failure while opening or writing the file, such as a denied path, is shown
                ' as the exception message in a critical message box, and the routine ends
                ' normally.
                MsgBox(ex.Message, MsgBoxStyle.Critical, " ")
            End Try


        End If

    End Sub

    ''' <summary>
    ''' Writes the table view as text: a first line with the five statistic label captions joined by
    ''' commas, a blank line, a localized header, then one tab-separated line per grid row with an
    ''' optional pass/fail verdict.
    ''' </summary>
    Sub ExportDatatabletotext()

        ' An empty grid means nothing is exported and no dialog appears.
        If DataGridView1.RowCount > 0 Then


            Dim mData As String
            Dim dialog As New SaveFileDialog()
            Dim row As Integer
            ' The label captions are copied exactly as displayed, including any prefix text they
            ' show, not recomputed from the grid.
            mData = MaxLabel.Text & "," & MinLabel.Text & "," & AvgLabel.Text & "," & SdLabel.Text & "," & CovLabel.Text & vbCrLf & vbCrLf
            Select Case My.Settings.SettingL
                Case 0
                    mData += "No" + vbTab + "Direction" + vbTab + "Force" + vbTab + "Unit" + vbTab + "P/F" & vbCrLf
                    dialog.FileName = "DataTable" & ".txt"
                    dialog.Title = "Save"
                Case 1
                    mData += "ลำดับ" + vbTab + "ทิศทาง" + vbTab + "แรง" + vbTab + "หน่วย" + vbTab + "ผ่าน/ไม่ผ่าน" & vbCrLf
                    dialog.FileName = "ข้อมูล.txt"
                    dialog.Title = "บันทึก"
                Case 2
                    mData += "番号" + vbTab + "測定方向" + vbTab + "測定値" + vbTab + "単位" + vbTab + "判定" & vbCrLf
                    dialog.FileName = "データ" & ".txt"
                    dialog.Title = "保存"
            End Select


            ' Rows are read in grid order, and every row in RowCount is written.
            For row = 0 To DataGridView1.RowCount - 1
                ' Cells 0 to 3 are joined with tabs, and a trailing tab always follows the fourth
                ' cell. An empty (Nothing) cell value becomes an empty field because & treats
                ' Nothing as an empty string.
                mData &= DataGridView1.Rows(row).Cells(0).Value & vbTab & DataGridView1.Rows(row).Cells(1).Value & vbTab & DataGridView1.Rows(row).Cells(2).Value & vbTab & DataGridView1.Rows(row).Cells(3).Value & vbTab
                Select Case My.Settings.SettingL
                    Case 0
                        ' A verdict is written only while ToolStripButton10 is enabled, meaning
                        ' the pass/fail function was switched on with ToolStripButton9. A row
                        ' whose DefaultCellStyle.BackColor is GreenYellow counts as a pass, and a
                        ' row of any other colour counts as a fail. For example, with the function
                        ' off, a row numbered 1 with force 12.5 ends in a tab followed by nothing
                        ' before the line break.
                        If ToolStripButton10.Enabled = True And DataGridView1.Rows(row).DefaultCellStyle.BackColor = Color.GreenYellow Then
                            mData += "Pass"
                        ElseIf ToolStripButton10.Enabled = True Then
                            mData += "Fail"
                        End If
                    Case 1
                        If ToolStripButton10.Enabled = True And DataGridView1.Rows(row).DefaultCellStyle.BackColor = Color.GreenYellow Then
                            mData += "ผ่าน"
                        ElseIf ToolStripButton10.Enabled = True Then
                            mData += "ไม่ผ่าน"
                        End If
                    Case 2
                        If ToolStripButton10.Enabled = True And DataGridView1.Rows(row).DefaultCellStyle.BackColor = Color.GreenYellow Then
                            mData += "OK"
                        ElseIf ToolStripButton10.Enabled = True Then
                            mData += "NG"
                        End If
                End Select
                ' Every row gets a CRLF line end, whether or not a verdict was appended.
                mData += vbCrLf
            Next


            If dialog.ShowDialog() <> DialogResult.OK Then
                Exit Sub
            End If


            'save
            Try
                Dim writetext As New System.IO.StreamWriter(dialog.FileName)
                writetext.Write(mData)
                writetext.Close()
            Catch ex As System.Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical, " ")
            End Try


        End If

    End Sub

    ''' <summary>
    ''' The menu item only forwards to the logger export.
    ''' </summary>
    Private Sub ExportDataLoggerToTextFileToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportDataLoggerToTextFileToolStripMenuItem1.Click
        ExportDataLoggerToText()
    End Sub

    ''' <summary>
    ''' The menu entry and the toolbar button below both run the same table export, so they produce
    ''' identical files.
    ''' </summary>
    Private Sub ExportDataTableToTextFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportDataTableToTextFileToolStripMenuItem.Click
        ExportDatatabletotext()
    End Sub

    Private Sub ToolStripButton8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton8.Click
        ExportDatatabletotext()
    End Sub

    ''' <summary>
    ''' Sets SettingL to 2 and rewrites every caption in Japanese. The captions that depend on state
    ''' read _autostopG, _direction, _ConnectStatus and SerialPort1.IsOpen at call time, so they
    ''' show the state as it is when the language is picked.
    ''' </summary>
    Sub JapaneseSetting()
        ' The index is stored before the captions change, so both exports use Japanese headers
        ' from this point on.
        My.Settings.SettingL = 2
        EnglishUnitedStatesToolStripMenuItem.Checked = False
        JapanToolStripMenuItem.Checked = True
        ไทยToolStripMenuItem.Checked = False

        FileToolStripMenuItem.Text = "ファイル"
        DeviceToolStripMenuItem.Text = "接続"
        ExportToolStripMenuItem1.Text = "保存"
        LaToolStripMenuItem.Text = "言語"

        ' The data tab caption is reset to a count of 0 here, whatever the grid currently holds.
        TabControl1.TabPages(0).Text = "グラフ"
        TabControl1.TabPages(1).Text = "データ(0)"


        NewToolStripMenuItem1.Text = "グラフ開始"
        If _autostopG Then
            AUTOSTOPb.Text = "自動停止：オン"
        Else
            AUTOSTOPb.Text = "自動停止：オフ"
        End If
        If _direction = 0 Then
            TensionToolStripMenuItem.Text = "引張（プル）"
        Else
            TensionToolStripMenuItem.Text = "圧縮（プッシュ）"
        End If
        ToolStripMenuItem2.Text = "記録表に追加"
        ToolStripMenuItem1.Text = "グラフを保存"
        ClearGraphToolStripMenuItem.Text = "グラフを消去"
        ToolStripMenuItem8.Text = "測定値をエクセル保存"
        ExportDataLoggerToTextFileToolStripMenuItem.Text = "測定値をテキスト保存"

        If _direction = 0 Then
            ' Chart series names are used as legend text. The chart's series collection rejects
            ' two series with the same name, so each caption set must keep series 1 to 7 distinct.
            Chart1.Series(1).Name = "引張（プル）ピークホールド:"
        Else
            Chart1.Series(1).Name = "圧縮（プッシュ）ピークホールド:"
        End If
        Chart1.Series(2).Name = "経過時間："
        Chart1.Series(3).Name = "リアルタイム測定値:"
        ' The logged-count legend entry is reset to show zero items.
        Chart1.Series(4).Name = "記録測定値： 0 個"

        ' A _ConnectStatus of 1 shows model, capacity and serial number. The model and capacity
        ' are joined with no separator, so model X and capacity 500 display as X500.
        If _ConnectStatus = 1 Then
            Chart1.Series(5).Name = "接続 : " & _Model & _Capacity
            Chart1.Series(6).Name = "レンジ（最大荷重） : " & _Capacity & " N"
            Chart1.Series(7).Name = "シリアル番号 : " & _SN
        Else
            Chart1.Series(5).Name = "接続: -"
            Chart1.Series(6).Name = "レンジ（最大荷重: -"
            Chart1.Series(7).Name = "シリアル番号: -"
        End If

        NewToolStripMenuItem.Text = "新規"
        OpenToolStripMenuItem.Text = "開く"
        SaveToolStripMenuItem.Text = "保存"
        PrintToolStripMenuItem.Text = "印刷"
        ExitToolStripMenuItem.Text = "終了"
        ' The connect item's caption follows whether SerialPort1 is actually open, not
        ' _ConnectStatus.
        If SerialPort1.IsOpen Then
            ConnectToolStripMenuItem.Text = "**切断**"
        Else
            ConnectToolStripMenuItem.Text = ">>接続<<"
        End If

        ToolStripMenuItem11.Text = "記録表"
        ExportDataTableToExcellToolStripMenuItem.Text = "> 記録表をエクセル保存"
        ExportDataTableToTextFileToolStripMenuItem.Text = "> 記録表をテキスト保存"

        GraphToolStripMenuItem1.Text = "測定値"
        ExportDataLoggerToExcellToolStripMenuItem.Text = "> 測定値をエクセル保存"
        ExportDataLoggerToTextFileToolStripMenuItem1.Text = "> 測定値をテキスト保存"
        SavePictureToolStripMenuItem.Text = "> グラフを保存"
        DataGridView1.Columns(0).HeaderText = "番号"
        DataGridView1.Columns(1).HeaderText = "測定方向"
        DataGridView1.Columns(2).HeaderText = "測定値"
        DataGridView1.Columns(3).HeaderText = "単位"
        ToolStripLabel8.Text = "編集"
        ToolStripButton1.Text = "直前測定値を削除"
        ToolStripButton2.Text = "全測定値を削除"
        ToolStripButton6.Text = "メモリからダウンロード"
        ToolStripButton7.Text = "プリントからダウンロード"
        ToolStripButton3.Text = "記録表をエクセル保存"
        ToolStripButton8.Text = "記録表をテキスト保存"

        ToolStripLabel2.Text = "判定"
        ToolStripButton9.Text = "オン"
        ToolStripButton10.Text = "オフ"
        ToolStripLabel3.Text = "上限値"
        ToolStripLabel9.Text = "下限値"

        EditToolStripMenuItem.Text = "編集"
        AutoToolStripMenuItem1.Text = "オート"
        ScaleToolStripMenuItem.Text = "グラフスケール"
        FixToolStripMenuItem.Text = "フィックススケール"
        GroupBox1.Text = "グラフスケール"
        Button1.Text = "保存"
        Button2.Text = "キャンセル"

    End Sub

    ''' <summary>
    ''' Stores 1 in SettingL and sets Thai captions for the same menus, tabs, legend entries, grid
    ''' headers and toolbar items. It does not assign the edit, scale, GroupBox1 or Button1/Button2
    ''' captions, so those keep whatever text they last had.
    ''' </summary>
    Sub ThaiSetting()
        My.Settings.SettingL = 1
        EnglishUnitedStatesToolStripMenuItem.Checked = False
        JapanToolStripMenuItem.Checked = False
        ไทยToolStripMenuItem.Checked = True

        FileToolStripMenuItem.Text = "แฟ้ม"
        DeviceToolStripMenuItem.Text = "อุปกรณ์"
        ExportToolStripMenuItem1.Text = "เครื่องมือ"
        LaToolStripMenuItem.Text = "ภาษา"

        TabControl1.TabPages(0).Text = "กราฟ"
        TabControl1.TabPages(1).Text = "ตาราง ข้อมูล(0)"

        NewToolStripMenuItem1.Text = "เริ่มทดสอบ"
        If _autostopG Then
            AUTOSTOPb.Text = "หยุดอัตโนมัติ : เปิด"
        Else
            AUTOSTOPb.Text = "หยุดอัตโนมัติ : ปิด"
        End If
        If _direction = 0 Then
            TensionToolStripMenuItem.Text = "ทิศทาง : วัดแรงดึง"
        Else
            TensionToolStripMenuItem.Text = "ทิศทาง : วัดแรงกด"
        End If

        ToolStripMenuItem2.Text = "เพิ่มไปตาราง"
        ToolStripMenuItem1.Text = "บันทึกภาพ"
        ClearGraphToolStripMenuItem.Text = "ล้างข้อมูล"
        ToolStripMenuItem8.Text = "ส่งฐานข้อมูลไป Excel"
        ExportDataLoggerToTextFileToolStripMenuItem.Text = "ส่งฐานข้อมูลไป Text File"

        If _direction = 0 Then
            Chart1.Series(1).Name = "แรงดึงสูงสุด:"
        Else
            Chart1.Series(1).Name = "แรงกดสูงสุด:"
        End If
        Chart1.Series(2).Name = "ระยะเวลาทั้งหมด:"
        Chart1.Series(3).Name = "แรงที่วัดได้:"
        Chart1.Series(4).Name = "ชุดข้อมูลที่วัดได้: 0 ชุด"


        ' The connected state is tested through _ConnectStatus here as well, while the connect
        ' menu caption below again follows SerialPort1.IsOpen.
        If _ConnectStatus = 1 Then
            Chart1.Series(5).Name = "สถานะการเชื่อมต่อ : " & _Model & _Capacity
            Chart1.Series(6).Name = "ความสามารถรับแรง : " & _Capacity & " N"
            Chart1.Series(7).Name = "เลขประจำเครื่อง : " & _SN
        Else
            Chart1.Series(5).Name = "สถานะการเชื่อมต่อ: -"
            Chart1.Series(6).Name = "ความสามารถรับแรง: -"
            Chart1.Series(7).Name = "เลขประจำเครื่อง: -"
        End If


        NewToolStripMenuItem.Text = "เริ่มใหม่"
        OpenToolStripMenuItem.Text = "เปิด"
        SaveToolStripMenuItem.Text = "บันทึก"
        PrintToolStripMenuItem.Text = "พิมพ์เอกสาร"
        ExitToolStripMenuItem.Text = "ออก"

        If SerialPort1.IsOpen Then
            ConnectToolStripMenuItem.Text = "หยุดเชื่อมต่อ"
        Else
            ConnectToolStripMenuItem.Text = ">>เชื่อมต่อ<<"
        End If

        ToolStripMenuItem11.Text = "ตารางข้อมูล"
        ExportDataTableToExcellToolStripMenuItem.Text = "> ส่งตารางข้อมูลไปยัง Excel"
        ExportDataTableToTextFileToolStripMenuItem.Text = "> ส่งตารางข้อมูลไปยัง Text File"

        GraphToolStripMenuItem1.Text = "ฐานข้อมูล"
        ExportDataLoggerToExcellToolStripMenuItem.Text = "> ส่งฐานข้อมูลไปยัง Excel"
        ExportDataLoggerToTextFileToolStripMenuItem1.Text = "> ส่งฐานข้อมูลไปยัง Text File"
        SavePictureToolStripMenuItem.Text = "> บันทึกภาพ"

        DataGridView1.Columns(0).HeaderText = "ลำดับ"
        DataGridView1.Columns(1).HeaderText = "ทิศทาง"
        DataGridView1.Columns(2).HeaderText = "แรง"
        DataGridView1.Columns(3).HeaderText = "หน่วย"
        ToolStripLabel8.Text = "เครื่องมือ"
        ToolStripButton1.Text = "ลบข้อมูลล่าสุด"
        ToolStripButton2.Text = "ลบทั้งหมด"
        ToolStripButton6.Text = "ดึงข้อมูลจากหน่วยความจำ"
        ToolStripButton7.Text = "รอรับข้อมูลจากการกด 'Print'"
        ToolStripButton3.Text = "ส่งตารางข้อมูลไปยัง Excel"
        ToolStripButton8.Text = "ส่งตารางข้อมูลไปยัง Text File"
        ToolStripLabel2.Text = "ตรวจสอบมาตราฐาน"
        ToolStripButton9.Text = "เปิด"
        ToolStripButton10.Text = "ปิด"
        ToolStripLabel3.Text = "สูงกว่า>"
        ToolStripLabel9.Text = "ต่ำกว่า<"

    End Sub

    ''' <summary>
    ''' Stores 0 in SettingL and sets English captions, including the scale panel texts. Like the
    ''' other two routines, it reads the current direction, auto-stop, connection and port state.
    ''' </summary>
    Sub EnglishSetting()
        My.Settings.SettingL = 0
        EnglishUnitedStatesToolStripMenuItem.Checked = True
        JapanToolStripMenuItem.Checked = False
        ไทยToolStripMenuItem.Checked = False

        FileToolStripMenuItem.Text = "File"
        DeviceToolStripMenuItem.Text = "Device"
        ExportToolStripMenuItem1.Text = "Tools"
        LaToolStripMenuItem.Text = "Language"

        TabControl1.TabPages(0).Text = "Graph"
        TabControl1.TabPages(1).Text = "Data(0)"

        NewToolStripMenuItem1.Text = "START Plot Graph"
        If _autostopG Then
            AUTOSTOPb.Text = "AUTO STOP : ON"
        Else
            AUTOSTOPb.Text = "AUTO STOP : OFF"
        End If
        If _direction = 0 Then
            TensionToolStripMenuItem.Text = "Direction : Tension"
        Else
            TensionToolStripMenuItem.Text = "Direction : Compression"
        End If

        ToolStripMenuItem2.Text = "Add To Table"
        ToolStripMenuItem1.Text = "Save Picture"
        ClearGraphToolStripMenuItem.Text = "Clear Graph"
        ToolStripMenuItem8.Text = "Export Data Logger To Excel"
        ExportDataLoggerToTextFileToolStripMenuItem.Text = "Export Data Logger To Text File"

        If _direction = 0 Then
            Chart1.Series(1).Name = "Peak Tension : "
        Else
            Chart1.Series(1).Name = "Peak Compression : "
        End If
        Chart1.Series(2).Name = "All Time : "
        Chart1.Series(3).Name = "Real-Time Data : "
        Chart1.Series(4).Name = "Data Logger : 0 set"

        If _ConnectStatus = 1 Then
            Chart1.Series(5).Name = "Connection : " & _Model & _Capacity
            Chart1.Series(6).Name = "Capacity : " & _Capacity & " N"
            Chart1.Series(7).Name = "S/N : " & _SN
        Else
            ' When not connected, the English connection caption spells out the state, while the
            ' Japanese and Thai versions show a dash.
            Chart1.Series(5).Name = "Connection : Not Connect"
            Chart1.Series(6).Name = "Capacity : -"
            Chart1.Series(7).Name = "S/N : -"
        End If

        NewToolStripMenuItem.Text = "New"
        OpenToolStripMenuItem.Text = "Open"
        SaveToolStripMenuItem.Text = "Save"
        PrintToolStripMenuItem.Text = "Print"
        ExitToolStripMenuItem.Text = "Exit"
        If SerialPort1.IsOpen Then
            ConnectToolStripMenuItem.Text = "Disconnect"
        Else
            ConnectToolStripMenuItem.Text = ">>Connect<<"
        End If

        ToolStripMenuItem11.Text = "Data Table"
        ExportDataTableToExcellToolStripMenuItem.Text = "> Export Data Table To Excel"
        ExportDataTableToTextFileToolStripMenuItem.Text = "> Export Data Table To Text File"

        GraphToolStripMenuItem1.Text = "Data Logger"
        ExportDataLoggerToExcellToolStripMenuItem.Text = "> Export Data Logger To Excel"
        ExportDataLoggerToTextFileToolStripMenuItem1.Text = "> Export Data Logger To Text File"
        SavePictureToolStripMenuItem.Text = "> Save Picture"
        DataGridView1.Columns(0).HeaderText = "No"
        DataGridView1.Columns(1).HeaderText = "Direction"
        DataGridView1.Columns(2).HeaderText = "Force"
        DataGridView1.Columns(3).HeaderText = "Unit"
        ToolStripLabel8.Text = "Tools"
        ToolStripButton1.Text = "Delete Last"
        ToolStripButton2.Text = "Delete All"
        ToolStripButton6.Text = "Download From Memory"
        ToolStripButton7.Text = "Receive From 'Print' Button"
        ToolStripButton3.Text = "Export Data Table To Excel"
        ToolStripButton8.Text = "Export Data Table To Text File"

        ToolStripLabel2.Text = "PassFail Function"
        ToolStripButton9.Text = "ON"
        ToolStripButton10.Text = "OFF"
        ToolStripLabel3.Text = "Upper>"
        ToolStripLabel9.Text = "Lower<"


        EditToolStripMenuItem.Text = "Edit"
        AutoToolStripMenuItem1.Text = "Auto"
        ScaleToolStripMenuItem.Text = "Graph Scale"
        FixToolStripMenuItem.Text = "Fix Scale"
        GroupBox1.Text = "Force Scale"
        Button1.Text = "Save"
        Button2.Text = "Cancal"

    End Sub

    ''' <summary>
    ''' The labels are set first and NewData runs afterwards.
    ''' </summary>
    Private Sub EnglishUnitedStatesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EnglishUnitedStatesToolStripMenuItem.Click
        EnglishSetting()
        NewData()
    End Sub

    ''' <summary>
    ''' Same order as the English handler: captions are set first, then NewData runs.
    ''' </summary>
    Private Sub JapanToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles JapanToolStripMenuItem.Click
        JapaneseSetting()
        NewData()
    End Sub

    ''' <summary>
    ''' Thai variant of the same two-step sequence.
    ''' </summary>
    Private Sub ไทยToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ไทยToolStripMenuItem.Click
        ThaiSetting()
        NewData()
    End Sub

    ''' <summary>
    ''' Turns pass/fail on. Enabling ToolStripButton10 is the flag the table export checks; it also
    ''' shows labels 5 to 7 and enables the limit boxes ToolStripTextBox5 and ToolStripTextBox7.
    ''' </summary>
    Private Sub ToolStripButton9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton9.Click
        ToolStripButton10.Enabled = True
        ToolStripButton9.Enabled = False
        ToolStripLabel3.Enabled = True
        ToolStripLabel5.Visible = True
        ToolStripLabel6.Visible = True
        ToolStripLabel7.Visible = True
        ToolStripTextBox5.Enabled = True
        ToolStripTextBox7.Enabled = True
    End Sub

    ''' <summary>
    ''' Turns pass/fail off by undoing every change the ON button makes, so the table export stops
    ''' writing verdicts.
    ''' </summary>
    Private Sub ToolStripButton10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton10.Click
        ToolStripButton10.Enabled = False
        ToolStripButton9.Enabled = True
        ToolStripLabel3.Enabled = False
        ToolStripLabel5.Visible = False
        ToolStripLabel6.Visible = False
        ToolStripLabel7.Visible = False
        ToolStripTextBox5.Enabled = False
        ToolStripTextBox7.Enabled = False
    End Sub

    ''' <summary>
    ''' Checks the box content with CDbl, which uses the current culture's number format. On
    ''' failure, including an empty box, the text is set to "0". That raises TextChanged again, the
    ''' nested call parses 0 and paints the box white, and then the outer catch paints it yellow, so
    ''' the box ends up yellow showing 0.
    ''' </summary>
    Private Sub ToolStripTextBox5_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripTextBox5.TextChanged
        Try
            Dim a As Object = CDbl(ToolStripTextBox5.Text)
            ToolStripTextBox5.BackColor = Color.White

        Catch ex As Exception
            ToolStripTextBox5.Text = "0"
            ToolStripTextBox5.BackColor = Color.Yellow
        End Try

    End Sub


    ''' <summary>
    ''' Same validation as ToolStripTextBox5, applied to the other limit box, with the same reset to
    ''' "0" and yellow marking.
    ''' </summary>
    Private Sub ToolStripTextBox7_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripTextBox7.TextChanged
        Try
            Dim a As Object = CDbl(ToolStripTextBox7.Text)
            ToolStripTextBox7.BackColor = Color.White

        Catch ex As Exception
            ToolStripTextBox7.Text = "0"
            ToolStripTextBox7.BackColor = Color.Yellow
        End Try
    End Sub

    ''' <summary>
    ''' The string "NaN" converts to Double.NaN, which the chart treats as an automatic axis limit.
    ''' A ScaleGraph of 0 is the value the fixed-scale path also treats as automatic.
    ''' </summary>
    Private Sub AutoToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutoToolStripMenuItem1.Click
        Chart1.ChartAreas(0).AxisY.Maximum = "NaN"
        Chart1.ChartAreas(0).AxisY.Minimum = "NaN"
        FixToolStripMenuItem.Checked = False
        AutoToolStripMenuItem1.Checked = True
        My.Settings.ScaleGraph = 0
    End Sub

    ''' <summary>
    ''' Opens the scale panel and disables GroupBox3 while it is shown. Only Button1 (after a valid
    ''' value) or Button2 closes the panel again.
    ''' </summary>
    Private Sub FixToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FixToolStripMenuItem.Click
        GroupBox3.Enabled = False
        GroupBox1.Visible = True
        TextBox2.Select()
    End Sub

    ''' <summary>
    ''' Applies the typed scale. An empty box does nothing and leaves the panel open. Text that
    ''' cannot convert to Double makes the box yellow and also leaves the panel open.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim a As Object

        TextBox2.BackColor = Color.White

        a = TextBox2.Text
        If a = "" Then
        Else

            Try
                ' Converting the Object to Double throws for non-numeric text, which sends control
                ' to the catch that marks the box yellow.
                Dim x As Double = a
                ' A value of 0 is stored and both limits are set to automatic, yet the Fix item is
                ' still checked.
                If x = 0 Then
                    My.Settings.ScaleGraph = x
                    FixToolStripMenuItem.Checked = True
                    AutoToolStripMenuItem1.Checked = False
                    Chart1.ChartAreas(0).AxisY.Maximum = "NaN"
                    Chart1.ChartAreas(0).AxisY.Minimum = "NaN"
                Else

                    My.Settings.ScaleGraph = x
                    FixToolStripMenuItem.Checked = True
                    AutoToolStripMenuItem1.Checked = False
                    ' Both limits are reset before one is fixed, so switching direction leaves no
                    ' old bound behind.
                    Chart1.ChartAreas(0).AxisY.Maximum = "NaN"
                    Chart1.ChartAreas(0).AxisY.Minimum = "NaN"
                    ' Only one end of the axis is fixed, and the other stays automatic. For
                    ' example, 50 with _direction 0 gives a maximum of 50; with any other
                    ' direction it gives a minimum of -50.
                    If _direction = 0 Then
                        Chart1.ChartAreas(0).AxisY.Maximum = My.Settings.ScaleGraph
                    Else
                        Chart1.ChartAreas(0).AxisY.Minimum = -My.Settings.ScaleGraph
                    End If
                End If

                ' The panel closes and GroupBox3 is re-enabled only after the value is applied
                ' without an error.
                GroupBox3.Enabled = True
                GroupBox1.Visible = False
            Catch ex As Exception
                TextBox2.BackColor = Color.Yellow
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Closes the scale panel without changing ScaleGraph, the axis limits or the checked menu
    ''' items.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        GroupBox3.Enabled = True
        GroupBox1.Visible = False
        TextBox2.Select()
    End Sub
End Class
