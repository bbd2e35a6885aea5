' Provides helpers that convert values between Visual Basic types and the text used to build or
' read SQL Server statements, plus lookups in VB Collections. Vb2Sql turns a value into literal
' text for Insert/Update, Sql2Vb turns a raw column value into a typed value with defaults for
' Null, and Text2Vb parses user text into a typed value, reporting success as a Boolean. The
' Documento* functions pick one of two table names from a flag, and RoundB and ListBox_Load are
' standalone utilities. No member depends on another's state.
Imports System.Data.SqlClient

Public Class BeldaRio
#Region "Variables Membervar del objeto"
    Public fechasql As String = "GetDate()"
#End Region
#Region "Selecciona Documento"
    Public Function Documento(ByVal essap As Boolean) As String
        If essap = True Then
            Return "SapDocumento"
        Else
            Return "Documento"
        End If
    End Function
#End Region
#Region "Selecciona DocumentoD"
    Public Function DocumentoD(ByVal essap As Boolean) As String
        If essap = True Then
            Return "SapDocumentoD"
        Else
            Return "DocumentoD"
        End If
    End Function
#End Region
#Region "Selecciona DocumentoP"
    Public Function DocumentoP(ByVal essap As Boolean) As String
        If essap = True Then
            Return "SapDocumentoP"
        Else
            Return "DocumentoP"
        End If
    End Function
#End Region
#Region "Selecciona DocumentoV"
    Public Function DocumentoV(ByVal essap As Boolean) As String
        If essap = True Then
            Return "SapDocumentoV"
        Else
            Return "DocumentoV"
        End If
    End Function
#End Region
#Region "Atiende el texto para Insert y Update in SQL-Server"
    ''' <summary>
    ''' A VbType of 0 means "infer from the value": Empty becomes string, Byte becomes integer, and
    ''' Single, Currency and Decimal are all handled as double.
    ''' </summary>
    Function Vb2Sql(ByVal VbValue As Object, Optional ByVal VbType As Integer = 0000) As String
        If VbType = 0 Then
            Select Case VarType(VbValue)
                Case vbEmpty
                    VbType = vbString
                Case vbByte
                    VbType = vbInteger
                Case vbSingle, vbCurrency, vbDecimal
                    VbType = vbDouble
                Case Else
                    VbType = VarType(VbValue)
            End Select
        End If
        ' Null is tested against the value itself, so it yields "" whatever VbType was requested.
        If VarType(VbValue) = vbNull Then
            Vb2Sql = ""
            Return Vb2Sql
        End If
        Select Case VbType
            Case vbString
                ' Single quotes are doubled, so O'Brien becomes O''Brien and can sit inside a
                ' quoted SQL literal.
                Vb2Sql = Replace(VbValue, "'", "''")
            Case vbDouble
                ' A comma decimal separator from the current culture is swapped for a dot, e.g.
                ' "3,5" becomes "3.5".
                Vb2Sql = Replace(Format(VbValue, ""), ",", ".")
            Case vbLong, vbInteger
                Vb2Sql = Format(VbValue, "")
            Case vbDate
                If VbValue.ToString = "" Then
                    Vb2Sql = ""
                Else
                    ' Builds day/month/year without zero padding, from the date parts of the
                    ' value.
                    Vb2Sql = Trim(DatePart("d", VbValue)) & "/" & Trim(DatePart("m", VbValue)) & "/" & Trim(DatePart("yyyy", VbValue))
                End If
            Case vbBoolean
                ' Booleans are stored as the single letters S and N; Sql2Vb and Text2Vb read them
                ' back by comparing with "S".
                Vb2Sql = IIf(VbValue, "S", "N")
            Case Else
                Vb2Sql = VbValue
        End Select
    End Function
#End Region
#Region "Atiende el texto para Select in SQL-Server"
    ''' <summary>
    ''' Maps Null to a type default: "" for strings, 0 for numbers, 1900-01-01 for dates, and False
    ''' for booleans, since "" is not "S".
    ''' </summary>
    Function Sql2Vb(ByVal SqlValue As Object, ByVal VbType As Integer) As Object
        Select Case VbType
            Case vbString
                If VarType(SqlValue) = vbNull Then SqlValue = ""
                Sql2Vb = SqlValue
            Case vbDouble
                If VarType(SqlValue) = vbNull Then SqlValue = 0.0#
                ' Val only recognises a dot as the decimal separator, so the comma from a
                ' culture-formatted Decimal is replaced first.
                If VarType(SqlValue) = vbDecimal Then SqlValue = Replace(SqlValue, ",", ".")
                Sql2Vb = Val(SqlValue)
            Case vbLong, vbInteger
                If VarType(SqlValue) = vbNull Then SqlValue = 0.0#
                If VarType(SqlValue) = vbDecimal Then SqlValue = Replace(SqlValue, ",", ".")
                ' CLng rounds half to even, so a column value of 2.5 becomes 2 and 3.5 becomes 4.
                Sql2Vb = CLng(Val(SqlValue))
            Case vbDate
                If VarType(SqlValue) = vbNull Then
                    SqlValue = DateSerial(1900, 1, 1)
                Else
                    If SqlValue = DateSerial(1900, 1, 1) Then
                        SqlValue = DateSerial(1900, 1, 1)
                    End If
                End If
                Sql2Vb = SqlValue
            Case vbBoolean
                If VarType(SqlValue) = vbNull Then SqlValue = ""
                Sql2Vb = SqlValue = "S"
            Case Else
                If VarType(SqlValue) = vbNull Then SqlValue = ""
                Sql2Vb = SqlValue
        End Select
    End Function
#End Region
#Region "Atiende el texto para Select in SQL-Server"
    ''' <summary>
    ''' Returns True only when the whole Select completes; any conversion error jumps to merror and
    ''' the function ends with its default False, leaving VbValue as it was at the failure.
    ''' </summary>
    Function Text2Vb(ByVal TextValue As String, ByVal VbType As Integer, ByRef VbValue As Object, Optional ByVal Size As Integer = -1) As Boolean
        On Error GoTo merror
        Dim vstr As String
        Dim vstrFecha As String
        Dim vstrHora As String
        Select Case VbType
            Case vbString
                VbValue = Trim(TextValue)
                ' Size truncates strings to that many characters; the default -1 leaves them
                ' whole.
                If Size > 0 Then VbValue = Left(VbValue, Size)
            Case vbDouble
                VbValue = CDbl(IIf(TextValue = "", "0", TextValue))
                ' For doubles Size is the number of decimals to round to; 0 rounds to a whole
                ' number, and the default -1 skips rounding.
                If Size >= 0 Then VbValue = Math.Round(VbValue, Size)
            Case vbLong, vbInteger
                VbValue = CLng(IIf(TextValue = "", "0", TextValue))
            Case vbDate
                If TextValue = "" Then
                    VbValue = ""
                Else
                    VbValue = CDate(IIf(TextValue = "", "0", TextValue))
                End If
            Case vbBoolean
                VbValue = (TextValue = "S")
            ' Empty means "date, with or without time": the text is formatted as a general date
            ' and characters 12 to 19 are taken as the time part.
            Case vbEmpty
                If TextValue = "" Then TextValue = "0"
                vstr = TextValue
                If Len(TextValue) > 1 Then vstrFecha = FormatDateTime(CDate(vstr), vbGeneralDate)
                vstrHora = Mid(vstrFecha, 12, 8) 'solo la hora
                If Len(TextValue) > 1 Then
                    ' When that time slice is empty, only the short date is returned; a
                    ' one-character input, such as "", which was replaced by "0", gives "".
                    If vstrHora = "" Then
                        VbValue = FormatDateTime(TextValue, vbShortDate)
                    Else
                        VbValue = FormatDateTime(TextValue, vbGeneralDate)
                    End If
                Else
                    VbValue = ""
                End If
            Case Else
                VbValue = TextValue
        End Select
        Return True
merror:
    End Function
#End Region
#Region "Get an element by key"
    Function Get_ClassElement(ByRef DBCol As Collection, ByVal Key As Object) As Object
        On Error Resume Next
        ' Errors are suppressed, so a missing key returns Nothing instead of throwing.
        Get_ClassElement = DBCol(Key)
    End Function
    Function Get_ClassElementPosition(ByRef DBCol As Collection, ByVal Key As Object) As Long
        Dim tElement As Object
        Dim l As Integer
        On Error Resume Next
        ' A failed key lookup leaves tElement as Nothing, giving -1; if the key exists but no
        ' element's LOTE equals it, the function returns 0.
        tElement = DBCol(Key)
        If tElement Is Nothing Then
            Get_ClassElementPosition = -1
        Else
            For l = 1 To DBCol.Count
                If DBCol(l).LOTE = Key Then
                    Get_ClassElementPosition = l
                    Exit Function
                End If
            Next
        End If
    End Function
    ''' <summary>
    ''' Scans by the producto member rather than by key, and returns 0 when nothing matches, because
    ''' positions are 1-based.
    ''' </summary>
    Function Get_ClassElementPositionProductosSinKey(ByRef DBCol As Collection, ByVal valor As Object) As Long
        Dim l As Integer
        On Error Resume Next
        For l = 1 To DBCol.Count
            If DBCol(l).producto = valor Then
                Get_ClassElementPositionProductosSinKey = l
                Exit Function
            End If
        Next
    End Function

    Function Get_VariantElement(ByRef DBCol As Collection, ByVal Key As Object, Optional ByRef varValue As Object = Nothing) As Boolean
        On Error Resume Next
        varValue = DBCol(Key)
        ' Err.Number is 0 only if the lookup did not raise, so this signals whether the key
        ' exists.
        Get_VariantElement = (Err.Number = 0)
    End Function
#End Region
#Region "Retorna un double fuera del error del VbDouble"
    Public Function RoundB(ByVal pValue As Double, Optional ByVal Dec As Integer = 2) As Double
        Dim vstrMask As String
        ' Builds a Format mask of # characters ending in "0", then adds "." and Dec zeros when Dec
        ' is above 0.
        vstrMask = StrDup(Len(Int(Math.Round(pValue))), "#") & "0"
        If Dec > 0 Then vstrMask = vstrMask & "." & StrDup(Dec, "0")
        ' Rounding to 10 places first trims binary noise; Format then rounds to Dec places, and
        ' the string result is converted back to Double on return.
        RoundB = Format(Math.Round(pValue, 10), vstrMask)
    End Function
    Public Sub ListBox_Load(ByVal cbo As Object, ByVal Vec As Object)
        Dim t As Integer
        ' A blank first item lets the list show no selection; Vec must be a zero-based array.
        cbo.Items.Add("")
        For t = 0 To UBound(Vec, 1)
            cbo.Items.Add(Vec(t))
        Next
    End Sub
#End Region
End Class
