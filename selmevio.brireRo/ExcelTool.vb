''' <summary>
''' Drives a running Excel instance through late-bound COM calls to build, read, format and save a
''' worksheet. CreateSheet starts Excel with a new workbook, and Open can then replace that workbook
''' with one from disk. Every other member works on the first worksheet held in xlSheet, so one of
''' these must succeed first. Range methods take inclusive start and end row and column numbers,
''' 1-based as in Excel. Dispose closes the workbook unsaved, quits Excel and releases the COM
''' references.
''' </summary>
Public Class ExcelTool
    Implements IDisposable
    ''' <summary>
    ''' These fields are typed Object, so every member call on them is resolved at run time rather
    ''' than compiled against the Excel types.
    ''' </summary>
    Private xlApp As Object = Nothing
    Private xlBooks As Object = Nothing
    Private xlSheet As Object = Nothing
    Protected disposed As Boolean = False
    '创建一个Excel文档
    Public Function CreateSheet() As Boolean
        Try
            '创建Excel对象
            xlApp = CreateObject("Excel.Application")
            ' Workbooks.Add creates a new workbook, and its first worksheet becomes the target of
            ' every later call.
            xlBooks = xlApp.Workbooks.Add
            xlSheet = xlBooks.Worksheets(1)
            Return True
        Catch ex As Exception
            ' On failure, whatever was created before the exception is closed and released, so no
            ' hidden Excel process is left running.
            FreeComObject()
            Return False
        End Try
    End Function
    '设置单元格的格式
    Public Sub SetCellsNumberFormatLocal(ByVal StartRow As Integer, ByVal StartCol As Integer, ByVal EndRow As Integer, ByVal EndCol As Integer, ByVal FormatString As String)
        With xlSheet
            ' A Range between two Cells covers the whole rectangle, so (2,1) to (4,3) is A2:C4.
            With .Range(.Cells(StartRow, StartCol), .Cells(EndRow, EndCol))
                .NumberFormatLocal = FormatString
            End With
        End With
    End Sub
    '设置单元格的值
    Public Sub SetCell(ByVal Row As Integer, ByVal Col As Integer, ByVal value As String)
        xlSheet.Cells(Row, Col) = value
    End Sub
    '打开一个Excel
    Public Function Open(ByVal fileName As String) As Boolean
        Try
            ' The workbook CreateSheet made is closed unsaved, so Excel holds no stray workbook.
            If Not xlBooks Is Nothing Then xlBooks.Close(False)
            ' This needs xlApp from a successful CreateSheet; without it, the member access throws
            ' and Open returns False.
            xlBooks = xlApp.Workbooks.Open(fileName)
            xlSheet = xlBooks.Worksheets(1)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    '设置单元格的字体
    Public Sub SetFont(ByVal StartRow As Integer, ByVal StartCol As Integer, ByVal EndRow As Integer, ByVal EndCol As Integer, ByVal FontSize As Integer, ByVal Bold As Boolean, ByVal Color As Integer)
        With xlSheet.Range(xlSheet.Cells(StartRow, StartCol), xlSheet.Cells(EndRow, EndCol))
            .Font.Size = FontSize
            .Font.Bold = Bold
            ' ColorIndex picks an entry from the workbook palette, not an RGB value.
            .Font.ColorIndex = Color
        End With
    End Sub
    '设置单元格的对齐方式
    Public Sub SetAlignment(ByVal StartRow As Integer, ByVal StartCol As Integer, ByVal EndRow As Integer, ByVal EndCol As Integer, ByVal HorizontalAlignment As Integer, ByVal VerticalAlignment As Integer)
        With xlSheet.Range(xlSheet.Cells(StartRow, StartCol), xlSheet.Cells(EndRow, EndCol))
            .HorizontalAlignment = HorizontalAlignment
            .VerticalAlignment = VerticalAlignment
        End With
    End Sub
    '设置单元格的背景颜色
    Public Sub SetBackgroundColor(ByVal StartRow As Integer, ByVal StartCol As Integer, ByVal EndRow As Integer, ByVal EndCol As Integer, ByVal Color As Integer)
        With xlSheet.Range(xlSheet.Cells(StartRow, StartCol), xlSheet.Cells(EndRow, EndCol))
            .Interior.ColorIndex = Color
        End With
    End Sub
    '设置单元格边框
    Public Sub SetBorderStyle(ByVal StartRow As Integer, ByVal StartCol As Integer, ByVal EndRow As Integer, ByVal EndCol As Integer, ByVal BorderStyle As Integer)
        With xlSheet.Range(xlSheet.Cells(StartRow, StartCol), xlSheet.Cells(EndRow, EndCol))
            .Borders.LineStyle = BorderStyle
        End With
    End Sub
    '设置列宽
    Public Sub SetColumnWidth(ByVal ColumnIndex As Integer, ByVal ColWidth As Integer)
        With xlSheet.Columns(ColumnIndex)
            .ColumnWidth = ColWidth
        End With
    End Sub
    '获取记录的条数
    Public Function GetCount() As Integer
        ' This counts the rows of the used range, which begins at the first used row, so data only
        ' in rows 3 to 10 gives 8.
        Return xlSheet.UsedRange.Rows.Count
    End Function
    '获取单元格的值
    Public Function GetCell(ByVal row As Integer, ByVal col As Integer) As String
        Return xlSheet.Cells(row, col).Value
    End Function
    '合并单元格
    Public Sub MergeCell(ByVal StartRow As Integer, ByVal StartCol As Integer, ByVal EndRow As Integer, ByVal EndCol As Integer)
        With xlSheet
            xlSheet.Range(.Cells(StartRow, StartCol), .Cells(EndRow, EndCol)).Merge()
        End With
    End Sub
    '释放内存
    Private Sub FreeComObject()
        ' References are released child first: the sheet, then the workbook (closed without
        ' saving), then the application, which is told to quit before its reference is dropped.
        If Not xlSheet Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(xlSheet)
            xlSheet = Nothing
        End If
        If Not xlBooks Is Nothing Then
            xlBooks.Close(False)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(xlBooks)
            xlBooks = Nothing
        End If
        If Not xlApp Is Nothing Then
            xlApp.Quit()
            System.Runtime.InteropServices.Marshal.ReleaseComObject(xlApp)
            xlApp = Nothing
        End If
    End Sub
    '保存
    Public Function Save(ByVal filePath As String) As Boolean
        Try
            ' Worksheet SaveAs writes the whole workbook to filePath, and any error is reported
            ' only as False.
            xlSheet.SaveAs(filePath)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' The flag makes a second Dispose do nothing; it is also set when disposing is False, and
        ' in that case nothing is released.
        If Not Me.disposed Then
            If disposing Then
                FreeComObject()
            End If
        End If
        Me.disposed = True
    End Sub
    ' Dispose() calls Dispose(True)
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' SuppressFinalize tells the runtime not to run a finalizer for this object, since cleanup
        ' has already happened.
        GC.SuppressFinalize(Me)
    End Sub
End Class
