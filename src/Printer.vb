''' <summary>
''' Prints text on the default printer, one page for each call of prt.
''' </summary>
Public Class Printer
    Private _text As String

    Public Sub prt(ByVal text As String)
        _text = text
        Dim document As New System.Drawing.Printing.PrintDocument
        document.DefaultPageSettings.Margins = New System.Drawing.Printing.Margins(50, 50, 50, 50)
        AddHandler document.PrintPage, AddressOf PrintPage
        document.Print()
    End Sub

    Private Sub PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim format As New StringFormat
        format.SetTabStops(0, {40})
        e.Graphics.DrawString(_text, New Font("Tahoma", 7), Brushes.Black, e.MarginBounds, format)
        e.HasMorePages = False
    End Sub
End Class
