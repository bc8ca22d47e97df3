' Stand-in for Excel's COM automation object Excel.Application, which this machine does not have:
' only the members Form1 calls, handing the workbook on to ClosedXML.
Imports System.Runtime.InteropServices
Imports ClosedXML.Excel

Namespace Excel

    <ProgId("Excel.Application")>
    Public Class Application

        Public ReadOnly Property Workbooks As New Workbooks

    End Class

    Public Class Workbooks

        Public Function Add() As Workbook
            Return New Workbook
        End Function

    End Class

    Public Class Workbook

        Private ReadOnly book As New XLWorkbook

        Public Sub New()
            book.AddWorksheet("Sheet1")
        End Sub

        Public ReadOnly Property Worksheets(ByVal index As Integer) As Worksheet
            Get
                Return New Worksheet(book.Worksheet(index))
            End Get
        End Property

        ' Excel adds ".xlsx" to a name typed without an extension; ClosedXML's SaveAs(path) takes only
        ' names ending in .xlsx, so the book is written through a stream.
        Public Sub SaveAs(ByVal fileName As String)
            If IO.Path.GetExtension(fileName) = "" Then fileName &= ".xlsx"
            Using stream = IO.File.Create(fileName)
                book.SaveAs(stream)
            End Using
        End Sub

        Public Sub Close()
            book.Dispose()
        End Sub

    End Class

    Public Class Worksheet

        Private ReadOnly sheet As IXLWorksheet

        Public Sub New(ByVal sheet As IXLWorksheet)
            Me.sheet = sheet
        End Sub

        Public ReadOnly Property Cells(ByVal row As Integer, ByVal column As Integer) As Range
            Get
                Return New Range(sheet.Cell(row, column))
            End Get
        End Property

    End Class

    Public Class Range

        Private ReadOnly cell As IXLCell

        Public Sub New(ByVal cell As IXLCell)
            Me.cell = cell
        End Sub

        Public Property Value As Object
            Get
                Return cell.Value
            End Get
            Set(ByVal value As Object)
                cell.Value = value
            End Set
        End Property

    End Class

End Namespace
