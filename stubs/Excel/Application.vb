' Stand-in for Excel's automation object (no Office here): Application, Workbooks, Workbook, Sheets,
' Worksheet and Range with the members that the suite calls. Workbooks.Open reads every sheet of an
' .xls or .xlsx file through the ExcelDataReader package; Cells(row, column).Value gives a cell's value
' (1-based, Nothing when empty). Read only: nothing is written back to the file.
Imports System.Collections.Generic
Imports System.IO
Imports System.Runtime.InteropServices
Imports ExcelDataReader

<ProgId("Excel.Application")>
Public Class Application
    Public ReadOnly Property Workbooks As New Workbooks
    Public Property Visible As Boolean

    ' The sheets of the last workbook opened.
    Public ReadOnly Property Worksheets As Sheets
        Get
            Return Workbooks.Last.Worksheets
        End Get
    End Property

    Public Sub Quit()
        Workbooks.Close()
    End Sub
End Class

Public Class Workbooks
    Private ReadOnly libros As New List(Of Workbook)

    Public Function Open(Filename As String) As Workbook
        Dim libro As New Workbook
        Using fs As New FileStream(Filename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Using reader As IExcelDataReader = ExcelReaderFactory.CreateReader(fs)
                Do
                    Dim hoja As New Worksheet With {.Name = reader.Name}
                    While reader.Read()
                        Dim fila(reader.FieldCount - 1) As Object
                        For i As Integer = 0 To fila.Length - 1
                            fila(i) = reader.GetValue(i)
                        Next
                        hoja.Filas.Add(fila)
                    End While
                    libro.Worksheets.Hojas.Add(hoja)
                Loop While reader.NextResult()
            End Using
        End Using
        libros.Add(libro)
        Return libro
    End Function

    Friend ReadOnly Property Last As Workbook
        Get
            Return libros(libros.Count - 1)
        End Get
    End Property

    Public Sub Close()
        libros.Clear()
    End Sub
End Class

Public Class Workbook
    Public ReadOnly Property Worksheets As New Sheets

    Public Sub Close()
    End Sub
End Class

Public Class Sheets
    Friend ReadOnly Hojas As New List(Of Worksheet)

    ' Index is 1-based, as in Excel.
    Default Public ReadOnly Property Item(Index As Object) As Object
        Get
            Return Hojas(CInt(Index) - 1)
        End Get
    End Property
End Class

Public Class Worksheet
    Public Property Name As String
    Friend ReadOnly Filas As New List(Of Object())

    Public ReadOnly Property Cells As Range
        Get
            Return New Range(Me, 0, 0)
        End Get
    End Property
End Class

Public Class Range
    Private ReadOnly hoja As Worksheet
    Private ReadOnly fila As Integer, columna As Integer

    Friend Sub New(hoja As Worksheet, fila As Integer, columna As Integer)
        Me.hoja = hoja
        Me.fila = fila
        Me.columna = columna
    End Sub

    Default Public ReadOnly Property Item(RowIndex As Object, ColumnIndex As Object) As Range
        Get
            Return New Range(hoja, CInt(RowIndex), CInt(ColumnIndex))
        End Get
    End Property

    Public ReadOnly Property Value As Object
        Get
            If fila < 1 OrElse fila > hoja.Filas.Count Then Return Nothing
            Dim celdas As Object() = hoja.Filas(fila - 1)
            If columna < 1 OrElse columna > celdas.Length Then Return Nothing
            Return celdas(columna - 1)
        End Get
    End Property
End Class
