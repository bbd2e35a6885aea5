' Builds SQL text for exporting data into one destination table, working from a catalog of source
' tables and a keyed list of destination fields. GetCollTablas scans a field expression for
' table-qualified names, resolves each one against the catalog by key or alias, and rewrites the
' qualifiers to aliases. GetFrom and GetLogicExprParams then turn the resolved tables into a FROM
' list and a parameterized condition. GetInsert joins the destination table to a SELECT built
' elsewhere in this partial class. Set the catalog and parent first, add the destination fields,
' and call Prepare before GetInsert.
Imports welreLix
Imports welreLix.elvavelDAL
Partial Public Class cSqlTemplate
    ''' <summary>
    ''' Catalog of source tables, supplied through SetCollTablasCatalogo; the GetTabla lookups need
    ''' it set, or their alias scan fails.
    ''' </summary>
    Private _oCollTablasCatalogo As Collection
    Private _TablaDestino As String = ""
    ''' <summary>
    ''' Destination fields keyed by Nombre, so each name can appear only once.
    ''' </summary>
    Private _oCollCamposDestino As New Collection
    Private _oParent As flGenSP = Nothing
    Sub New()

    End Sub
    Friend Function GetCollTablasCatalogo(ByRef oColl As Collection) As Boolean
        Dim Result As Boolean = True
        ' Hands back the template's own collection, not a copy, so any change the caller makes
        ' alters the catalog.
        oColl = _oCollTablasCatalogo
        Return (Result)
    End Function
    Friend Function SetParent(ByVal pbjParent As flGenSP) As Boolean

        _oParent = pbjParent
    End Function
    Friend Function GetCollCamposDestino(ByRef oColl As Collection) As Boolean
        Dim Result As Boolean = True
        oColl = _oCollCamposDestino
        Return (Result)
    End Function
    Sub SetCollTablasCatalogo(ByVal oColl As Collection)
        _oCollTablasCatalogo = oColl
    End Sub
    Function AddCampoDestino(ByVal oCampo As cCampo) As Boolean
        Dim Result As Boolean = True
        ' Collection.Add throws when another field already uses the same Nombre key.
        _oCollCamposDestino.Add(oCampo, oCampo.Nombre)
        Return Result
    End Function
    Function RemoveCampoDestino(ByVal oCampo As cCampo, ByVal Index As String) As Boolean
        Dim Result As Boolean = True
        ' Removal is by the key passed in Index; the oCampo argument does not affect which entry
        ' is removed.
        _oCollCamposDestino.Remove(Index)
        Return Result
    End Function
    Function ClearCamposDestino(ByVal oCampo As cCampo) As Boolean
        Dim Result As Boolean = True
        With _oCollCamposDestino
            Do While _oCollCamposDestino.Count > 0
                ' Collection is 1-based, so index .Count is the last item, and the loop empties
                ' the collection from the end.
                _oCollCamposDestino.Remove(.Count)
            Loop
        End With
        Return Result
    End Function
    Function GetCampoDestino(ByVal sNombre As String, ByRef oCampo As cCampo) As Boolean
        Dim Result As Boolean = True
        oCampo = Nothing
        Try
            ' A missing key makes the indexer throw; the catch turns that into a False result,
            ' with oCampo left as Nothing.
            oCampo = Me._oCollCamposDestino(sNombre)
        Catch ex As Exception
            Result = False
        End Try
        Return (Result)
    End Function
    Function GetCampoDestino(ByVal sNombre As String) As Boolean
        Dim oField As cCampo
        Return GetCampoDestino(sNombre, oField)
    End Function
    Function Prepare(ByVal sTablaDestino As String) As Boolean
        Dim Result As Boolean = True
        Me._TablaDestino = sTablaDestino
        Return (Result)
    End Function
    ''' <summary>
    ''' Prepare must already have set the destination table name, and sCampoDestino must be a key
    ''' added through AddCampoDestino, or the lookup below throws.
    ''' </summary>
    Function GetInsert(ByVal Correlativo As Long, ByVal sCampoDestino As String, ByVal oTablaFuente As welreLix.cTable) As String
        Dim Result As String
        Dim sRes As String
        Dim oField As cCampo
        Dim sSql As String
        oField = Me._oCollCamposDestino(sCampoDestino)

        sSql = GetSelectCampoDestino(sCampoDestino, Correlativo, False, "", oTablaFuente)
        ' Gives "Insert into [schema.]Table(Field) " followed by the SELECT text, so the SELECT
        ' must return exactly one column for the field.
        Result = "Insert into " & IIf(flGenSP.UsrEsquema.Length > 0, flGenSP.UsrEsquema & ".", "") & Me._TablaDestino & "(" & sCampoDestino & ") " & sSql
        Return (Result)
    End Function
    Function Collection2ArrayList(ByVal oColl As Collection, ByRef oArr As ArrayList) As Boolean
        Dim Result As Boolean = True
        Dim Obj As Object
        ' Appends to the caller's list without clearing it first; oArr must already exist.
        For Each Obj In oColl
            oArr.Add(Obj)
        Next
        Return (Result)
    End Function
    Private Function GetCamposCut(ByVal sExpr As String, ByRef oCollCmps As Collection, _
        oCollTablas As Collection) As Boolean
        Dim Result As Boolean = True

        Dim sNombreTabla As String
        Dim sNombreCampo As String
        Dim sCualificador As String = ""
        Dim oRegEx As System.Text.RegularExpressions.Regex
        Dim iPos As Integer
        Dim oMatch As System.Text.RegularExpressions.Match
        Dim oCollMatches As System.Text.RegularExpressions.MatchCollection

        Dim oTable As cTable
        Dim oField As cCampo


        If oCollCmps Is Nothing Then
            oCollCmps = New Collection
        End If
        ' Ej :$Registro.RUT + :$Registro.DV

        sCualificador = ""
        ' Matches a qualifier, a dot, a '!' and a field name; for "A.!B" the qualifier is "A" and
        ' the field is "B".
        oCollMatches = System.Text.RegularExpressions.Regex.Matches(sExpr, "[\:0-9a-zA-Z]+\.\![0-9a-zA-Z]+")

        ' Any fields left from an earlier call are dropped first.
        With oCollCmps
            Do While .Count > 0
                .Remove(.Count)
            Loop
        End With


        sNombreCampo = ""
        oTable = Nothing
        oField = Nothing
        For Each oMatch In oCollMatches
            sCualificador = oMatch.Value
            iPos = sCualificador.IndexOf(".")
            sCualificador = sCualificador.Substring(0, iPos)
            ' iPos + 2 skips both the dot and the '!'.
            sNombreCampo = oMatch.Value.Substring(iPos + 2)
            ' Matches whose qualifier resolves to no table are skipped silently.
            If GetTablaInColl(sCualificador, oTable, oCollTablas) Then
                oTable.GetCampo(sNombreCampo, oField, False, "")
                ' Keyed by field name, so the same field appearing twice in the expression makes
                ' Add throw.
                oCollCmps.Add(oField, oField.Nombre)
            End If
        Next

        Return (Result)
    End Function


    Function GetTablaInColl(ByVal sNombreAlias As String, ByRef oTabla As cTable, _
        ByVal oCollTablas As Collection) As Boolean
        Dim oTb As cTable

        Dim Result As Boolean = True
        oTabla = Nothing
        Try
            ' Tries the collection key first.
            oTabla = oCollTablas(sNombreAlias)
        Catch ex As Exception
            Result = False
        Finally
            ' The Finally block runs even after a key hit, so a table whose sAlias matches takes
            ' precedence, and a key miss is forgiven when an alias matches.
            For Each oTb In oCollTablas
                If oTb.sAlias = sNombreAlias Then
                    Result = True
                    oTabla = oTb
                    Exit For
                End If
            Next
        End Try

        Return (Result)
    End Function
    ''' <summary>
    ''' Splits the text at "With" into a Get part and a condition part, and keeps what lies between
    ''' the first "(" and the last ")" of each part.
    ''' </summary>
    Function ParseGet(ByVal sDato As String, ByRef sGet As String, ByRef sCondicionAdic As String) As Boolean

        '< Get (:CIA.RUT With (:CIA.RutOrigen = $Registro.RutOrigen)) >
        Dim arrDatos As Object()
        Dim Result As Boolean = True
        Dim sCampoRelacion As String
        Dim oRegEx As System.Text.RegularExpressions.Regex
        Dim oCollMatches As System.Text.RegularExpressions.MatchCollection
        Dim I As Integer
        Dim iPos As Integer

        ReDim arrDatos(1)
        ' The text must contain "With"; without it iPos is -1 and Substring throws.
        iPos = sDato.IndexOf("With")
        ' iPos - 1 also drops the character just before "With", normally a space.
        arrDatos(0) = sDato.Substring(0, iPos - 1)
        arrDatos(1) = sDato.Substring(iPos + "With".Length)


        Dim sGetAux As String = ""
        Dim sCondAux As String = ""

        If Not arrDatos Is Nothing Then
            sGetAux = CStr(arrDatos(0))
            sCondAux = CStr(arrDatos(1))

            iPos = sGetAux.IndexOf("(")
            sGetAux = sGetAux.Substring(iPos + 1)
            iPos = sGetAux.LastIndexOf(")")
            sGetAux = sGetAux.Substring(0, iPos)
            sGet = sGetAux


            iPos = sCondAux.IndexOf("(")
            sCondAux = sCondAux.Substring(iPos + 1)
            iPos = sCondAux.LastIndexOf(")")
            sCondAux = sCondAux.Substring(0, iPos)
            sCondicionAdic = sCondAux


        End If

        Return (Result)

    End Function
    Function ReplaceAlias(ByVal sExpr As String, ByVal colTbls As Collection) As String

        Dim sRes As String = sExpr
        Dim oTabla As cTable

        For Each oTabla In colTbls
            sRes = sRes.Replace("", "")
        Next
        Return sRes
    End Function
    Function GetLogicExprParams(ByVal oTabla As cTable, ByVal aCampos As ArrayList, Optional ByVal sConector As String = "And", _
        Optional ByVal bPref As Boolean = True) As String

        Dim aTablas As ArrayList

        aTablas = New ArrayList

        aTablas.Add(oTabla)
        Return GetLogicExprParams(aTablas, aCampos, sConector)
    End Function
    ''' <summary>
    ''' For every table and every field that the table has, adds "&lt;qualified name for the table's
    ''' alias&gt;=@&lt;field name&gt;". The terms are joined by the connector with spaces around it,
    ''' and the result is empty when nothing matches.
    ''' </summary>
    Function GetLogicExprParams(ByRef aTablas As ArrayList, ByVal aCampos As ArrayList, Optional ByVal sConector As String = "And") As String

        Dim oTable As cTable
        Dim oField As cCampo
        Dim sResTable As String = ""
        Dim sNombreCualificador As String

        For Each oTable In aTablas
            For Each oField In aCampos
                sNombreCualificador = oTable.NombreCualificador
                If oTable.GetCampo(oField.Nombre) Then
                    sResTable = sResTable & IIf(sResTable.Length = 0, "", " " & sConector & " ") & oField.NombreCualif(oTable.sAlias) & "=@" & oField.Nombre
                End If
            Next
        Next
        Return sResTable
    End Function
    ''' <summary>
    ''' Works like GetLogicExprParams, except that sPref is put in front of each parameter name, so
    ''' the same field can be bound under more than one parameter name.
    ''' </summary>
    Function GetLogicExprParamsPref(ByRef aTablas As ArrayList, ByVal aCampos As ArrayList, Optional ByVal sConector As String = "And", Optional ByVal sPref As String = "") As String

        Dim oTable As cTable
        Dim oField As cCampo
        Dim sResTable As String = ""
        Dim sNombreCualificador As String

        For Each oTable In aTablas
            For Each oField In aCampos
                sNombreCualificador = oTable.NombreCualificador
                If oTable.GetCampo(oField.Nombre) Then
                    sResTable = sResTable & IIf(sResTable.Length = 0, "", " " & sConector & " ") & oField.NombreCualif(oTable.sAlias) & "=@" & sPref & oField.Nombre
                End If
            Next
        Next
        Return sResTable
    End Function
    Function GetTabla(ByVal sNombre As String, ByRef oTabla As cTable) As Boolean

        Dim oTb As cTable
        Dim Result As Boolean = True

        Dim I As Integer

        oTabla = Nothing
        Try
            ' Only text after a colon at position 1 or later is kept, so "X:CIA" looks up "CIA"; a
            ' leading colon stays in the name.
            I = sNombre.IndexOf(":")
            If I > 0 Then
                sNombre = sNombre.Substring(I + 1)
            End If
            oTabla = _oCollTablasCatalogo(sNombre)
        Catch ex As Exception
            Result = False
        Finally
            ' As in GetTablaInColl, an alias match in the catalog overrides the key lookup.
            For Each oTb In _oCollTablasCatalogo
                If oTb.sAlias = sNombre Then
                    Result = True
                    oTabla = oTb
                    Exit For
                End If
            Next
        End Try

        Return (Result)
    End Function
    ''' <summary>
    ''' Only reports whether a table is present in oColl, by key or by alias; it returns no table.
    ''' </summary>
    Function GetTabla(ByVal sNombre As String, ByVal oColl As Collection) As Boolean

        Dim oTb As cTable
        Dim Result As Boolean = True

        oTb = Nothing
        Try
            oTb = oColl(sNombre)
        Catch ex As Exception
            Result = False
        Finally
            For Each oTb In oColl
                If oTb.sAlias = sNombre Then
                    Result = True
                    Exit For
                End If
            Next
        End Try

        Return (Result)
    End Function
    Function GetTabla(ByVal sNombre As String) As Boolean

        Dim oTabla As cTable
        Dim Result As Boolean = False

        Result = GetTabla(sNombre, oTabla)
        Return (Result)
    End Function
    Function GetCollTablas(ByVal sFldExpr As String, ByRef oColl As Collection, ByRef sExpAlias As String) As Boolean

        Dim sNombreTabla As String
        Dim oRegEx As System.Text.RegularExpressions.Regex
        Dim iPos As Integer
        Dim oMatch As System.Text.RegularExpressions.Match
        Dim oCollMatches As System.Text.RegularExpressions.MatchCollection
        Dim Result As Boolean = True
        Dim oTable As cTable

        If oColl Is Nothing Then
            oColl = New Collection
        End If

        sNombreTabla = ""
        sExpAlias = sFldExpr
        ' Captures "qualifier.field" tokens, where the qualifier may contain a colon, as in
        ' "X:CIA.RUT".
        oCollMatches = System.Text.RegularExpressions.Regex.Matches(sFldExpr, "[\:0-9a-zA-Z]+\.[0-9a-zA-Z]+")

        ' oColl is an output collection and is emptied before it is refilled.
        With oColl
            Do While .Count > 0
                .Remove(.Count)
            Loop
        End With

        For Each oMatch In oCollMatches
            sNombreTabla = oMatch.Value
            iPos = sNombreTabla.IndexOf(".")
            sNombreTabla = sNombreTabla.Substring(0, iPos)
            ' GetTabla drops any "prefix:" part, so "X:CIA" resolves to the catalog table CIA.
            If GetTabla(sNombreTabla, oTable) Then
                iPos = sNombreTabla.IndexOf(":")
                ' Plain qualifiers given by table name are rewritten to the table's alias;
                ' qualifiers with a colon are handled further down.
                If oTable.sAlias <> sNombreTabla And iPos < 0 Then
                    sExpAlias = sExpAlias.Replace(sNombreTabla & ".", oTable.sAlias & ".")
                End If
                ' Tables are keyed by Nombre, so a table referenced several times is added only
                ' once.
                If Not GetTabla(oTable.Nombre, oColl) Then
                    oColl.Add(oTable, oTable.Nombre)
                Else
                    ' The catalog table is already present, so a qualifier "prefix:Name" whose
                    ' Name equals the table name (ignoring case) is a second use of that table
                    ' under another prefix, and gets its own related table.
                    If iPos > 0 And sNombreTabla.Substring(iPos + 1).ToLower = oTable.Nombre.ToLower Then
                        Dim oTbRelacionada As New cTable

                        ' The related table is built from the full qualifier, the text before the
                        ' colon, and the catalog table's destination and name; it gets the catalog
                        ' and parent so it can resolve its own fields.
                        oTbRelacionada.SetProps(sNombreTabla, sNombreTabla.Substring(0, iPos), oTable.NombreTablaDestino, "", oTable.Nombre, "")

                        oTbRelacionada.SetTablasPadreOrigenAlias(Me._oCollTablasCatalogo)
                        oTbRelacionada.SetParent(Me._oParent)
                        oTbRelacionada.SetCamposOrigenAlias(Me._oCollTablasCatalogo)
                        If Not GetTabla(oTbRelacionada.Nombre, oColl) Then
                            oColl.Add(oTbRelacionada, oTbRelacionada.Nombre)

                            ' The expression then refers to the related table through its own
                            ' alias.
                            sExpAlias = sExpAlias.Replace(sNombreTabla & ".", oTbRelacionada.sAlias & ".")
                        End If

                    End If
                End If
            Else
            End If
        Next
        ' Fallback when no qualified token resolved, for example "Registro.RUT" gives "Registro".
        If oColl.Count = 0 Then
            ' Buscar campo simple sin . puede ser campo de exporta en condicion o source
            If System.Text.RegularExpressions.Regex.IsMatch(sFldExpr, "[0-9a-zA-Z]+\.[0-9a-zA-Z]+") Then
                ' Match
                sNombreTabla = sFldExpr
                ' Uses the text before the first dot of the whole expression, not of the matched
                ' token.
                iPos = sNombreTabla.IndexOf(".")
                sNombreTabla = sNombreTabla.Substring(0, iPos)
                GetTabla(sNombreTabla, oTable)
                ' GetTabla leaves oTable as Nothing when the name is unknown, and in that case
                ' nothing is added.
                If oTable IsNot Nothing AndAlso Not GetTabla(sNombreTabla, oColl) Then
                    If oTable.sAlias <> sNombreTabla Then
                        sExpAlias = sExpAlias.Replace(sNombreTabla & ".", oTable.sAlias & ".")
                    End If
                    oColl.Add(oTable, oTable.Nombre)
                End If
            End If
        End If

        Return (Result)
    End Function
    Private Function GetFrom(ByVal oCollTablas As Collection) As String
        Dim oTb As cTable
        Dim Result As String = ""
        If oCollTablas Is Nothing Then
            Return (Result)
        End If
        For Each oTb In oCollTablas
            ' Produces "[schema.]PhysicalName alias" entries separated by commas, in the
            ' collection's order.
            Result = Result & IIf(Result.Length > 0, ",", "") & IIf(flGenSP.UsrEsquema.Length > 0, flGenSP.UsrEsquema & ".", "") & oTb.NombreFisico & " " & oTb.sAlias
        Next
        Return (Result)
    End Function

End Class
