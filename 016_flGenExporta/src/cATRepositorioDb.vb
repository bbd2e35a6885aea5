' Reads and maintains the mapping tables that drive an export. ATCODIGOS rows link a source Area,
' Tabla and DatoSql to a Tabla_Destino and Campo_Destino, ATTiposDestino describes each
' destination field, and ATMapTDoctos links an area to a document type. SetConfig must run first,
' because it configures the single DataAccess object that runs every query and statement in the
' class. Query text is built by concatenation, with an optional UsrEsquema schema prefix and with
' single quotes doubled in most string values. Some methods trap failures into the shared oStatus,
' which each of them clears at the start of a call; the rest let exceptions reach the caller.
Imports welreLix
Imports welreLix.elvavelDAL

Public Class cATRepositorioDb

    ''' <summary>
    ''' Default company code. GetSqlDataMap falls back to it when the caller passes a blank company,
    ''' and SetConfig overwrites it on every call.
    ''' </summary>
    Public TEmpresa As String = ""
    Public sUsuario As String = ""

    ''' <summary>
    ''' Shared by every method that clears it, so ErrorFound and Status only describe the most
    ''' recent of those calls.
    ''' </summary>
    Dim oStatus As New welreLix.valsaVik.StatusDescriptor
    ReadOnly Property ErrorFound() As Boolean
        Get
            Return oStatus.ErrorFound
        End Get
    End Property
    Public ReadOnly Property Status() As String
        Get
            Return oStatus.Status
        End Get
    End Property

    Dim _oDAL As New welreLix.elvavelDAL.DataAccess
    Dim _oConfig As ElvavelConfig.Settings
    Dim sUsrEsquema As String = ""
    ''' <summary>
    ''' Must be called before any query method. Otherwise _oDAL has no settings and no connection
    ''' string.
    ''' </summary>
    Public Sub SetConfig(oConf As ElvavelConfig.Settings, Optional sEmpresa As String = "", Optional strUsuario As String = "", Optional sCnn As String = "", Optional strUserSchema As String = "")

        _oConfig = oConf
        TEmpresa = sEmpresa
        sUsuario = strUsuario
        sUsrEsquema = strUserSchema
        _oDAL.SetConfig(_oConfig)
        ' The connection string from the settings takes precedence. sCnn is used only when the
        ' settings leave it blank.
        If _oDAL.ConnectionString.Trim.Length = 0 Then
            _oDAL.ConnectionString = sCnn
        End If

    End Sub
    ''' <summary>
    ''' Fills oColl with one cTable per distinct destination table of the enabled mappings, keyed by
    ''' table name. Each table gets the fields of its ATTiposDestino rows. The result is True unless
    ''' an exception is caught into oStatus.
    ''' </summary>
    Public Function GetCollTablasDestino(ByRef oColl As Collection, strArea As String, Optional sTipoDocto As String = "", Optional sEmpresa As String = "", Optional sUsuario As String = "") As Boolean

        Dim bOk As Boolean = True

        oStatus.Clear()
        oStatus.SetContext("Al intentar recuperar colección de Tablas Destino")

        Try
            Dim oDs As DataSet
            ' With sDistFld given, the select list becomes "Distinct Area,Tabla_destino", so a
            ' table mapped in two areas comes back as two rows.
            oDs = GetDCDataMap(strArea, , sTipoDocto, sEmpresa, , "Area,Tabla_destino", False)
            ' Exit Function leaves the Boolean result at its default, so a failed query returns
            ' False.
            If oDs Is Nothing Then Exit Function

            If oColl Is Nothing Then
                oColl = New Collection
            End If
            ' A caller's collection is reused and emptied, never appended to.
            oColl.Clear()

            Dim i As Integer = 0
            Dim iLargo As Integer
            Dim iLinea As Integer
            Dim sCampo As String
            Dim sEval As String
            Dim sTipo As String
            Dim sNomTipo As String
            Dim sIdIntNuevo As Integer
            Dim sIdInterno As String
            Dim oTable As cTable
            Dim oCampo As cCampo
            Dim sCorrelativoDestino As String
            Dim oDsCampos As DataSet

            For i = 0 To oDs.Tables(0).Rows.Count - 1
                oTable = New cTable
                oTable.Nombre = oDs.Tables(0).Rows(i)("Tabla_destino")
                strArea = oDs.Tables(0).Rows(i)("Area")
                sCorrelativoDestino = Me.GetNombreCorrelativoDestino(oTable.Nombre)
                ' Collection.Add throws on a key that is already present. A table returned for two
                ' areas therefore jumps to the Catch, and the method returns False with oStatus
                ' set.
                oColl.Add(oTable, oTable.Nombre)
                GetDCCamposDestino(oDsCampos, oTable.Nombre)

                If Not oDsCampos Is Nothing Then
                    For iLinea = 0 To oDsCampos.Tables(0).Rows.Count - 1
                        sCampo = oDsCampos.Tables(0).Rows(iLinea)("Campo")
                        sNomTipo = oDsCampos.Tables(0).Rows(iLinea)("NombreTipo")
                        sTipo = oDsCampos.Tables(0).Rows(iLinea)("Tipo")
                        sEval = valsaVik.valsaVik.GetDbVal(oDsCampos.Tables(0).Rows(iLinea)("Eval"), "String")
                        iLargo = oDsCampos.Tables(0).Rows(iLinea)("Largo")
                        sIdInterno = oDsCampos.Tables(0).Rows(iLinea)("IdInterno")
                        ' IdInterno is converted to Integer here, so a non-numeric value throws
                        ' and ends in the Catch.
                        sIdIntNuevo = sIdInterno
                        oCampo = New cCampo
                        oCampo.Nombre = sCampo
                        oTable.AddCampo(oCampo.Nombre, False, sNomTipo, False, sTipo, "", False, False, iLargo, sEval, sIdIntNuevo)
                    Next
                End If
            Next
        Catch ex As Exception
            bOk = False
            oStatus.SetStatus(ex)
        End Try

        Return bOk
    End Function
    ''' <summary>
    ''' Turns the destination fields into a SELECT column list. When grouping applies, it also
    ''' returns the GROUP BY list through sLstGroup. For example, Monto with OperAgrupa "SUM" and
    ''' OrdenAgrupa 0 becomes "SUM(Monto) As Monto". Fecha with OrdenAgrupa 1 becomes plain "Fecha"
    ''' in both lists.
    ''' </summary>
    Friend Function GetCollCamposTablaDestino(ByRef sLst As String, sNombreTablaDestino As String, Optional ByRef sLstGroup As String = "") As Boolean

        Dim bOk As Boolean = True
        sLst = ""
        sLstGroup = ""

        Dim oColl As New Collection
        Dim bAgrupa As Boolean = False
        Dim sOperAgrupa As String = ""

        ' bAgrupa comes back True when at least one field has a non-zero OrdenAgrupa. Only then do
        ' operators and aliases get applied.
        bOk = GetCollCamposTablaDestino(oColl, sNombreTablaDestino, bAgrupa)

        Dim oCampo As cCampo
        For Each oCampo In oColl
            If Not bAgrupa Then
                sLst = sLst & IIf(sLst.Length > 0, ",", "") & oCampo.Nombre
            Else
                sOperAgrupa = ""
                ' Fields with OrdenAgrupa 0 are aggregated. Non-zero ones are grouping keys.
                If oCampo.OrdenAgrupa = 0 Then
                    If Not oCampo.OperAgrupa = "N" Then
                        ' "N" means no operator, which gives "Campo As Campo". A bare name such as
                        ' "MAX" gets "(" appended. A value that already contains "(" is kept as
                        ' written.
                        sOperAgrupa = IIf(oCampo.OperAgrupa.IndexOf("(") < 0, oCampo.OperAgrupa & "(", oCampo.OperAgrupa)
                    End If
                    ' An operator containing "*", such as "COUNT(*)", is a complete expression.
                    ' The field name is then used only as the alias, giving "COUNT(*) As Campo".
                    If sOperAgrupa.IndexOf("*") < 0 Then
                        sLst = sLst & IIf(sLst.Length > 0, ",", "") & sOperAgrupa & oCampo.Nombre & IIf(sOperAgrupa.Length = 0, " As " & oCampo.Nombre, ") As " & oCampo.Nombre)
                    Else
                        sLst = sLst & IIf(sLst.Length > 0, ",", "") & sOperAgrupa & " As " & oCampo.Nombre
                    End If
                Else
                    sLst = sLst & IIf(sLst.Length > 0, ",", "") & oCampo.Nombre
                    ' sLstGroup collects only the grouping fields, in Orden order.
                    sLstGroup = sLstGroup & IIf(sLstGroup.Length > 0, ",", "") & oCampo.Nombre
                End If
            End If
        Next

        Return bOk

    End Function
    ''' <summary>
    ''' oCollCampos must already exist, because it is cleared here and never created. This overload
    ''' always returns True. A failed query simply leaves the collection empty.
    ''' </summary>
    Friend Function GetCollCamposTablaDestino(ByRef oCollCampos As Collection, sNombreTablaDestino As String, Optional ByRef bAgrupa As Boolean = False) As Boolean

        oCollCampos.Clear()
        bAgrupa = False

        ' Orden = -1 keeps a row out of the field list. Sorting by Orden, then OrdenAgrupa, fixes
        ' the column order and the group-key order built from it.
        Dim sql As String = "Select * From " & IIf(UsrEsquema.Length > 0, UsrEsquema & ".", "") & "ATTiposDestino Where Tabla='$TABLA$' And Orden<>-1 Order By Orden, OrdenAgrupa"
        sql = sql.Replace("$TABLA$", sNombreTablaDestino.Replace("'", "''"))

        Dim oDs As DataSet
        oDs = _oDAL.ExecDataSet(sql, CommandType.Text)

        If Not oDs Is Nothing Then
            Dim drw As DataRow
            Dim oCampo As cCampo
            For Each drw In oDs.Tables(0).Rows
                oCampo = New cCampo
                With oCampo
                    .Nombre = drw("Campo")
                    .NombreTipo = drw("NombreTipo")
                    .OrdenAgrupa = drw("OrdenAgrupa")
                    ' Any single grouped field switches the whole table into aggregate mode.
                    If Not .OrdenAgrupa = 0 Then bAgrupa = True
                    .OperAgrupa = drw("OperAgrupa")
                    .Largo = drw("Largo")
                End With
                ' Keyed by Campo, so a field listed twice makes Add throw, and the exception
                ' reaches the caller.
                oCollCampos.Add(oCampo, oCampo.Nombre)
            Next
        End If

        Return True

    End Function


    Public Function CondTipoDocto() As String

        Dim sCond As String = ""

        Dim sql As String = "SELECT DatoSql FROM " & IIf(UsrEsquema.Length > 0, UsrEsquema & ".", "") & "ATCODIGOS WHERE Area='*' and Tabla='@@CondTipoDocto'"
        Dim oDs As DataSet
        oDs = _oDAL.ExecDataSet(sql, CommandType.Text)

        ' The value is taken from the first row, first column of the result.
        If Not oDs Is Nothing Then sCond = oDs.Tables(0).Rows(0)(0)

        Return sCond

    End Function
    Public Function GetCondAdicionalTblFte(sNombreTbl As String) As String

        Dim sCond As String = ""

        Dim sql As String = "SELECT DatoSql FROM " & IIf(UsrEsquema.Length > 0, UsrEsquema & ".", "") & "ATCODIGOS WHERE Area='*' and Tabla='@@CondAdic_" & sNombreTbl.Replace("'", "''") & "'"
        Dim oDs As DataSet
        oDs = _oDAL.ExecDataSet(sql, CommandType.Text)

        If Not oDs Is Nothing AndAlso oDs.Tables(0).Rows.Count > 0 Then sCond = oDs.Tables(0).Rows(0)(0)

        Return sCond

    End Function
    Public Function CondArea(strArea As String) As String

        Dim sCond As String = ""

        Dim sql As String = "SELECT DatoSql FROM " & IIf(UsrEsquema.Length > 0, UsrEsquema & ".", "") & "ATCODIGOS WHERE Area='" & strArea.Replace("'", "''") & "' and Tabla='@@CondArea'"
        Dim oDs As DataSet
        oDs = _oDAL.ExecDataSet(sql, CommandType.Text)

        If Not oDs Is Nothing Then sCond = oDs.Tables(0).Rows(0)(0)

        Return sCond

    End Function
    ''' <summary>
    ''' Runs the query built by GetSqlDataMap. It returns Nothing when an exception is caught, and
    ''' the cause is then available through Status.
    ''' </summary>
    Public Function GetDCDataMap(sArea As String, Optional ByVal sTablaDestino As String = "", Optional sTipoDocto As String = "", Optional sEmpresa As String = "",
                                 Optional sObligatorio As String = "", Optional ByVal sDistFld As String = "", Optional ByVal bAll As Boolean = False) As DataSet

        oStatus.Clear()

        Dim oDs As DataSet = Nothing

        Try

            Dim sql As String
            sql = GetSqlDataMap(sArea, sTablaDestino, sTipoDocto, sEmpresa, sObligatorio, sDistFld, bAll)
            oDs = _oDAL.ExecDataSet(sql, CommandType.Text)

        Catch ex As Exception

            oStatus.SetStatus(ex)

        End Try

        Return oDs

    End Function

    ''' <summary>
    ''' Builds the ATCODIGOS mapping query. For example, sArea "VEN" with a blank company and
    ''' TEmpresa "01" keeps only rows that are enabled and have both destination columns filled,
    ''' with Empresa='01' and Area='VEN'.
    ''' </summary>
    Public Function GetSqlDataMap(sArea As String, Optional ByVal sTablaDestino As String = "", Optional sTipoDocto As String = "", Optional ByVal strEmpresa As String = "",
                                  Optional sObligatorio As String = "", Optional ByVal sDistFld As String = "", Optional ByVal bAll As Boolean = False) As String

        Dim sql As New System.Text.StringBuilder

        ' A blank company falls back to TEmpresa. The Empresa filter is omitted only when both are
        ' blank.
        If strEmpresa.Trim.Length = 0 Then strEmpresa = TEmpresa

        With sql
            Dim sCampos As String = "Area, Tag, Tabla, DatoSql, Tabla_destino, Campo_Destino, Obligatorio"
            ' The distinct list replaces the default columns entirely, so callers receive only the
            ' columns they name.
            If sDistFld.Trim.Length > 0 Then
                sDistFld = "Distinct " & sDistFld
                sCampos = sDistFld
            End If
            .Append("SELECT  " & sCampos & " ")
            .Append("FROM " & IIf(UsrEsquema.Length > 0, UsrEsquema & ".", "") & "ATCODIGOS ")
            ' bAll drops every filter and returns the whole table ordered by Linea.
            If Not bAll Then
                .Append("Where len(Tabla_Destino)>0 and len(Campo_Destino)>0 ")
                .Append(" and Area<>'*' and len(Area)>0")
                .Append(" and Habilitado=1")
                If strEmpresa.Trim.Length > 0 Then
                    .Append(" and Empresa='$EMPRESA$' ")
                End If
                If sArea.Trim.Length > 0 Then
                    .Append(" and Area='$AREA$' ")
                End If
                If sObligatorio.Trim.Length > 0 Then
                    .Append(" and Obligatorio='$OBLIG$' ")
                End If
                ' The ORDER BY is added only when a destination table is given. Other filtered
                ' queries come back unordered.
                If sTablaDestino.Trim.Length > 0 Then
                    .Append(" and Tabla_Destino='$TBLDEST$' ")
                    .Append("Order By Tabla_Destino, Campo_Destino, Tabla ")
                End If
            Else
                .Append("Order By Linea, Tabla_Destino, Campo_Destino, Tabla ")
            End If
            ' Placeholders are substituted after the text is built. A placeholder that was never
            ' appended makes its Replace a no-op.
            .Replace("$AREA$", sArea.Replace("'", "''"))
            .Replace("$TBLDEST$", sTablaDestino.Replace("'", "''"))
            .Replace("$OBLIG$", sObligatorio.Replace("'", "''"))
            .Replace("$EMPRESA$", strEmpresa.Replace("'", "''"))
        End With

        Return sql.ToString

    End Function
    ''' <summary>
    ''' Returns the TipoDocto of the first ATMapTDoctos row for the area, or "" when there is none.
    ''' </summary>
    Public Function GetTipoDocto(sArea As String) As String

        Dim sNomTipoDocto As String = ""

        Dim sql As String = "Select * From " & IIf(UsrEsquema.Length > 0, UsrEsquema & ".", "") & "ATMapTDoctos Where Area='" & sArea.Replace("'", "''") & "'"
        Dim oDs As DataSet
        oDs = _oDAL.ExecDataSet(sql, CommandType.Text)

        If Not oDs Is Nothing Then
            If oDs.Tables(0).Rows.Count > 0 Then
                sNomTipoDocto = oDs.Tables(0).Rows(0)("TipoDocto")
            End If
        End If

        Return sNomTipoDocto


    End Function
    Friend Function GetSqlGetTipoDocto() As String

        Dim sql As String = ""

        ' The trailing newline lets the fragment be concatenated with the next statement.
        sql = "Select @CurTipoDocumento=TipoDocto From " & IIf(UsrEsquema.Length > 0, UsrEsquema & ".", "") & "ATMapTDoctos Where (Area=@Area Or Len(@Area)=0 Or @Area is Null)" & Environment.NewLine

        Return sql

    End Function
    Public Function GetNombreCorrelativoDestino(sTabla As String) As String

        Dim sCampoDestino As String = ""

        Dim sql As String = "Select * from " & IIf(UsrEsquema.Length > 0, UsrEsquema & ".", "") & "ATCodigos Where Area='*' and DatoSql='@@Correlativo' and tabla_destino='" & sTabla.Replace("'", "''") & "'"
        Dim oDs As DataSet
        oDs = _oDAL.ExecDataSet(sql, CommandType.Text)

        If oDs Is Nothing Then Return sCampoDestino

        If oDs.Tables(0).Rows.Count > 0 Then
            sCampoDestino = oDs.Tables(0).Rows(0)("campo_destino")
        End If

        Return sCampoDestino

    End Function
    ''' <summary>
    ''' sDefTipo receives the Tipo of the matching ATTiposDestino row, or "" when there is none. The
    ''' result is True in every case.
    ''' </summary>
    Public Function GetInfoDefCampoDestino(sTabla As String, sCampo As String, ByRef sDefTipo As String) As Boolean

        Dim bOk As Boolean = True
        sDefTipo = ""

        Dim sql As String = "Select * from " & IIf(UsrEsquema.Length > 0, UsrEsquema & ".", "") & "ATTiposDestino Where  tabla='" & sTabla.Replace("'", "''") & "' and Campo='" & sCampo.Replace("'", "''") & "'"
        Dim oDs As DataSet
        oDs = _oDAL.ExecDataSet(sql, CommandType.Text)

        If oDs Is Nothing Then Return bOk
        If oDs.Tables(0).Rows.Count > 0 Then
            sDefTipo = oDs.Tables(0).Rows(0)("Tipo")
        End If

        Return bOk

    End Function
    ''' <summary>
    ''' The result travels through oDs, which is Nothing if the query fails. A non-empty sCampo
    ''' narrows the result to that single field.
    ''' </summary>
    Public Function GetDCCamposDestino(ByRef oDs As DataSet, sTabla As String, Optional sCampo As String = "") As Boolean

        Dim bOk As Boolean = True

        Dim sTable As String = "Select * from " & IIf(UsrEsquema.Length > 0, UsrEsquema & ".", "") & "ATTiposDestino Where  tabla='" & sTabla.Replace("'", "''") & "'"

        If sCampo.Length > 0 Then
            sTable = sTable & " and Campo='" & sCampo.Replace("'", "''") & "'"
        End If

        oDs = _oDAL.ExecDataSet(sTable, CommandType.Text)

        Return bOk

    End Function


    ''' <summary>
    ''' Inserts or updates one ATCODIGOS row, keyed by Linea.
    ''' </summary>
    Public Function SaveATDataMap(iLinea As Integer, sCodEmpresa As String, sArea As String, sTag As String, sTabla As String, sDatoSql As String,
                          sObligatorio As String, sCampoDestino As String, sTablaDestino As String, iHabilitado As Integer) As Boolean

        Dim bOk As Boolean = True
        Dim sFld As New System.Text.StringBuilder

        oStatus.Clear()
        oStatus.SetContext("Al intentar Grabar Registro de ATCodigos")

        Try

            Dim sCampos As String = "Linea,Empresa,Area,Tag,Tabla,DatoSql,Campo_Destino,Tabla_Destino,Habilitado,Obligatorio"
            Dim sql As String
            Dim bInsert As Boolean = False

            ' iLinea -1 means a new row. It takes the current maximum plus one, for example 41
            ' becomes 42, or 1 for an empty table.
            If iLinea = -1 Then
                bOk = GetMaxLineaATDataMap(iLinea)
                If bOk Then
                    iLinea = iLinea + 1
                End If
                bInsert = True
            End If

            ' GetQVal doubles the quotes of each value it quotes, DatoSql's too.

            With sFld
                ' For an insert the values are bare and must follow the order of sCampos. For an
                ' update each value is prefixed with its "Column=", so the same builder produces
                ' both statement forms.
                .Append(IIf(Not bInsert, "Linea=", "") & iLinea)
                .Append(", ")
                .Append(IIf(Not bInsert, "Empresa=", "") & valsaVik.valsaVik.GetQVal(sCodEmpresa))
                .Append(", ")
                .Append(IIf(Not bInsert, "Area=", "") & valsaVik.valsaVik.GetQVal(sArea))
                .Append(", ")
                .Append(IIf(Not bInsert, "Tag=", "") & valsaVik.valsaVik.GetQVal(sTag))
                .Append(", ")
                .Append(IIf(Not bInsert, "Tabla=", "") & valsaVik.valsaVik.GetQVal(sTabla))
                .Append(", ")
                .Append(IIf(Not bInsert, "DatoSql=", "") & valsaVik.valsaVik.GetQVal(sDatoSql))
                .Append(", ")
                .Append(IIf(Not bInsert, "Campo_Destino=", "") & valsaVik.valsaVik.GetQVal(sCampoDestino))
                .Append(", ")
                .Append(IIf(Not bInsert, "Tabla_Destino=", "") & valsaVik.valsaVik.GetQVal(sTablaDestino))
                .Append(", ")
                .Append(IIf(Not bInsert, "Habilitado=", "") & valsaVik.valsaVik.GetQVal(iHabilitado))
                .Append(", ")
                .Append(IIf(Not bInsert, "Obligatorio=", "") & valsaVik.valsaVik.GetQVal(sObligatorio))
            End With

            If bInsert Then
                'Es nuevo
                sql = "Insert Into " & IIf(UsrEsquema.Length > 0, UsrEsquema & ".", "") & "ATCodigos(" & sCampos & ") "
                sql = sql & "Values (" & sFld.ToString & ")"
            Else
                'Es update
                sql = "Update " & IIf(UsrEsquema.Length > 0, UsrEsquema & ".", "") & "ATCodigos "
                sql = sql & "Set " & sFld.ToString & " "
                ' The update sets Linea to the same value it filters on, so the key stays
                ' unchanged.
                sql = sql & "Where Linea=" & iLinea.ToString
            End If

            _oDAL.ExecNonQuery(sql, CommandType.Text)

        Catch ex As Exception
            bOk = False
            oStatus.SetStatus(ex)
        End Try

        Return bOk

    End Function
    ''' <summary>
    ''' Deletes the row identified by Linea.
    ''' </summary>
    Public Function DeleteATDataMap(iLinea As Integer, Optional sCodEmpresa As String = "", Optional sArea As String = "", Optional sTag As String = "",
                                    Optional sTabla As String = "", Optional sCampoDestino As String = "", Optional sTablaDestino As String = "") As Boolean

        Dim bOk As Boolean = True

        oStatus.Clear()
        oStatus.SetContext("Al intentar Eliminar Registro de ATCodigos")

        Try
            Dim sql As String
            sql = "Delete from " & IIf(UsrEsquema.Length > 0, UsrEsquema & ".", "") & "ATCodigos "
            sql = sql & "Where Linea=" & iLinea.ToString
            _oDAL.ExecNonQuery(sql, CommandType.Text)
        Catch ex As Exception
            bOk = False
            oStatus.SetStatus(ex)
        End Try

        Return bOk

    End Function
    ''' <summary>
    ''' MAX over an empty table yields NULL, which leaves iMaxLinea at 0. The reader is closed once
    ''' the single row has been read.
    ''' </summary>
    Public Function GetMaxLineaATDataMap(ByRef iMaxLinea As Integer) As Boolean

        Dim bOk As Boolean = True

        iMaxLinea = 0
        Dim oReader As IDataReader
        Dim sql As String = "Select Max(Linea) as MaxLinea from " & IIf(UsrEsquema.Length > 0, UsrEsquema & ".", "") & "ATCodigos "
        oReader = _oDAL.ExecDataReader(sql, CommandType.Text)
        If Not oReader Is Nothing Then
            oReader.Read()
            If Not IsDBNull(oReader("MaxLinea")) Then
                iMaxLinea = oReader("MaxLinea")
            End If
            oReader.Close()
        End If

        Return bOk

    End Function
    ''' <summary>
    ''' Lists the areas in ATMapTDoctos that also appear, under the same company, in ATCODIGOS rows
    ''' whose area is not '*'.
    ''' </summary>
    Public Function GetCollAreasDisponibles(ByRef colAreas As ArrayList, sEmpresa As String) As Boolean

        Dim bOk As Boolean = True
        Dim oReader As IDataReader

        If colAreas Is Nothing Then colAreas = New ArrayList
        colAreas.Clear()

        'Estas areas son las que no tienen tablas asociadas (registros con area<>*)
        'No pueden ser las constantes Area_Ventas, etc.. de ClsFactura
        Dim sql As String = "Select m.* from " & IIf(UsrEsquema.Length > 0, UsrEsquema & ".", "") & "ATMapTDoctos m, (Select Distinct Empresa, Area from " & IIf(UsrEsquema.Length > 0, UsrEsquema & ".", "") & "ATCodigos Where Empresa='$EMPRESA$' and Area<>'*') a Where m.Empresa = a.Empresa and m.Area= a.Area"
        sql = sql.Replace("$EMPRESA$", sEmpresa.Replace("'", "''"))

        oReader = _oDAL.ExecDataReader(sql, CommandType.Text)
        If Not oReader Is Nothing Then
            Do While oReader.Read
                ' One entry is added per joined row, so the list follows the rows ATMapTDoctos
                ' holds for each matched area.
                colAreas.Add(oReader("Area"))
            Loop
            oReader.Close()
        End If

        Return bOk

    End Function


End Class
