Imports ElvavelConfig.Settings

Imports flexygo.xml.ResultProvider
Imports System.Data.SqlClient
Imports WIntegracionCore

''' <summary>
''' Holds the column and filter definitions for one query and builds the final SELECT from them.
''' Callers set the SQL with SetSqlCommand first, because it clears both lists, then add columns,
''' supply a connection with SetConnectionParams and call GetResult, which reports failures through
''' ErrorFound and Status instead of throwing them.
''' </summary>
Public Class CResultProvider
    Implements IResultProvider

    ''' <summary>
    ''' Every column added, in call order; GetLstFieldNames and GetLstHeaders walk it and keep only
    ''' the entries marked Visible.
    ''' </summary>
    Private _colColumns As New ArrayList()
    ''' <summary>
    ''' Filter definitions that GetResult turns into WHERE conditions; AddColumn adds one here only
    ''' when bWithParameter is set, and AddParamDef adds one on each call.
    ''' </summary>
    Private _colParams As New ArrayList()
    Private _CommandName As String = ""
    ''' <summary>
    ''' Base SELECT text set by SetSqlCommand; GetResult never changes it and builds a new string
    ''' from it on each call.
    ''' </summary>
    Private _SqlCommand As String = ""
    ''' <summary>
    ''' Mode string; GetResult treats SE specially (a check column and from/to ranges), and any
    ''' other value runs the plain query with single-value filters.
    ''' </summary>
    Private _Tipo As String = "F8"
    Private _SqlConexion As SqlClient.SqlConnection
    Private sConnectionString As String = ""
    ''' <summary>
    ''' Set to False at the start of each GetResult and to True when that call catches an exception,
    ''' whose message goes into _Status.
    ''' </summary>
    Private _ErrorFound As Boolean
    Private _Status As String
    Private _oConfig As ElvavelConfig.Settings

    ReadOnly Property ErrorFound As Boolean
        Get
            Return _ErrorFound
        End Get
    End Property

    ReadOnly Property Status As String
        Get
            Return _Status
        End Get
    End Property

    ''' <summary>
    ''' Only the settings object is stored; the company, user and connection arguments are accepted
    ''' but not kept.
    ''' </summary>
    Public Sub SetConfig(ByVal oConf As ElvavelConfig.Settings, Optional ByVal sEmpresa As String = "", Optional ByVal sUsuario As String = "", Optional ByVal sCnn As String = "")
        _oConfig = oConf
    End Sub

    Public Property Tipo As String Implements IResultProvider.Tipo
        Get
            Return _Tipo
        End Get
        Set(value As String)
            _Tipo = value
        End Set
    End Property

    ''' <summary>
    ''' The connection is stored as given, and GetResult opens its query on it, so this must be
    ''' called before GetResult.
    ''' </summary>
    Public Function SetConnectionParams(ByVal sConexion As SqlClient.SqlConnection) As Boolean
        _SqlConexion = sConexion
    End Function

    ''' <summary>
    ''' Adds a column definition and, when bWithParameter is True, a second entry with the same
    ''' values to _colParams. In that copy Visible takes bVisibleParam rather than bVisibleCol, so a
    ''' column can be hidden in the list yet still filter. Value is the single filter value;
    ''' ValueSE_D and ValueSE_H are the lower and upper bounds used in SE mode.
    ''' </summary>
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
                            Optional ByVal bMAYORNUMBERPARAM As Boolean = False, _
                            Optional ByVal bMENORNUMBERPARAM As Boolean = False, _
                            Optional ByVal bIGUALNUMBERPARAM As Boolean = False) As ColParamDefStruct Implements IResultProvider.AddColumn
        Dim newColumn As New ColParamDefStruct
        Dim newParam As ColParamDefStruct

        ' An empty or blank source falls back to the display name, so sourceColumn always holds
        ' text that can go into the SQL and the field list.
        If sSource.Trim.Length = 0 Then sSource = sName
        newColumn.Name = sName
        ' Length is narrowed to Int16, so a value above 32767 makes CType throw OverflowException.
        newColumn.length = CType(Length, Int16)
        newColumn.sourceColumn = sSource
        newColumn.key = sKey
        newColumn.pType = tType
        newColumn.bLIKEPARAM = bLIKEPARAM
        newColumn.size = 0
        newColumn.value = Value
        newColumn.valueSE_D = ValueSE_D
        newColumn.valueSE_H = ValueSE_H
        newColumn.Visible = bVisibleCol
        newColumn.WithParameter = bWithParameter
        newColumn.VisibleParam = bVisibleParam
        newColumn.Alignment = sAlignment
        newColumn.bMAYORNUMBERPARAM = bMAYORNUMBERPARAM
        newColumn.bMENORNUMBERPARAM = bMENORNUMBERPARAM
        newColumn.bIGUALNUMBERPARAM = bIGUALNUMBERPARAM

        _colColumns.Add(newColumn)
        If bWithParameter Then
            newParam = New ColParamDefStruct
            newParam.Name = sName
            newParam.length = CType(Length, Int16)
            newParam.sourceColumn = sSource
            newParam.key = sKey
            newParam.pType = tType
            newParam.size = 0
            newParam.value = Value
            newParam.valueSE_D = ValueSE_D
            newParam.valueSE_H = ValueSE_H
            newParam.Visible = bVisibleParam
            newParam.WithParameter = bWithParameter
            newParam.VisibleParam = bVisibleParam
            newParam.Alignment = sAlignment
            newParam.bLIKEPARAM = bLIKEPARAM
            newParam.bMAYORNUMBERPARAM = bMAYORNUMBERPARAM
            newParam.bMENORNUMBERPARAM = bMENORNUMBERPARAM
            newParam.bIGUALNUMBERPARAM = bIGUALNUMBERPARAM
            _colParams.Add(newParam)
        End If

        Return newColumn
    End Function

    ''' <summary>
    ''' Adds a filter entry only, with no matching column, so it never appears in the field or
    ''' header lists.
    ''' </summary>
    Public Function AddParamDef(ByVal sName As String, _
                                Optional ByVal Value As Object = Nothing, _
                                Optional ByVal sSource As String = "", _
                                Optional ByVal sKey As Boolean = False, _
                                Optional ByVal Visible As Boolean = False, _
                                Optional ByVal Length As Integer = 0, _
                                Optional ByVal tType As String = "") As ColParamDefStruct Implements IResultProvider.AddParamDef


        Dim newParam As New ColParamDefStruct

        If sSource.Trim.Length = 0 Then sSource = sName

        newParam.Name = sName
        newParam.length = CType(Length, Int16)
        newParam.sourceColumn = sSource
        newParam.key = sKey
        newParam.pType = tType
        newParam.size = 0
        newParam.value = Value
        newParam.Visible = Visible

        _colParams.Add(newParam)

        Return newParam
    End Function

    Property colColumns() As ArrayList Implements IResultProvider.colColumns
        Get
            Return _colColumns
        End Get
        Set(ByVal Value As ArrayList)
            _colColumns = Value
        End Set
    End Property

    Property colParams() As ArrayList Implements IResultProvider.colParams
        Get
            Return _colParams
        End Get
        Set(ByVal value As ArrayList)
            _colParams = value
        End Set
    End Property

    ''' <summary>
    ''' Joins the sourceColumn of each visible column with semicolons, in insertion order. Example:
    ''' columns COD (visible), INTERNO (hidden) and NOMBRE (visible) give COD;NOMBRE, and no visible
    ''' columns give an empty string.
    ''' </summary>
    Public Function GetLstFieldNames() As String Implements IResultProvider.GetLstFieldNames
        Dim sNames As String = ""
        Dim i As Integer, iMax As Integer
        Dim sData As New ColParamDefStruct
        iMax = _colColumns.Count - 1
        For i = 0 To iMax
            sData = CType(_colColumns.Item(i), ColParamDefStruct)
            If sData.Visible Then
                ' The separator is added only once sNames is non-empty, so the result has no
                ' leading or trailing semicolon.
                sNames = sNames & IIf(sNames.Length = 0, "", ";") & sData.sourceColumn
            End If
        Next

        Return sNames
    End Function

    ''' <summary>
    ''' Same walk as GetLstFieldNames, but it joins the display Name, so both strings have the same
    ''' count and order and the Nth header belongs to the Nth field.
    ''' </summary>
    Public Function GetLstHeaders() As String Implements IResultProvider.GetLstHeaders
        Dim sNames As String = ""
        Dim i As Integer, iMax As Integer
        Dim sData As New ColParamDefStruct
        Dim sVar As String = ";"
        iMax = _colColumns.Count - 1
        For i = 0 To iMax
            sData = CType(_colColumns.Item(i), ColParamDefStruct)
            If sData.Visible Then
                sNames = sNames & IIf(sNames.Length = 0, "", sVar) & sData.Name
            End If
        Next

        Return sNames
    End Function

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal; O'Neil becomes
    ''' O''Neil.
    ''' </summary>
    Private Function EscaparComillas(ByVal valor As Object) As String
        Return Replace(CStr(valor), "'", "''")
    End Function

    ''' <summary>
    ''' Parses with the invariant culture, so the decimal point is a dot whatever the machine's
    ''' locale. ' 12.50 ' returns 12.50, while '1,5' fails and throws FormatException, which
    ''' GetResult catches and reports through Status.
    ''' </summary>
    Private Function ValorNumerico(ByVal valor As Object) As String
        Dim dValor As Decimal
        If Not Decimal.TryParse(CStr(valor).Trim, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, dValor) Then
            Throw New FormatException("Valor numérico no válido: " & CStr(valor))
        End If
        Return dValor.ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Builds and runs the query; sEmpresa is not used. With paginar above zero and an ORDER
    ''' clause, it asks for at most paginar rows whose clavePagina column is greater than
    ''' claveAnterior. claveAnterior is pasted into the SQL as written, so the caller must pass it
    ''' already quoted. Returns Nothing when any step throws.
    ''' </summary>
    Public Function GetResult(Optional ByVal sEmpresa As String = "", _
                              Optional ByVal paginar As Integer = 0, _
                            Optional ByVal clavePagina As String = "", _
                            Optional ByRef claveAnterior As String = "") As System.Data.DataSet Implements IResultProvider.GetResult
        Dim Par As New ColParamDefStruct
        Dim rDS As DataSet = Nothing
        ' Reset on each call so a previous failure does not stick to a later successful call.
        _ErrorFound = False
        Dim sSQL As String = ""
        rDS = Nothing

        Try
            Dim j As Integer
            Dim i As Integer
            Dim iWhere As Integer
            Dim iOrderBy As Integer
            Dim oSql As SQL
            Dim sqlOrderBy As String
            Dim sqlNotOrderBy As String


            ' In SE mode a constant 'FALSE' column named check goes right after the first SELECT;
            ' SELECT a FROM t becomes SELECT 'FALSE' 'check', a FROM t.
            If _Tipo = "SE" Then
                iWhere = InStr(UCase(_SqlCommand), "SELECT")
                sSQL = Mid$(_SqlCommand, iWhere, 6) & " 'FALSE' 'check'," & Mid$(_SqlCommand, iWhere + 6, _SqlCommand.Length - iWhere + 6)
            Else
                sSQL = _SqlCommand
            End If
            Dim SQLWhere As Boolean = False
            ' Starts with a space and collects each condition as ' and ...', so it can follow
            ' either an existing WHERE or the WHERE 1=1 added below.
            Dim sSQLParam As String = " "
            Dim ciValor As String

            ' SE ranges: a non-empty from value gives >= and a non-empty to value gives <=. They
            ' apply only to STRING and NUMERIC parameters with VisibleParam set; other types get
            ' no range.
            If Tipo = "SE" Then
                For j = 0 To _colParams.Count - 1
                    Par = CType(Me._colParams.Item(j), ColParamDefStruct)
                    If (Par.valueSE_D <> "" Or Par.valueSE_H <> "") And Par.VisibleParam Then
                        ciValor = Par.pType
                        If ciValor = "STRING" Then
                            If Par.valueSE_D <> "" Then sSQLParam = sSQLParam & " and " & Par.sourceColumn & " >='" & EscaparComillas(Par.valueSE_D) & "'"
                            If Par.valueSE_H <> "" Then sSQLParam = sSQLParam & " and " & Par.sourceColumn & " <='" & EscaparComillas(Par.valueSE_H) & "'"
                        ElseIf ciValor = "NUMERIC" Then
                            If Par.valueSE_D <> "" Then sSQLParam = sSQLParam & " and " & Par.sourceColumn & " >= " & ValorNumerico(Par.valueSE_D) & ""
                            If Par.valueSE_H <> "" Then sSQLParam = sSQLParam & " and " & Par.sourceColumn & " <=" & ValorNumerico(Par.valueSE_H) & ""
                        End If
                    End If
                Next
            End If

            ' Second pass, in every mode: the single value becomes one condition per parameter.
            ' STRING gets a LIKE prefix match or equality, NUMERIC gets a comparison chosen by the
            ' flags, and any other type gets a quoted equality.
            For i = 0 To _colParams.Count - 1
                Par = CType(Me._colParams.Item(i), ColParamDefStruct)
                If Par.value <> "" And Par.VisibleParam Then
                    ciValor = Par.pType
                    If ciValor = "STRING" Then
                        If (Par.bLIKEPARAM) Then
                            sSQLParam = sSQLParam & " and " & Par.sourceColumn & " like '" & EscaparComillas(Par.value) & "%'"
                        Else
                            sSQLParam = sSQLParam & " and " & Par.sourceColumn & "='" & EscaparComillas(Par.value) & "'"
                        End If
                    ElseIf ciValor = "NUMERIC" Then
                        ' MAYOR is checked before MENOR, so when both flags are set the condition
                        ' is > or >=, and IGUAL only adds the equals sign. Example: MAYOR and
                        ' IGUAL with value 10 on column col give ' and col >= 10'.
                        If Par.bMAYORNUMBERPARAM = "TRUE" Then
                            If Par.bIGUALNUMBERPARAM = "TRUE" Then
                                sSQLParam = sSQLParam & " and " & Par.sourceColumn & " >= " & ValorNumerico(Par.value) & ""
                            Else
                                sSQLParam = sSQLParam & " and " & Par.sourceColumn & " > " & ValorNumerico(Par.value) & ""
                            End If
                        ElseIf Par.bMENORNUMBERPARAM = "TRUE" Then
                            If Par.bIGUALNUMBERPARAM = "TRUE" Then
                                sSQLParam = sSQLParam & " and " & Par.sourceColumn & "<=" & ValorNumerico(Par.value) & ""
                            Else
                                sSQLParam = sSQLParam & " and " & Par.sourceColumn & "<" & ValorNumerico(Par.value) & ""
                            End If
                        Else
                            sSQLParam = sSQLParam & " and " & Par.sourceColumn & "=" & ValorNumerico(Par.value) & ""
                        End If
                    Else
                        sSQLParam = sSQLParam & " and " & Par.sourceColumn & "='" & EscaparComillas(Par.value) & "'"
                    End If
                End If
            Next

            ' Any occurrence of WHERE in the text counts, in any case; without one, WHERE 1=1 is
            ' put in front so the leading ' and' of each condition stays valid.
            iWhere = InStr(UCase(sSQL), "WHERE")
            If iWhere = 0 Then
                sSQLParam = " WHERE 1=1 " & sSQLParam
            End If

            ' The conditions go just before the ORDER text so sorting stays last. Example: SELECT
            ' a FROM t ORDER BY a with a LIKE filter X on c becomes, spacing aside, SELECT a FROM
            ' t WHERE 1=1 and c like 'X%' ORDER BY a.
            iOrderBy = InStr(UCase(sSQL), "ORDER")
            If iOrderBy <> 0 Then
                sqlNotOrderBy = Mid(sSQL, 1, iOrderBy - 1)
                sqlOrderBy = Mid(sSQL, iOrderBy, sSQL.Length)
                sSQL = sqlNotOrderBy & " " & sSQLParam & " " & sqlOrderBy
            Else
                sSQL = sSQL & sSQLParam
            End If

            ' Paging needs an ORDER clause and no existing SELECT TOP; otherwise paginar is
            ' ignored and all rows are returned.
            If paginar > 0 Then
                If InStr(UCase(sSQL), "SELECT TOP") = 0 And iOrderBy <> 0 Then
                    ' Only the first SELECT, matched in any case, gets TOP n; with paginar 50 it
                    ' reads SELECT TOP 50.
                    sSQL = Replace(sSQL, "SELECT ", "SELECT TOP " & Trim(paginar) & " ", 1, 1, CompareMethod.Text)

                    ' The text before the last WHERE is kept. Replace with a start position
                    ' returns only the part from that position on, with the key condition inserted
                    ' after that WHERE. With clavePagina cod and claveAnterior '', the tail reads
                    ' WHERE cod > '' AND 1=1.
                    Dim ssqlinicio As String = Left(sSQL, sSQL.LastIndexOf("WHERE", StringComparison.OrdinalIgnoreCase))

                    sSQL = ssqlinicio & Replace(sSQL, "WHERE ", "WHERE " & clavePagina & " > " & claveAnterior & " AND ", sSQL.LastIndexOf("WHERE", StringComparison.OrdinalIgnoreCase), 1, CompareMethod.Text)
                End If
            End If

            ' The query runs through the SQL helper on the connection from SetConnectionParams;
            ' parameters are cleared and the full text is set before GetDataSet is read.
            oSql = New SQL


            oSql.Open(_SqlConexion, Nothing)
            oSql.ClearParameter()
            oSql.tSql = sSQL
            rDS = oSql.GetDataSet

        Catch ex As Exception
            _ErrorFound = True
            _Status = ex.Message
        End Try
        Return rDS
    End Function

    ''' <summary>
    ''' Clears both lists and both command strings; the connection, the mode and the error state are
    ''' kept.
    ''' </summary>
    Public Function Reset() As Boolean Implements IResultProvider.Reset
        _colColumns.Clear()
        _colParams.Clear()
        _CommandName = ""
        _SqlCommand = ""
    End Function

    ''' <summary>
    ''' Calls Reset first, so anything added before is dropped; _CommandName is stored, but
    ''' GetResult reads only _SqlCommand.
    ''' </summary>
    Public Function SetCommand(ByVal sCommandName As String) As Boolean Implements IResultProvider.SetCommand
        Reset()
        _CommandName = sCommandName
    End Function

    ''' <summary>
    ''' Also resets, so it must come before the AddColumn and AddParamDef calls, as CtrlF8.F8 does.
    ''' </summary>
    Public Function SetSqlCommand(ByVal sSqlCommand As String) As Boolean Implements IResultProvider.SetSqlCommand
        Reset()
        _SqlCommand = sSqlCommand
    End Function

End Class
