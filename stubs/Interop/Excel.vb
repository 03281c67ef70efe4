' Stand-in for Microsoft.Office.Interop.Excel: only the members the add-in and the host call.
' The workbook is held in memory, read from and written to a plain JSON file:
' {"name", "activeSheet", "sheets": [{"name", "customProperties": {name: value}, "cells": [[row 1], [row 2]]}]}
Imports Newtonsoft.Json.Linq

Namespace Microsoft.Office.Interop.Excel
    Public Class Application
        Public Property ActiveWorkbook As Workbook
    End Class

    Public Class Workbook
        ''' <summary>
        ''' Name is read from the file's JSON here, while Excel's Workbook.Name is read-only and is
        ''' the workbook's file name.
        ''' </summary>
        Public Property Name As String
        Public Property FullName As String
        ''' <summary>
        ''' This is a zero-based list, while Excel's Worksheets collection is indexed from 1.
        ''' </summary>
        Public ReadOnly Property Worksheets As New List(Of Worksheet)
        ''' <summary>
        ''' ActiveSheet is settable here, while Excel's Workbook.ActiveSheet is read-only and a
        ''' sheet becomes active through its Activate method.
        ''' </summary>
        Public Property ActiveSheet As Worksheet

        ''' <summary>
        ''' Excel has no shared Workbook.Open, since workbooks are opened through
        ''' Application.Workbooks.Open.
        ''' </summary>
        Public Shared Function Open(path As String) As Workbook
            Dim json = JObject.Parse(IO.File.ReadAllText(path))
            Dim book As New Workbook With {.Name = CStr(json("name")), .FullName = path}
            For Each sheetJson In json("sheets")
                Dim sheet As New Worksheet With {.Name = CStr(sheetJson("name"))}
                For Each prop As JProperty In If(sheetJson("customProperties"), New JObject())
                    sheet.CustomProperties.Add(prop.Name, CStr(prop.Value))
                Next
                For Each row In If(sheetJson("cells"), New JArray())
                    sheet.Data.Add(row.Select(Function(c) CStr(c)).ToList())
                Next
                book.Worksheets.Add(sheet)
            Next
            book.ActiveSheet = If(book.Worksheets.Find(Function(s) s.Name = CStr(json("activeSheet"))), book.Worksheets.FirstOrDefault())
            Return book
        End Function

        Public Sub Save()
            SaveCopyAs(FullName)
        End Sub

        Public Sub SaveCopyAs(path As String)
            Dim sheets As New JArray
            For Each sheet In Worksheets
                Dim props As New JObject
                For Each prop In sheet.CustomProperties.Items
                    props(prop.Name) = CStr(prop.Value)
                Next
                sheets.Add(New JObject From {{"name", sheet.Name}, {"customProperties", props}, {"cells", JArray.FromObject(sheet.Data)}})
            Next
            Dim json As New JObject From {{"name", Name}, {"activeSheet", ActiveSheet?.Name}, {"sheets", sheets}}
            IO.File.WriteAllText(path, json.ToString())
        End Sub
    End Class

    Public Class Worksheet
        Public Property Name As String
        Public ReadOnly Property CustomProperties As New CustomProperties
        Friend ReadOnly Data As New List(Of List(Of String))

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, 1, 1, 1048576, 16384)
            End Get
        End Property

        ''' <summary>The block from A1 to the last used row and column.</summary>
        Public ReadOnly Property UsedRange As Range
            Get
                ' An empty sheet gives a range of 0 rows and 0 columns here, while Excel's
                ' UsedRange is then the single cell A1.
                Return New Range(Me, 1, 1, Data.Count, If(Data.Count = 0, 0, Data.Max(Function(r) r.Count)))
            End Get
        End Property
    End Class

    Public Class CustomProperties
        Friend ReadOnly Items As New List(Of CustomProperty)

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        ''' <summary>Indexed from 1, as in Excel.</summary>
        Default Public ReadOnly Property Item(index As Integer) As CustomProperty
            Get
                Return Items(index - 1)
            End Get
        End Property

        Public Function Add(name As String, value As Object) As CustomProperty
            Dim prop As New CustomProperty With {.Name = name, .Value = value}
            Items.Add(prop)
            Return prop
        End Function
    End Class

    Public Class CustomProperty
        Public Property Name As String
        Public Property Value As Object
    End Class

    ''' <summary>A block of cells: Item(row, column) is one cell in it, Rows.Count and Columns.Count its size.</summary>
    Public Class Range
        Private ReadOnly sheet As Worksheet
        Private ReadOnly row, column, rowCount, columnCount As Integer

        Friend Sub New(sheet As Worksheet, row As Integer, column As Integer, rowCount As Integer, columnCount As Integer)
            Me.sheet = sheet
            Me.row = row
            Me.column = column
            Me.rowCount = rowCount
            Me.columnCount = columnCount
        End Sub

        Default Public ReadOnly Property Item(row As Integer, column As Integer) As Range
            Get
                Return New Range(sheet, Me.row + row - 1, Me.column + column - 1, 1, 1)
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(sheet, row, column, rowCount, 1)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(sheet, row, column, 1, columnCount)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return rowCount * columnCount
            End Get
        End Property

        ''' <summary>The first cell's value: an empty cell reads as Nothing, a written value is kept as text.</summary>
        Public Property Value As Object
            Get
                ' For a block of several cells, Excel's Value returns a two-dimensional array, but
                ' here only the first cell is read.
                Dim data = sheet.Data
                If row > data.Count OrElse column > data(row - 1).Count OrElse data(row - 1)(column - 1) = "" Then Return Nothing
                Return data(row - 1)(column - 1)
            End Get
            Set(value As Object)
                Dim data = sheet.Data
                While data.Count < row
                    data.Add(New List(Of String))
                End While
                While data(row - 1).Count < column
                    data(row - 1).Add("")
                End While
                data(row - 1)(column - 1) = If(value Is Nothing, "", CStr(value))
            End Set
        End Property
    End Class
End Namespace
