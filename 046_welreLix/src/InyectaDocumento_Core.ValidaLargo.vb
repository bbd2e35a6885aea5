' Counts the readable fields of a split record, up to a limit set by the type code in its first
' element.
Option Explicit On

Imports InyectaDocumento_DA.InyectaDocumento_DA
Imports ElvavelPGen_Documento.welreLix.ModuloUtilidad
Imports ElvavelPAccesoDatos.welreLix.Persistencia.clsSQL

Partial Public Class InyectaDocumento_Core

    Private Function ValidaLargo(arreglo() As String) As Integer
        Dim i As Integer
        Dim str As String
        Try

            If arreglo(0) = "E" Then
                ' Each read only probes the index, so an "E" array of 50 elements throws at index
                ' 50.
                For i = 0 To 118
                    str = arreglo(i)
                Next
            End If

            If arreglo(0) = "D" Then
                For i = 0 To 184
                    str = arreglo(i)
                Next
            End If

            If arreglo(0) = "P" Then
                For i = 0 To 27
                    str = arreglo(i)
                Next
            End If

            If arreglo(0) = "V" Then
                For i = 0 To 14
                    str = arreglo(i)
                Next
            End If

            ' A full loop leaves i one past its bound, for example 119 for "E", and an unknown
            ' code leaves 0.
            Return i
        Catch ex As Exception

            ' i holds the first index that could not be read, and an empty or null array gives 0.
            Return i

        End Try

    End Function

End Class
