' Stand-in for Excel automation, which cannot run here: only the members that fMain calls.
' The work is handed on to ClosedXML, so SaveAs writes a real .xlsx file.
Imports ClosedXML.Excel

Namespace Microsoft.Office.Interop.Excel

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

        Private ReadOnly Book As New XLWorkbook

        ''' <summary>
        ''' A new workbook has one sheet, named as English Excel names it.
        ''' </summary>
        Public Sub New()
            Book.AddWorksheet("Sheet1")
        End Sub

        ''' <summary>
        ''' Takes a name or a position from 1. Fails for a sheet the workbook lacks, as Excel does.
        ''' </summary>
        Public ReadOnly Property Sheets(index As Object) As Worksheet
            Get
                Return New Worksheet(Book.Worksheet(index))
            End Get
        End Property

        Public Sub Close()
            Book.Dispose()
        End Sub

    End Class

    Public Class Worksheet

        Private ReadOnly Sheet As IXLWorksheet

        Friend Sub New(sheet As IXLWorksheet)
            Me.Sheet = sheet
        End Sub

        ''' <summary>
        ''' Text, numbers and dates keep their type. DBNull leaves the cell empty.
        ''' </summary>
        Public WriteOnly Property Cells(row As Integer, column As Integer) As Object
            Set(value As Object)
                If TypeOf value Is String Then
                    Sheet.Cell(row, column).SetValue(Of String)(value)
                ElseIf Not TypeOf value Is DBNull Then
                    Sheet.Cell(row, column).Value = value
                End If
            End Set
        End Property

        Public Sub SaveAs(fileName As String)
            Sheet.Workbook.SaveAs(fileName)
        End Sub

    End Class

End Namespace
