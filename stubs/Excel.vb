' Stand-in for Excel, a host program that can't be had off Windows. CreateObject("Excel.Application")
' makes this class, and the exports reach it by late binding. It holds the members that they call:
' WorkBooks.Add, WorkSheets(1), cells(row, column) and Visible. When Visible turns True, every cell
' that was set, formulas as text, is written to a tab-separated file whose path is printed.
Namespace Global.ValsaRa.Stubs

    <Runtime.InteropServices.ProgId("Excel.Application")>
    Public Class ExcelApplication
        Private ReadOnly _books As New Workbooks
        Private _visible As Boolean

        Public ReadOnly Property WorkBooks As Workbooks
            Get
                Return _books
            End Get
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                If value And Not _visible Then
                    For Each book As Workbook In _books.Items
                        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "Book-" & Guid.NewGuid().ToString("N") & ".tsv")
                        IO.File.WriteAllText(path, book.Sheet.ToText())
                        Console.WriteLine(path)
                    Next
                End If
                _visible = value
            End Set
        End Property
    End Class

    Public Class Workbooks
        Public ReadOnly Items As New List(Of Workbook)

        Public Function Add() As Workbook
            Items.Add(New Workbook)
            Return Items(Items.Count - 1)
        End Function
    End Class

    Public Class Workbook
        Public ReadOnly Sheet As New Worksheet

        Public Function WorkSheets(index As Integer) As Worksheet
            Return Sheet
        End Function
    End Class

    Public Class Worksheet
        Private ReadOnly _cells As New Dictionary(Of Point, Object)

        Public Property Cells(row As Integer, column As Integer) As Object
            Get
                Dim value As Object = Nothing
                _cells.TryGetValue(New Point(column, row), value)
                Return value
            End Get
            Set(value As Object)
                _cells(New Point(column, row)) = value
            End Set
        End Property

        Public Function ToText() As String
            Dim rows, columns As Integer
            For Each at As Point In _cells.Keys
                rows = Math.Max(rows, at.Y)
                columns = Math.Max(columns, at.X)
            Next
            Dim text As New Text.StringBuilder
            For row As Integer = 1 To rows
                For column As Integer = 1 To columns
                    If column > 1 Then text.Append(vbTab)
                    text.Append(Cells(row, column))
                Next
                text.AppendLine()
            Next
            Return text.ToString()
        End Function
    End Class
End Namespace
