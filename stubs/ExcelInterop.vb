' Stand-in for Excel's automation API (Microsoft.Office.Interop.Excel): Excel is a host program
' that cannot be had here. It holds only the members Form1.ExportExcel calls. SaveAs writes the cell
' values set on the sheet into a real .xlsx through MiniExcel; formatting values are kept, not written.
Imports MiniExcelLibs

Namespace Microsoft.Office.Interop.Excel

    <Global.System.Runtime.InteropServices.ProgId("Excel.Application")>
    Public Class Application
        Public ReadOnly Property Workbooks As New Workbooks

        Public Sub Quit()
        End Sub
    End Class

    Public Class Workbooks
        Public Function Add() As Workbook
            Return New Workbook
        End Function
    End Class

    Public Class Workbook
        Private ReadOnly sheets() As Worksheet = {New Worksheet}

        Public ReadOnly Property Worksheets(index As Integer) As Worksheet
            Get
                Return sheets(index - 1)
            End Get
        End Property

        ''' <summary>
        ''' One row a sheet row, from row 1 to the last row set; cells never set stay empty.
        ''' </summary>
        Public Sub SaveAs(path As String)
            Dim sheet As Worksheet = sheets(0)
            Dim rows As New List(Of Dictionary(Of String, Object))
            For r As Integer = 1 To sheet.LastRow
                Dim row As New Dictionary(Of String, Object)
                For c As Integer = 1 To sheet.LastColumn
                    Dim value As Object = Nothing
                    sheet.Values.TryGetValue(Tuple.Create(r, c), value)
                    row.Add(c.ToString(), value)
                Next
                rows.Add(row)
            Next
            MiniExcel.SaveAs(path, rows, printHeader:=False)
        End Sub

        Public Sub Close()
        End Sub
    End Class

    Public Class Worksheet
        Friend ReadOnly Values As New Dictionary(Of Tuple(Of Integer, Integer), Object)
        Friend LastRow As Integer
        Friend LastColumn As Integer

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me)
            End Get
        End Property

        Public ReadOnly Property Columns(address As String) As Range
            Get
                Return New Range(Me)
            End Get
        End Property
    End Class

    Public Class Range
        Private ReadOnly sheet As Worksheet

        Public ReadOnly Property Font As New Font
        Public Property HorizontalAlignment As Object
        Public Property ColumnWidth As Object

        Friend Sub New(sheet As Worksheet)
            Me.sheet = sheet
        End Sub

        ''' <summary>
        ''' Reading gives the cell, for its formatting; setting stores the cell's value.
        ''' </summary>
        Default Public Property Item(row As Integer, column As Integer) As Object
            Get
                Return New Range(sheet)
            End Get
            Set(value As Object)
                sheet.Values(Tuple.Create(row, column)) = value
                sheet.LastRow = Math.Max(sheet.LastRow, row)
                sheet.LastColumn = Math.Max(sheet.LastColumn, column)
            End Set
        End Property
    End Class

    Public Class Font
        Public Property Size As Object
        Public Property FontStyle As Object
    End Class

End Namespace
