<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents Column3 As DataGridViewTextBoxColumn
    Friend WithEvents Column4 As DataGridViewTextBoxColumn
    Friend WithEvents ToolStripMenuItem7 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As ToolStripMenuItem
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents MaxLabel As ToolStripStatusLabel
    Friend WithEvents ToolStripSeparator10 As ToolStripSeparator
    Friend WithEvents MinLabel As ToolStripStatusLabel
    Friend WithEvents AvgLabel As ToolStripStatusLabel
    Friend WithEvents ToolStripSeparator12 As ToolStripSeparator
    Friend WithEvents SdLabel As ToolStripStatusLabel
    Friend WithEvents ToolStripSeparator13 As ToolStripSeparator
    Friend WithEvents CovLabel As ToolStripStatusLabel
    Friend WithEvents ToolStripSeparator14 As ToolStripSeparator
    Friend WithEvents ExportToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ExportDataTableToExcellToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ExportDataLoggerToExcellToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SavePictureToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents Chart1 As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents ToolStripButton3 As ToolStripButton
    Friend WithEvents ToolStripSeparator15 As ToolStripSeparator
    Friend WithEvents AUTOSTOPb As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As ToolStripMenuItem
    Friend WithEvents ExportDataLoggerToTextFileToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents GraphToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem10 As ToolStripMenuItem
    Friend WithEvents ExportDataLoggerToTextFileToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem11 As ToolStripMenuItem
    Friend WithEvents ExportDataTableToTextFileToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripButton8 As ToolStripButton
    Friend WithEvents LaToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EnglishUnitedStatesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ไทยToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents JapanToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator16 As ToolStripSeparator
    Friend WithEvents ToolStripLabel1 As ToolStripLabel
    Friend WithEvents ToolStripLabel5 As ToolStripLabel
    Friend WithEvents ToolStripLabel6 As ToolStripLabel
    Friend WithEvents ToolStripLabel7 As ToolStripLabel
    Friend WithEvents ToolStripSeparator21 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator20 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator28 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator30 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator31 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator32 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator17 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator39 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator40 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator54 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator62 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator11 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator23 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator19 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator26 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator27 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator36 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator37 As ToolStripSeparator
    Friend WithEvents Column1 As DataGridViewTextBoxColumn
    Friend WithEvents Column2 As DataGridViewTextBoxColumn
    Friend WithEvents Timer1 As Timer
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents MenuStrip2 As MenuStrip
    Friend WithEvents FileToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents NewToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents OpenToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SaveToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PrintToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DeviceToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ConnectToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PassFailFunctionToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RightMenuToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents ToolStripLabel8 As ToolStripLabel
    Friend WithEvents ToolStripButton1 As ToolStripButton
    Friend WithEvents ToolStripButton2 As ToolStripButton
    Friend WithEvents ToolStripButton7 As ToolStripButton
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents GroupBox3 As GroupBox

    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim ChartArea1 As New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend1 As New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series1 As New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series2 As New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series3 As New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series4 As New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series5 As New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series6 As New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series7 As New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series8 As New System.Windows.Forms.DataVisualization.Charting.Series()
        Me.Timer1 = New Timer(Me.components)
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.MenuStrip1 = New MenuStrip()
        Me.FileToolStripMenuItem = New ToolStripMenuItem()
        Me.NewToolStripMenuItem = New ToolStripMenuItem()
        Me.OpenToolStripMenuItem = New ToolStripMenuItem()
        Me.SaveToolStripMenuItem = New ToolStripMenuItem()
        Me.PrintToolStripMenuItem = New ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New ToolStripMenuItem()
        Me.DeviceToolStripMenuItem = New ToolStripMenuItem()
        Me.ConnectToolStripMenuItem = New ToolStripMenuItem()
        Me.ExportToolStripMenuItem1 = New ToolStripMenuItem()
        Me.ToolStripMenuItem11 = New ToolStripMenuItem()
        Me.ExportDataTableToExcellToolStripMenuItem = New ToolStripMenuItem()
        Me.ExportDataTableToTextFileToolStripMenuItem = New ToolStripMenuItem()
        Me.GraphToolStripMenuItem1 = New ToolStripMenuItem()
        Me.ExportDataLoggerToExcellToolStripMenuItem = New ToolStripMenuItem()
        Me.ExportDataLoggerToTextFileToolStripMenuItem1 = New ToolStripMenuItem()
        Me.SavePictureToolStripMenuItem = New ToolStripMenuItem()
        Me.EditToolStripMenuItem = New ToolStripMenuItem()
        Me.ScaleToolStripMenuItem = New ToolStripMenuItem()
        Me.AutoToolStripMenuItem1 = New ToolStripMenuItem()
        Me.FixToolStripMenuItem = New ToolStripMenuItem()
        Me.ToolsToolStripMenuItem = New ToolStripMenuItem()
        Me.PassFailFunctionToolStripMenuItem = New ToolStripMenuItem()
        Me.RightMenuToolStripMenuItem = New ToolStripMenuItem()
        Me.LaToolStripMenuItem = New ToolStripMenuItem()
        Me.EnglishUnitedStatesToolStripMenuItem = New ToolStripMenuItem()
        Me.ไทยToolStripMenuItem = New ToolStripMenuItem()
        Me.JapanToolStripMenuItem = New ToolStripMenuItem()
        Me.MenuStrip2 = New MenuStrip()
        Me.NewToolStripMenuItem1 = New ToolStripMenuItem()
        Me.TensionToolStripMenuItem = New ToolStripMenuItem()
        Me.AUTOSTOPb = New ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New ToolStripMenuItem()
        Me.ClearGraphToolStripMenuItem = New ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New ToolStripMenuItem()
        Me.ExportDataLoggerToTextFileToolStripMenuItem = New ToolStripMenuItem()
        Me.TabControl1 = New TabControl()
        Me.TabPage1 = New TabPage()
        Me.Chart1 = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.TabPage2 = New TabPage()
        Me.DataGridView1 = New DataGridView()
        Me.Column1 = New DataGridViewTextBoxColumn()
        Me.Column2 = New DataGridViewTextBoxColumn()
        Me.Column3 = New DataGridViewTextBoxColumn()
        Me.Column4 = New DataGridViewTextBoxColumn()
        Me.ToolStrip1 = New ToolStrip()
        Me.ToolStripLabel8 = New ToolStripLabel()
        Me.ToolStripButton1 = New ToolStripButton()
        Me.ToolStripButton2 = New ToolStripButton()
        Me.ToolStripButton6 = New ToolStripButton()
        Me.ToolStripButton7 = New ToolStripButton()
        Me.ToolStripButton3 = New ToolStripButton()
        Me.ToolStripButton8 = New ToolStripButton()
        Me.ToolStripLabel1 = New ToolStripLabel()
        Me.ToolStripLabel2 = New ToolStripLabel()
        Me.ToolStripButton9 = New ToolStripButton()
        Me.ToolStripButton10 = New ToolStripButton()
        Me.ToolStripLabel3 = New ToolStripLabel()
        Me.ToolStripTextBox5 = New ToolStripTextBox()
        Me.ToolStripLabel9 = New ToolStripLabel()
        Me.ToolStripTextBox7 = New ToolStripTextBox()
        Me.ToolStripLabel5 = New ToolStripLabel()
        Me.ToolStripLabel6 = New ToolStripLabel()
        Me.ToolStripLabel7 = New ToolStripLabel()
        Me.StatusStrip1 = New StatusStrip()
        Me.MaxLabel = New ToolStripStatusLabel()
        Me.MinLabel = New ToolStripStatusLabel()
        Me.AvgLabel = New ToolStripStatusLabel()
        Me.SdLabel = New ToolStripStatusLabel()
        Me.CovLabel = New ToolStripStatusLabel()
        Me.Label3 = New Label()
        Me.Label4 = New Label()
        Me.Label5 = New Label()
        Me.GroupBox1 = New GroupBox()
        Me.TextBox2 = New TextBox()
        Me.Button1 = New Button()
        Me.Button2 = New Button()
        Me.GroupBox3 = New GroupBox()
        '
        'Timer1
        '
        Me.Timer1.Interval = 500
        '
        'SerialPort1
        '
        Me.SerialPort1.ReadTimeout = 1000
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New ToolStripItem() {Me.FileToolStripMenuItem, Me.DeviceToolStripMenuItem, Me.ExportToolStripMenuItem1, Me.EditToolStripMenuItem, Me.LaToolStripMenuItem})
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {Me.NewToolStripMenuItem, Me.OpenToolStripMenuItem, Me.SaveToolStripMenuItem, Me.PrintToolStripMenuItem, Me.ExitToolStripMenuItem})
        Me.DeviceToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {Me.ConnectToolStripMenuItem})
        Me.ExportToolStripMenuItem1.DropDownItems.AddRange(New ToolStripItem() {Me.ToolStripMenuItem11, Me.GraphToolStripMenuItem1})
        Me.ToolStripMenuItem11.DropDownItems.AddRange(New ToolStripItem() {Me.ExportDataTableToExcellToolStripMenuItem, Me.ExportDataTableToTextFileToolStripMenuItem})
        Me.GraphToolStripMenuItem1.DropDownItems.AddRange(New ToolStripItem() {Me.ExportDataLoggerToExcellToolStripMenuItem, Me.ExportDataLoggerToTextFileToolStripMenuItem1, Me.SavePictureToolStripMenuItem})
        Me.EditToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {Me.ScaleToolStripMenuItem, Me.ToolsToolStripMenuItem, Me.PassFailFunctionToolStripMenuItem, Me.RightMenuToolStripMenuItem})
        Me.EditToolStripMenuItem.Text = "Edit"
        Me.ScaleToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {Me.AutoToolStripMenuItem1, Me.FixToolStripMenuItem})
        Me.ScaleToolStripMenuItem.Text = "Graph Scale"
        Me.AutoToolStripMenuItem1.Text = "Auto"
        Me.FixToolStripMenuItem.Text = "Fix Scale"
        Me.ToolsToolStripMenuItem.Checked = True
        Me.ToolsToolStripMenuItem.Text = "Tools"
        Me.PassFailFunctionToolStripMenuItem.Text = "PassFailFunction"
        Me.RightMenuToolStripMenuItem.Text = "RightMenu"
        Me.LaToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {Me.EnglishUnitedStatesToolStripMenuItem, Me.ไทยToolStripMenuItem, Me.JapanToolStripMenuItem})
        Me.EnglishUnitedStatesToolStripMenuItem.Text = "English"
        Me.ไทยToolStripMenuItem.Text = "ไทย"
        Me.JapanToolStripMenuItem.Text = "Japan"
        '
        'MenuStrip2
        '
        Me.MenuStrip2.Enabled = False
        Me.MenuStrip2.LayoutStyle = ToolStripLayoutStyle.Flow
        Me.MenuStrip2.Items.AddRange(New ToolStripItem() {Me.NewToolStripMenuItem1, Me.TensionToolStripMenuItem, Me.AUTOSTOPb, Me.ToolStripMenuItem2, Me.ToolStripMenuItem1, Me.ClearGraphToolStripMenuItem, Me.ToolStripMenuItem8, Me.ExportDataLoggerToTextFileToolStripMenuItem})
        Me.NewToolStripMenuItem1.BackColor = Color.GreenYellow
        '
        'Chart1
        '
        ChartArea1.Name = "ChartArea1"
        Me.Chart1.ChartAreas.Add(ChartArea1)
        Legend1.Name = "Legend1"
        Me.Chart1.Legends.Add(Legend1)
        Series1.ChartArea = "ChartArea1"
        Series1.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series1.Legend = "Legend1"
        Series1.Name = "Series1"
        Me.Chart1.Series.Add(Series1)
        Series2.ChartArea = "ChartArea1"
        Series2.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series2.Legend = "Legend1"
        Series2.Name = "Series2"
        Me.Chart1.Series.Add(Series2)
        Series3.ChartArea = "ChartArea1"
        Series3.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series3.Legend = "Legend1"
        Series3.Name = "Series3"
        Me.Chart1.Series.Add(Series3)
        Series4.ChartArea = "ChartArea1"
        Series4.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series4.Legend = "Legend1"
        Series4.Name = "Series4"
        Me.Chart1.Series.Add(Series4)
        Series5.ChartArea = "ChartArea1"
        Series5.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series5.Legend = "Legend1"
        Series5.Name = "Series5"
        Me.Chart1.Series.Add(Series5)
        Series6.ChartArea = "ChartArea1"
        Series6.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series6.Legend = "Legend1"
        Series6.Name = "Series6"
        Me.Chart1.Series.Add(Series6)
        Series7.ChartArea = "ChartArea1"
        Series7.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series7.Legend = "Legend1"
        Series7.Name = "Series7"
        Me.Chart1.Series.Add(Series7)
        Series8.ChartArea = "ChartArea1"
        Series8.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series8.Legend = "Legend1"
        Series8.Name = "Series8"
        Me.Chart1.Series.Add(Series8)
        Me.Chart1.Dock = DockStyle.Fill
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New Point(6, 88)
        Me.TabControl1.Size = New Size(988, 560)
        Me.TabControl1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.TabPage1.Controls.Add(Me.Chart1)
        Me.TabPage1.Text = "Graph"
        Me.TabPage2.Controls.Add(Me.DataGridView1)
        Me.TabPage2.Controls.Add(Me.ToolStrip1)
        Me.TabPage2.Text = "Data(0)"
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.Columns.AddRange(New DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4})
        Me.DataGridView1.Dock = DockStyle.Fill
        Me.Column1.HeaderText = "No"
        Me.Column2.HeaderText = "Direction"
        Me.Column3.HeaderText = "Force"
        Me.Column4.HeaderText = "Unit"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.LayoutStyle = ToolStripLayoutStyle.Flow
        Me.ToolStrip1.Items.AddRange(New ToolStripItem() {Me.ToolStripLabel8, Me.ToolStripButton1, Me.ToolStripButton2, Me.ToolStripButton6, Me.ToolStripButton7, Me.ToolStripButton3, Me.ToolStripButton8, Me.ToolStripLabel1, Me.ToolStripLabel2, Me.ToolStripButton9, Me.ToolStripButton10, Me.ToolStripLabel3, Me.ToolStripTextBox5, Me.ToolStripLabel9, Me.ToolStripTextBox7, Me.ToolStripLabel5, Me.ToolStripLabel6, Me.ToolStripLabel7})
        Me.ToolStripButton6.Enabled = False
        Me.ToolStripButton7.Enabled = False
        Me.ToolStripButton10.Enabled = False
        Me.ToolStripLabel3.Enabled = False
        Me.ToolStripTextBox5.Enabled = False
        Me.ToolStripTextBox5.Text = "0"
        Me.ToolStripTextBox5.BackColor = Color.White
        Me.ToolStripTextBox5.AutoSize = False
        Me.ToolStripTextBox5.Size = New Size(50, 25)
        Me.ToolStripTextBox7.Enabled = False
        Me.ToolStripTextBox7.Text = "0"
        Me.ToolStripTextBox7.BackColor = Color.White
        Me.ToolStripTextBox7.AutoSize = False
        Me.ToolStripTextBox7.Size = New Size(50, 25)
        Me.ToolStripLabel5.Visible = False
        Me.ToolStripLabel6.Visible = False
        Me.ToolStripLabel7.Visible = False
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New ToolStripItem() {Me.MaxLabel, Me.MinLabel, Me.AvgLabel, Me.SdLabel, Me.CovLabel})
        '
        'Label3
        '
        Me.Label3.Location = New Point(560, 68)
        Me.Label3.Size = New Size(60, 20)
        Me.Label3.Text = "N"
        '
        'Label4
        '
        Me.Label4.Location = New Point(12, 68)
        Me.Label4.Size = New Size(260, 20)
        Me.Label4.Text = "Disconnect"
        '
        'Label5
        '
        Me.Label5.Location = New Point(290, 68)
        Me.Label5.Size = New Size(260, 20)
        Me.Label5.Text = "SNxxxxxxxx"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TextBox2)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.Button2)
        Me.GroupBox1.Location = New Point(370, 250)
        Me.GroupBox1.Size = New Size(260, 90)
        Me.GroupBox1.Visible = False
        Me.GroupBox1.Text = "Force Scale"
        Me.TextBox2.Location = New Point(15, 25)
        Me.TextBox2.Size = New Size(230, 20)
        Me.Button1.Location = New Point(15, 55)
        Me.Button1.Size = New Size(110, 26)
        Me.Button1.Text = "Save"
        Me.Button2.Location = New Point(135, 55)
        Me.Button2.Size = New Size(110, 26)
        Me.Button2.Text = "Cancal"
        '
        'GroupBox3
        '
        Me.GroupBox3.Size = New Size(1000, 654)
        Me.GroupBox3.Controls.Add(Me.TabControl1)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.MenuStrip2)
        Me.GroupBox3.Dock = DockStyle.Fill
        '
        'Form1
        '
        Me.ClientSize = New Size(1000, 700)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Text = "ValsaRa"
    End Sub

End Class
