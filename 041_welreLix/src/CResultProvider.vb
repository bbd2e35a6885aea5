Option Strict Off
Imports System.Data.SqlClient
Imports welreLix.solreNex

''' <summary>
''' Builds and runs a filtered SELECT. The caller first sets the command text with SetSqlCommand,
''' then describes output columns and filter values with AddColumn or AddParamDef, then calls
''' GetResult with a connection already supplied through SetConnectionParams.
''' </summary>
Public Class CResultProvider
        Implements IResultProvider

#Region " Propiedades y Atributes "
        ''' <summary>
        ''' Output column definitions in the order they were added; GetLstFieldNames and
        ''' GetLstHeaders read them in this order.
        ''' </summary>
        Private _colColumns As Collections.ArrayList = New Collections.ArrayList
        ''' <summary>
        ''' Filter definitions that GetResult turns into WHERE conditions. AddColumn adds one only
        ''' when bWithParameter is set; AddParamDef always adds one.
        ''' </summary>
        Private _colParams As Collections.ArrayList = New Collections.ArrayList
        Private _CommandName As String = ""
        ''' <summary>
        ''' Base query text, set only through SetSqlCommand. GetResult never changes it and works on
        ''' a copy.
        ''' </summary>
        Private _SqlCommand As String = ""
        ''' <summary>
        ''' Only the value "SE" changes GetResult: it adds a leading 'check' column and applies the
        ''' valueSE_D/valueSE_H range bounds.
        ''' </summary>
        Private _Tipo As String = "F8"
        ''' <summary>
        ''' Connection used by GetResult. Until SetConnectionParams is called it is Nothing.
        ''' </summary>
        Private _SqlConexion As SqlConnection
        Private sConnectionString As String = ""
        ''' <summary>
        ''' Reset to False at the start of each GetResult call. Status keeps the last exception
        ''' message and is not cleared when a later call succeeds.
        ''' </summary>
        Private _ErrorFound As Boolean
        Private _Status As String
        Private _oConfig As ElvavelConfig.Settings


        Public ReadOnly Property ErrorFound() As Boolean
            Get
                Return _ErrorFound
            End Get
        End Property
        Public ReadOnly Property Status() As String
            Get
                Return _Status
            End Get
        End Property
        Public Sub SetConfig(oConf As ElvavelConfig.Settings, Optional ByVal sEmpresa As String = "", Optional ByVal sUsuario As String = "", Optional ByVal sCnn As String = "")
            _oConfig = oConf
        End Sub

        Public Property Tipo() As String Implements IResultProvider.Tipo
            Get
                Return _Tipo
            End Get
            Set(ByVal Value As String)
                _Tipo = Value
            End Set
        End Property
#End Region

        Public Function SetConnectionParams(ByVal sConexion As SqlConnection) As Boolean
            _SqlConexion = sConexion
        End Function


        Public Function AddColumn(ByVal sName As String, _
                                  Optional ByVal Length As Integer = 0, _
                                  Optional ByVal sSource As String = "", _
                                  Optional ByVal sKey As Boolean = False, _
                                  Optional ByVal tType As String = "", _
                                  Optional ByVal sAlignment As String = "", _
                                  Optional ByVal bVisibleCol As Boolean = True, _
                                  Optional ByVal bWithParameter As Boolean = False, _
                                  Optional ByVal bVisibleParam As Boolean = False, _
                                  Optional ByVal bLIKEPARAM As Boolean = False, _
                                  Optional ByVal Value As Object = Nothing, _
                                  Optional ByVal ValueSE_D As Object = Nothing, _
                                  Optional ByVal ValueSE_H As Object = Nothing, _
                                  Optional ByVal bMAYORNUMBERPARAM As Boolean = False,
                                  Optional ByVal bMENORNUMBERPARAM As Boolean = False,
                                  Optional ByVal bIGUALNUMBERPARAM As Boolean = False) As ColParamDefStruct Implements IResultProvider.AddColumn


            Dim oColumn As New ColParamDefStruct
            Dim oParam As New ColParamDefStruct

            ' A blank source column falls back to the display name, so the generated SQL filters
            ' on sName.
            If sSource.Trim.Length = 0 Then
                sSource = sName
            End If
            oColumn.Name = sName
            oColumn.length = Length
            oColumn.sourceColumn = sSource
            oColumn.key = sKey
            oColumn.pType = tType
            oColumn.bLIKEPARAM = bLIKEPARAM
            oColumn.size = 0
            oColumn.value = Value
            oColumn.valueSE_D = ValueSE_D
            oColumn.valueSE_H = ValueSE_H
            oColumn.Visible = bVisibleCol
            oColumn.WithParameter = bWithParameter
            oColumn.VisibleParam = bVisibleParam
            oColumn.Alignment = sAlignment
            oColumn.bMAYORNUMBERPARAM = bMAYORNUMBERPARAM
            oColumn.bMENORNUMBERPARAM = bMENORNUMBERPARAM
            oColumn.bIGUALNUMBERPARAM = bIGUALNUMBERPARAM
            ' Every call adds a column entry; the parameter entry below is a separate object
            ' holding the same settings.
            _colColumns.Add(oColumn)
            If bWithParameter Then
                oParam = New ColParamDefStruct
                oParam.Name = sName
                oParam.length = Length
                oParam.sourceColumn = sSource
                oParam.key = sKey
                oParam.pType = tType
                oParam.size = 0
                oParam.value = Value
                oParam.valueSE_D = ValueSE_D
                oParam.valueSE_H = ValueSE_H
                ' The parameter's Visible comes from bVisibleParam, not bVisibleCol, so a hidden
                ' column can still have a visible filter.
                oParam.Visible = bVisibleParam
                oParam.WithParameter = bWithParameter
                oParam.VisibleParam = bVisibleParam
                oParam.Alignment = sAlignment
                oParam.bLIKEPARAM = bLIKEPARAM
                oParam.bMAYORNUMBERPARAM = bMAYORNUMBERPARAM
                oParam.bMENORNUMBERPARAM = bMENORNUMBERPARAM
                oParam.bIGUALNUMBERPARAM = bIGUALNUMBERPARAM
                _colParams.Add(oParam)
            End If

            Return oColumn
        End Function

        ''' <summary>
        ''' Adds a filter entry without a column entry. VisibleParam, bLIKEPARAM, the SE bounds and
        ''' the numeric comparison flags are not assigned here, and GetResult only uses filters
        ''' whose VisibleParam is true.
        ''' </summary>
        Public Function AddParamDef(ByVal sName As String, _
                                    Optional ByVal Value As Object = Nothing, _
                                    Optional ByVal sSource As String = "", _
                                    Optional ByVal sKey As Boolean = False, _
                                    Optional ByVal Visible As Boolean = False, _
                                    Optional ByVal Length As Integer = 0, _
                                    Optional ByVal tType As String = "") As ColParamDefStruct Implements IResultProvider.AddParamDef
            Dim oColumn As New ColParamDefStruct
            If sSource.Trim.Length = 0 Then
                sSource = sName
            End If
            oColumn.Name = sName
            oColumn.length = Length
            oColumn.sourceColumn = sSource
            oColumn.key = sKey
            oColumn.pType = tType
            oColumn.size = 0
            oColumn.value = Value
            oColumn.Visible = Visible
            _colParams.Add(oColumn)
            Return oColumn
        End Function

        ''' <summary>
        ''' The setter swaps in the caller's list itself, so a later Reset clears that same list.
        ''' </summary>
        Public Property colColumns() As Collections.ArrayList Implements IResultProvider.colColumns
            Get
                Return _colColumns
            End Get
            Set(ByVal Value As Collections.ArrayList)
                _colColumns = Value
            End Set
        End Property

        Public Property colParams() As Collections.ArrayList Implements IResultProvider.colParams
            Get
                Return _colParams
            End Get
            Set(ByVal Value As Collections.ArrayList)
                _colParams = Value
            End Set
        End Property

        ''' <summary>
        ''' Joins the sourceColumn of each visible column with ";", in insertion order; returns ""
        ''' when none are visible. For example, with visible a, hidden b and visible c the result is
        ''' "a;c". Positions match GetLstHeaders because both apply the same Visible test.
        ''' </summary>
        Public Function GetLstFieldNames() As String Implements IResultProvider.GetLstFieldNames
            Dim i As Integer
            Dim iMax As Integer
            Dim sSql As String = ""
            Dim Column As New ColParamDefStruct

            iMax = _colColumns.Count - 1
            For i = 0 To iMax
                Column = _colColumns.Item(i)
                If Column.Visible Then
                    sSql = sSql & IIf(sSql.Length = 0, "", ";") & Column.sourceColumn
                End If
            Next
            Return sSql
        End Function

        ''' <summary>
        ''' Same walk as GetLstFieldNames but joins display names, so the Nth header belongs to the
        ''' Nth field name.
        ''' </summary>
        Public Function GetLstHeaders() As String Implements IResultProvider.GetLstHeaders
            Dim i As Integer
            Dim iMax As Integer
            Dim sSql As String = ""
            Dim Column As New ColParamDefStruct
            Dim sSeparator As String = ";"

            iMax = _colColumns.Count - 1
            For i = 0 To iMax
                Column = _colColumns.Item(i)
                If Column.Visible Then
                    sSql = sSql & IIf(sSql.Length = 0, "", sSeparator) & Column.Name
                End If
            Next
            Return sSql
        End Function

        ''' <summary>
        ''' Doubles single quotes inside strings so the value stays inside its quoted SQL literal;
        ''' for example, a'b becomes a''b. Values that are not strings are returned unchanged.
        ''' </summary>
        Private Function EscapeSqlText(ByVal oValue As Object) As Object
            If TypeOf oValue Is String Then
                Return Replace(CStr(oValue), "'", "''")
            End If
            Return oValue
        End Function

        ''' <summary>
        ''' Converts a value to a decimal using the invariant culture, so the SQL text always uses
        ''' "." as the decimal point. For example, " 1e3 " becomes "1000". A string that does not
        ''' parse throws, and GetResult's Catch records the error.
        ''' </summary>
        Private Function SqlNumber(ByVal oValue As Object) As String
            Dim dValue As Decimal
            If TypeOf oValue Is String Then
                dValue = Decimal.Parse(CStr(oValue).Trim, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture)
            Else
                dValue = Convert.ToDecimal(oValue, Globalization.CultureInfo.InvariantCulture)
            End If
            Return dValue.ToString(Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' Returns Nothing on any failure, with ErrorFound set and Status holding the message.
        ''' claveAnterior is pasted into the SQL text as-is, so it must already be a valid SQL
        ''' literal.
        ''' </summary>
        Public Function GetResult(Optional ByVal sEmpresa As String = "", Optional ByVal paginar As Integer = 0, Optional clavePagina As String = "", Optional ByRef claveAnterior As String = "") As DataSet Implements IResultProvider.GetResult
            Dim oDr As SQL
            _ErrorFound = False
            Dim sSql As String = ""
            Dim resWHERE As String = ""
            Dim resORDER As String = ""
            Dim resBODY As String = ""
            Dim Column As New ColParamDefStruct
            Dim ds As DataSet = Nothing
            Dim i, j, iPosWhere, iPosOrder As Integer
            Dim bWhere As Boolean
            Try
                ' Inserts a constant column after the first SELECT. For example, "SELECT a FROM t"
                ' becomes "SELECT 'FALSE' 'check', a FROM t". Any text before that SELECT is
                ' dropped. If no SELECT is found, Mid gets a start of 0 and throws into the Catch.
                If _Tipo = "SE" Then
                    iPosWhere = InStr(UCase(_SqlCommand), "SELECT")
                    sSql = Mid(_SqlCommand, iPosWhere, 6) & " 'FALSE' 'check'," & Mid(_SqlCommand, iPosWhere + 6, _SqlCommand.Length - iPosWhere + 6)
                Else
                    sSql = _SqlCommand
                End If
                bWhere = False
                ' Conditions are collected here as a chain of " and ..." pieces, then attached to
                ' an existing WHERE or a generated one.
                resWHERE = " "
                If Tipo = "SE" Then
                    For i = 0 To _colParams.Count - 1
                        Column = _colParams(i)
                        ' Under Option Strict Off, a Nothing bound compares equal to "", so unset
                        ' bounds are skipped. Only STRING and NUMERIC types produce range
                        ' conditions; other types are ignored.
                        If (Column.valueSE_D <> "" Or Column.valueSE_H <> "") And Column.VisibleParam Then
                            Select Case Column.pType
                                Case "STRING"

                                    If Column.valueSE_D <> "" Then
                                        resWHERE = resWHERE & " and " & Column.sourceColumn & " >='" & EscapeSqlText(Column.valueSE_D) & "'"
                                    End If
                                    If Column.valueSE_H <> "" Then
                                        resWHERE = resWHERE & " and " & Column.sourceColumn & " <='" & EscapeSqlText(Column.valueSE_H) & "'"
                                    End If
                                Case "NUMERIC"
                                    If Column.valueSE_D <> "" Then
                                        resWHERE = resWHERE & " and " & Column.sourceColumn & " >= " & SqlNumber(Column.valueSE_D) & ""
                                    End If
                                    If Column.valueSE_H <> "" Then
                                        resWHERE = resWHERE & " and " & Column.sourceColumn & " <=" & SqlNumber(Column.valueSE_H) & ""
                                    End If

                            End Select

                        End If
                    Next
                End If
                For i = 0 To _colParams.Count - 1
                    Column = _colParams(i)
                    ' Each visible filter with a value adds one condition. For STRING with
                    ' bLIKEPARAM the condition is a prefix match, so the value ab gives like
                    ' 'ab%'.
                    If Column.value <> "" And Column.VisibleParam Then
                        Select Case Column.pType
                            Case "STRING"
                                If Column.bLIKEPARAM = True Then
                                    resWHERE = resWHERE & " and " & Column.sourceColumn & " like '" & EscapeSqlText(Column.value) & "%'"
                                Else
                                    resWHERE = resWHERE & " and " & Column.sourceColumn & "='" & EscapeSqlText(Column.value) & "'"
                                End If
                            Case "NUMERIC"
                                ' bMAYORNUMBERPARAM is checked before bMENORNUMBERPARAM, and
                                ' bIGUALNUMBERPARAM adds equality to either. For example, value 10
                                ' with MAYOR and IGUAL set gives ">= 10". With neither MAYOR nor
                                ' MENOR set the condition is "= 10".
                                If Column.bMAYORNUMBERPARAM = True Then
                                    If Column.bIGUALNUMBERPARAM = True Then
                                        resWHERE = resWHERE & " and " & Column.sourceColumn & " >= " & SqlNumber(Column.value) & ""
                                    Else
                                        resWHERE = resWHERE & " and " & Column.sourceColumn & " > " & SqlNumber(Column.value) & ""
                                    End If
                                Else
                                    If Column.bMENORNUMBERPARAM = True Then
                                        If Column.bIGUALNUMBERPARAM = True Then
                                            resWHERE = resWHERE & " and " & Column.sourceColumn & "<=" & SqlNumber(Column.value) & ""
                                        Else
                                            resWHERE = resWHERE & " and " & Column.sourceColumn & "<" & SqlNumber(Column.value) & ""
                                        End If
                                    Else
                                        resWHERE = resWHERE & " and " & Column.sourceColumn & "=" & SqlNumber(Column.value) & ""
                                    End If
                                End If

                            ' Any other pType is compared as an escaped quoted string.
                            Case Else
                                resWHERE = resWHERE & " and " & Column.sourceColumn & "='" & EscapeSqlText(Column.value) & "'"
                        End Select

                    End If
                Next
                ' Without WHERE in the text, " WHERE 1=1 " is prefixed so every collected
                ' condition can start with " and ".
                iPosWhere = InStr(UCase(sSql), "WHERE")
                If iPosWhere = 0 Then
                    resWHERE = " WHERE 1=1 " & resWHERE
                End If
                ' Conditions must come before the last ORDER BY. With "SELECT a FROM t ORDER BY a"
                ' and filter cod = X, the result is "SELECT a FROM t  WHERE 1=1   and cod='X'
                ' ORDER BY a".
                iPosOrder = InStrRev(UCase(sSql), "ORDER BY")

                If iPosOrder <> 0 Then
                    resBODY = Mid(sSql, 1, iPosOrder - 1)
                    resORDER = Mid(sSql, iPosOrder, sSql.Length)
                    sSql = resBODY & " " & resWHERE & " " & resORDER
                Else
                    sSql = sSql & resWHERE
                End If

                ' Paging applies only when an ORDER BY exists and the text has no SELECT TOP. Only
                ' the first SELECT is replaced, case-insensitively, with SELECT TOP paginar.
                If paginar > 0 Then ' Si se está paginando
                    If InStr(UCase(sSql), "SELECT TOP") = 0 And iPosOrder <> 0 Then
                        sSql = Replace(sSql, "SELECT ", "SELECT TOP " & Trim(paginar) & " ", 1, 1, CompareMethod.Text)
                        If InStr(sSql.ToUpper(), "/*WHR-PAG*/") > 0 Then
                            sSql = Replace(sSql, "/*WHR-PAG*/", clavePagina & " > " & claveAnterior & " AND ", 1, -1, CompareMethod.Text)
                        Else
                            sSql = Left(sSql, UCase(sSql).LastIndexOf("WHERE")) & Replace(sSql, "WHERE ", "WHERE " & clavePagina & " > " & claveAnterior & " AND ", UCase(sSql).LastIndexOf("WHERE"), 1, CompareMethod.Text)
                        End If


                    End If

                End If

                oDr = New SQL
                ' Uses whatever connection SetConnectionParams stored, so that call must come
                ' before this one.
                oDr.Open(_SqlConexion, Nothing)
                oDr.ClearParameter()
                oDr.tSql = sSql
                ds = oDr.GetDataSet()
            Catch e As Exception
                _ErrorFound = True
                _Status = e.Message
            End Try

            Return ds
        End Function
        ''' <summary>
        ''' Clears both lists in place and both command texts. _Tipo, the connection and the
        ''' settings are kept.
        ''' </summary>
        Public Function Reset() As Boolean Implements IResultProvider.Reset
            _colColumns.Clear()
            _colParams.Clear()
            _CommandName = ""
            _SqlCommand = ""
        End Function
        ''' <summary>
        ''' Calls Reset first, so columns and filters must be added after this call, not before.
        ''' </summary>
        Public Function SetCommand(ByVal sCommandName As String) As Boolean Implements IResultProvider.SetCommand
            Reset()
            _CommandName = sCommandName
        End Function
        ''' <summary>
        ''' Also calls Reset, which discards earlier AddColumn and AddParamDef definitions. The
        ''' usual order is SetSqlCommand, then AddColumn or AddParamDef, then GetResult.
        ''' </summary>
        Public Function SetSqlCommand(ByVal sSqlCommand As String) As Boolean Implements IResultProvider.SetSqlCommand
            Reset()
            _SqlCommand = sSqlCommand
        End Function
    End Class
