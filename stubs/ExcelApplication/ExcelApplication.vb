' Stand-in for the COM server "Excel.Application" (Microsoft Excel), which doesn't exist here.
' Not part of the product.
'
' Visual Basic's CreateObject("Excel.Application") under Mono makes the class, among the assemblies
' in the program folder, whose ProgId attribute fits; this DLL beside the program plugs in there.
' It has what 008's ExcelTool calls: Workbooks.Add/Open, Worksheets(1), Cells(row, col) and its
' Value, Range(cell, cell) with its number format, font, alignment, colour, borders and Merge,
' Columns(i).ColumnWidth, UsedRange.Rows.Count, SaveAs, Close and Quit.
' A sheet keeps its cell values; SaveAs writes them as tab-separated lines (one per row, empty
' cells empty) and Workbooks.Open reads such a file back. Formats (number format, font, colours,
' borders, widths, merging) are taken and not kept.
' The objects are managed ones, so Marshal.ReleaseComObject refuses them.
Imports System.Drawing
Imports System.IO
Imports System.Runtime.InteropServices

<ProgId("Excel.Application")>
Public Class Application
    Public ReadOnly Property Workbooks As New Workbooks

    Public Sub Quit()
    End Sub
End Class

Public Class Workbooks
    Public Function Add() As Workbook
        Return New Workbook
    End Function

    Public Function Open(ByVal fileName As String) As Workbook
        Dim book As New Workbook
        Dim sheet As Worksheet = book.Worksheets(1)
        Dim lines() As String = File.ReadAllLines(fileName)
        For r As Integer = 0 To lines.Length - 1
            Dim values() As String = lines(r).Split(ControlChars.Tab)
            For c As Integer = 0 To values.Length - 1
                If values(c).Length > 0 Then sheet.Cells(r + 1, c + 1) = values(c)
            Next
        Next
        Return book
    End Function
End Class

Public Class Workbook
    Private ReadOnly sheets As New List(Of Worksheet) From {New Worksheet}

    Public ReadOnly Property Worksheets(ByVal index As Integer) As Worksheet
        Get
            Return sheets(index - 1)
        End Get
    End Property

    Public Sub Close(Optional ByVal saveChanges As Boolean = False)
    End Sub
End Class

Public Class Worksheet
    Friend ReadOnly Values As New Dictionary(Of Point, Object)

    ''' <summary>
    ''' The cell; assigning to it sets its value.
    ''' </summary>
    Public Property Cells(ByVal row As Integer, ByVal col As Integer) As Object
        Get
            Return New Range(Me, row, col, row, col)
        End Get
        Set(ByVal value As Object)
            Values(New Point(col, row)) = If(TypeOf value Is Range, CType(value, Range).Value, value)
        End Set
    End Property

    Public ReadOnly Property Range(ByVal cell1 As Range, ByVal cell2 As Range) As Range
        Get
            Return New Range(Me, Math.Min(cell1.Row, cell2.Row), Math.Min(cell1.Column, cell2.Column), Math.Max(cell1.Row, cell2.Row), Math.Max(cell1.Column, cell2.Column))
        End Get
    End Property

    Public ReadOnly Property Columns(ByVal index As Integer) As Range
        Get
            Return New Range(Me, 1, index, Integer.MaxValue, index)
        End Get
    End Property

    ''' <summary>
    ''' From the first to the last row and column that hold a value.
    ''' </summary>
    Public ReadOnly Property UsedRange As Range
        Get
            If Values.Count = 0 Then Return New Range(Me, 1, 1, 1, 1)
            Return New Range(Me, Values.Keys.Min(Function(p) p.Y), Values.Keys.Min(Function(p) p.X), Values.Keys.Max(Function(p) p.Y), Values.Keys.Max(Function(p) p.X))
        End Get
    End Property

    Public Sub SaveAs(ByVal fileName As String)
        Dim lines As New List(Of String)
        If Values.Count > 0 Then
            For r As Integer = 1 To Values.Keys.Max(Function(p) p.Y)
                Dim cells As New List(Of String)
                For c As Integer = 1 To Values.Keys.Max(Function(p) p.X)
                    Dim v As Object = Nothing
                    cells.Add(If(Values.TryGetValue(New Point(c, r), v), CStr(v), ""))
                Next
                lines.Add(String.Join(ControlChars.Tab, cells))
            Next
        End If
        File.WriteAllLines(fileName, lines)
    End Sub
End Class

''' <summary>
''' A block of cells, from (Row, Column) to (lastRow, lastColumn).
''' </summary>
Public Class Range
    Private ReadOnly sheet As Worksheet
    Private ReadOnly lastRow, lastColumn As Integer

    Friend Sub New(ByVal sheet As Worksheet, ByVal row As Integer, ByVal col As Integer, ByVal lastRow As Integer, ByVal lastCol As Integer)
        Me.sheet = sheet
        Me.Row = row
        Me.Column = col
        Me.lastRow = lastRow
        Me.lastColumn = lastCol
    End Sub

    Public ReadOnly Property Row As Integer
    Public ReadOnly Property Column As Integer

    ''' <summary>
    ''' The first cell's value; Nothing when it is empty.
    ''' </summary>
    Public Property Value As Object
        Get
            Dim v As Object = Nothing
            sheet.Values.TryGetValue(New Point(Column, Row), v)
            Return v
        End Get
        Set(ByVal v As Object)
            sheet.Values(New Point(Column, Row)) = v
        End Set
    End Property

    Public ReadOnly Property Rows As RowsInfo
        Get
            Return New RowsInfo With {.Count = lastRow - Row + 1}
        End Get
    End Property

    Public Property NumberFormatLocal As String
    Public ReadOnly Property Font As New FontInfo
    Public Property HorizontalAlignment As Integer
    Public Property VerticalAlignment As Integer
    Public ReadOnly Property Interior As New InteriorInfo
    Public ReadOnly Property Borders As New BordersInfo
    Public Property ColumnWidth As Double
    Public Property MergeCells As Boolean

    Public Sub Merge()
        MergeCells = True
    End Sub
End Class

Public Class RowsInfo
    Public Property Count As Integer
End Class

Public Class FontInfo
    Public Property Size As Double
    Public Property Bold As Boolean
    Public Property ColorIndex As Integer
End Class

Public Class InteriorInfo
    Public Property ColorIndex As Integer
End Class

Public Class BordersInfo
    Public Property LineStyle As Integer
End Class
