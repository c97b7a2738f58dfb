' Stand-in for the Windows chart control (System.Windows.Forms.DataVisualization.Charting), whose
' Mono version is not implemented. Off Windows the program builds against this file instead. It
' keeps only the members that Form1 and its designer code call, under the real control's names,
' and draws series 0 as a line, every series name in the legend, and the labels and markers that
' are set on points.
Namespace Global.System.Windows.Forms.DataVisualization.Charting

    Public Enum SeriesChartType
        Line
    End Enum

    Public Enum ChartElementType
        [Nothing]
        PlottingArea
        DataPoint
        LegendArea
        LegendItem
    End Enum

    Public Class AxisScaleView
        Public Property Size As Double = Double.NaN
    End Class

    Public Class Axis
        Public Property Maximum As Double = Double.NaN
        Public Property Minimum As Double = Double.NaN
        Public ReadOnly Property ScaleView As New AxisScaleView
    End Class

    Public Class ChartArea
        Public Property Name As String
        Public ReadOnly Property AxisX As New Axis
        Public ReadOnly Property AxisY As New Axis
    End Class

    Public Class Legend
        Public Property Name As String
    End Class

    Public Class DataPoint
        Public Property XValue As Double
        Public Property YValues As Double()
        Public Property Label As String = ""
        Public Property IsValueShownAsLabel As Boolean
        Public Property MarkerSize As Integer
    End Class

    Public Class DataPointCollection
        Inherits Global.System.Collections.ObjectModel.Collection(Of DataPoint)

        Public Function AddXY(xValue As Object, yValue As Object) As Integer
            Add(New DataPoint With {.XValue = CDbl(xValue), .YValues = {CDbl(yValue)}})
            Return Count - 1
        End Function
    End Class

    Public Class Series
        Public Property Name As String
        Public Property ChartArea As String
        Public Property Legend As String
        Public Property ChartType As SeriesChartType
        Public ReadOnly Property Points As New DataPointCollection
    End Class

    Public Class HitTestResult
        Public Property ChartElementType As ChartElementType
        Public Property PointIndex As Integer = -1
    End Class

    Public Class Chart
        Inherits Control

        Private Const LegendWidth As Integer = 260
        Private Const Edge As Integer = 40
        Private Const LegendLine As Integer = 18
        ''' <summary>
        ''' Repaints every 100 ms because changing points raises no event in this stub; the real
        ''' control repaints itself when its data changes.
        ''' </summary>
        Private WithEvents RedrawTimer As New Timer With {.Interval = 100, .Enabled = True}

        Public ReadOnly Property ChartAreas As New Global.System.Collections.ObjectModel.Collection(Of ChartArea)
        Public ReadOnly Property Legends As New Global.System.Collections.ObjectModel.Collection(Of Legend)
        Public ReadOnly Property Series As New Global.System.Collections.ObjectModel.Collection(Of Series)

        Public Sub New()
            DoubleBuffered = True
            BackColor = Color.White
        End Sub

        Private Sub RedrawTimer_Tick(sender As Object, e As EventArgs) Handles RedrawTimer.Tick
            Invalidate()
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then RedrawTimer.Dispose()
            MyBase.Dispose(disposing)
        End Sub

        Private ReadOnly Property PlotArea As Rectangle
            Get
                Return New Rectangle(Edge + 20, Edge / 2, Math.Max(1, Width - LegendWidth - Edge * 2 - 20), Math.Max(1, Height - Edge * 2))
            End Get
        End Property

        ' The X range runs from 0 over ScaleView.Size seconds; Y is fixed where Maximum or Minimum
        ' is set and otherwise follows the points.
        Private Sub Ranges(ByRef xMax As Double, ByRef yMin As Double, ByRef yMax As Double)
            Dim area As ChartArea = ChartAreas(0)
            Dim points As DataPointCollection = Series(0).Points
            ' AxisX.Minimum and AxisX.Maximum are never read here, unlike the real control, where
            ' they bound the X axis.
            xMax = area.AxisX.ScaleView.Size
            If Double.IsNaN(xMax) OrElse xMax <= 0 Then xMax = 5
            Dim low As Double = 0, high As Double = 0
            For Each p As DataPoint In points
                low = Math.Min(low, p.YValues(0))
                high = Math.Max(high, p.YValues(0))
            Next
            yMin = If(Double.IsNaN(area.AxisY.Minimum), low, area.AxisY.Minimum)
            yMax = If(Double.IsNaN(area.AxisY.Maximum), high, area.AxisY.Maximum)
            If yMax <= yMin Then yMax = yMin + 1
        End Sub

        Private Function PointAt(p As DataPoint, xMax As Double, yMin As Double, yMax As Double) As PointF
            Dim area As Rectangle = PlotArea
            Return New PointF(CSng(area.Left + p.XValue / xMax * area.Width), CSng(area.Bottom - (p.YValues(0) - yMin) / (yMax - yMin) * area.Height))
        End Function

        Private Function LegendItemAt(index As Integer) As Rectangle
            Return New Rectangle(Width - LegendWidth, Edge / 2 + index * LegendLine, LegendWidth - 4, LegendLine)
        End Function

        Private Sub Draw(g As Graphics)
            g.Clear(BackColor)
            If ChartAreas.Count = 0 OrElse Series.Count = 0 Then Return
            Dim xMax, yMin, yMax As Double
            Ranges(xMax, yMin, yMax)
            Dim area As Rectangle = PlotArea
            g.DrawRectangle(Pens.Gray, area)
            For k As Integer = 0 To 4
                Dim y As Single = CSng(area.Bottom - k * area.Height / 4)
                Dim x As Single = CSng(area.Left + k * area.Width / 4)
                g.DrawLine(Pens.Gainsboro, area.Left, y, area.Right, y)
                g.DrawString(FormatNumber(yMin + k * (yMax - yMin) / 4, 2), Font, Brushes.Black, 2, y - 7)
                g.DrawString(FormatNumber(k * xMax / 4, 1), Font, Brushes.Black, x - 10, area.Bottom + 4)
            Next
            ' Only series 0 is drawn, and always as a line whatever its ChartType, unlike the real
            ' control, which draws every series in its own type.
            Dim points As DataPointCollection = Series(0).Points
            g.SetClip(area)
            For i As Integer = 1 To points.Count - 1
                g.DrawLine(Pens.Blue, PointAt(points(i - 1), xMax, yMin, yMax), PointAt(points(i), xMax, yMin, yMax))
            Next
            g.ResetClip()
            ' IsValueShownAsLabel is never read, so setting it shows nothing in this stub, unlike
            ' the real control, which then labels the point with its value.
            For Each p As DataPoint In points
                Dim at As PointF = PointAt(p, xMax, yMin, yMax)
                If p.MarkerSize > 0 Then g.FillEllipse(Brushes.Red, at.X - p.MarkerSize / 2.0F, at.Y - p.MarkerSize / 2.0F, p.MarkerSize, p.MarkerSize)
                If p.Label <> "" Then g.DrawString(p.Label.Replace("#VALX", CStr(p.XValue)).Replace("#VAL", CStr(p.YValues(0))), Font, Brushes.Black, at.X + 6, at.Y - 16)
            Next
            For i As Integer = 0 To Series.Count - 1
                Dim item As Rectangle = LegendItemAt(i)
                g.FillRectangle(If(i = 0, Brushes.Blue, Brushes.LightGray), item.Left, item.Top + 6, 12, 6)
                g.DrawString(Series(i).Name, Font, Brushes.Black, item.Left + 16, item.Top + 2)
            Next
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Draw(e.Graphics)
            MyBase.OnPaint(e)
        End Sub

        Public Function HitTest(x As Integer, y As Integer) As HitTestResult
            If Not ClientRectangle.Contains(x, y) Then Return New HitTestResult With {.ChartElementType = ChartElementType.Nothing}
            For i As Integer = 0 To Series.Count - 1
                ' The result names no series, unlike the real HitTestResult, whose Series is set
                ' for a legend item.
                If LegendItemAt(i).Contains(x, y) Then Return New HitTestResult With {.ChartElementType = ChartElementType.LegendItem}
            Next
            If ChartAreas.Count > 0 AndAlso Series.Count > 0 Then
                Dim xMax, yMin, yMax As Double
                Ranges(xMax, yMin, yMax)
                Dim points As DataPointCollection = Series(0).Points
                ' Only points of series 0 can be hit, unlike the real control, which tests the
                ' points of every series.
                For i As Integer = 0 To points.Count - 1
                    Dim at As PointF = PointAt(points(i), xMax, yMin, yMax)
                    If Math.Abs(at.X - x) <= 4 AndAlso Math.Abs(at.Y - y) <= 4 Then Return New HitTestResult With {.ChartElementType = ChartElementType.DataPoint, .PointIndex = i}
                Next
            End If
            Return New HitTestResult With {.ChartElementType = ChartElementType.PlottingArea}
        End Function

        Public Sub SaveImage(imageFileName As String, format As Global.System.Drawing.Imaging.ImageFormat)
            Using image As New Bitmap(Math.Max(1, Width), Math.Max(1, Height))
                Using g As Graphics = Graphics.FromImage(image)
                    Draw(g)
                End Using
                image.Save(imageFileName, format)
            End Using
        End Sub
    End Class
End Namespace
