' Converts values between Visual Basic types and the text form used in SQL statements, and back
' again, keyed by VarType codes. Vb2Sql escapes quotes, writes numbers with a period as decimal
' separator, dates as dd/MM/yyyy and booleans as S/N. Sql2Vb reverses those encodings and replaces
' database nulls with empty strings, zeros or 1 January 1900.
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports System.Data.OleDb
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports ADODB

Public Class FuncionesComunesDA

    Function Vb2Sql(ByVal VbValue As Object, Optional ByVal VbType As Integer = 0) As String
        'Conversion de tipos de datos VB --> SQL
        'VbType opcional (se intenta reconocer automaticamente el tipo de dato)
        If VbType = 0 Then
            ' When no type is given it is taken from VarType. Empty joins the string case and Byte
            ' the integer case. Codes 4, 6 and 14 (Single, Currency, Decimal) join code 5, Double,
            ' so every fractional number uses one branch.
            Select Case VarType(VbValue)
                Case 0 : VbType = 8 'VariantType.Empty
                Case 17 : VbType = 3 'VAriantType.Byte
                Case 4, 6, 14 : VbType = 5 'VariantType.Single
                Case Else : VbType = VarType(VbValue)
            End Select
        End If
        ' A null value becomes an empty string whatever type was requested.
        If VarType(VbValue) = VariantType.Null Then
            Return ""
        End If
        Select Case VbType
            Case 8 'VariantType.String:
                Return Replace(CStr(VbValue), "'", "''")
            Case 5 'VariantType.Single:
                ' The comma from a comma-decimal culture is swapped for a period: 3.5 formatted
                ' there as "3,5" is returned as "3.5".
                Return Replace(Format(VbValue, ""), ",", ".")
            Case 3, 20 'VariantType.Integer, VariantType.Long:
                Return Format(VbValue, "")
            Case 7 'VariantType.Date, vbdate
                ' DateTime.MinValue is written as 1 January 1900, the same default Sql2Vb gives
                ' for null dates. The escaped slashes keep a literal "/" in any culture.
                If VbValue = System.DateTime.MinValue Then
                    Return CStr(DateSerial(1900, 1, 1))
                Else : Return Format(VbValue, "dd\/MM\/yyyy")
                End If
            Case 11 ':  VariantType.Boolean:
                ' Booleans are stored as the single letters S and N, which Sql2Vb compares against
                ' S.
                Return IIf(VbValue, "S", "N")
            Case Else
                Return CStr(VbValue)
        End Select
    End Function

    Function Sql2Vb(ByVal SqlValue As Object, ByVal VbType As Integer) As Object
        'Devuelve el valor con el tipo que tenía originalmente
        Select Case VbType
            Case 8 'VariantType.String:
                If VarType(SqlValue) = VariantType.Null Then
                    SqlValue = ""
                End If
                Return SqlValue
            Case 5 'VariantType.Single:
                If VarType(SqlValue) = VariantType.Null Then
                    SqlValue = 0.0
                End If
                ' A Decimal becomes culture text with its comma swapped for a period, because Val
                ' reads only a period as decimal point. Val then returns a Double.
                If VarType(SqlValue) = VariantType.Decimal Then
                    SqlValue = Replace(SqlValue, ",", ".")
                End If
                Return Val(SqlValue)
            Case 3, 20 'VariantType.Integer, VariantType.Long:
                If VarType(SqlValue) = VariantType.Null Then
                    SqlValue = 0.0
                End If
                ' 12.75 read this way becomes 12.75 from Val, and CLng rounds it to 13.
                If VarType(SqlValue) = VariantType.Decimal Then
                    SqlValue = Replace(SqlValue, ",", ".")
                End If
                Return CLng(Val(SqlValue))
            Case 7
                ' Null, Nothing and DateTime.MinValue all come back as 1 January 1900.
                If VarType(SqlValue) = VariantType.Null Then SqlValue = DateSerial(1900, 1, 1)
                If IsNothing(SqlValue) Then SqlValue = DateSerial(1900, 1, 1)
                If SqlValue = System.DateTime.MinValue Then SqlValue = DateSerial(1900, 1, 1)
                Return SqlValue
            Case 11 'VariantType.Boolean :
                If VarType(SqlValue) = VariantType.Null Then SqlValue = ""
                ' Only the exact text S gives True; null and any other text give False.
                Return (SqlValue = "S")
            Case Else : 'VariantType.Object :
                If VarType(SqlValue) = VariantType.Null Then SqlValue = ""
                Return SqlValue
        End Select
    End Function

End Class
