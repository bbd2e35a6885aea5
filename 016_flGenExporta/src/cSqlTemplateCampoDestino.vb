Imports welreLix

' The other half of cSqlTemplate: the Select that gives a destination field its value.
Partial Public Class cSqlTemplate
    ''' <summary>
    ''' Select of the field's expression from the tables that it names, each joined to the row of
    ''' the cursor over oTablaFuente on the key fields that both hold (alias.Campo=@CurCampo). With
    ''' bAsigna the value goes into @sPref+sCampoDestino; without it the Select gives the value, as
    ''' GetInsert uses it. An expression that names no table gives a Select without From.
    ''' </summary>
    Function GetSelectCampoDestino(ByVal sCampoDestino As String, ByVal Correlativo As Long, ByVal bAsigna As Boolean, ByVal sPref As String, ByVal oTablaFuente As cTable) As String
        Dim oCampo As cCampo = Nothing
        Dim oTabla As cTable
        Dim oLlave As Collection
        Dim oCampoLlave As cCampo
        Dim aTablas As New ArrayList
        Dim aCampos As New ArrayList
        Dim sExpr As String
        Dim sWhere As String = ""

        GetCampoDestino(sCampoDestino, oCampo)
        Dim sSql As String = "Select " & IIf(bAsigna, "@" & sPref & sCampoDestino & "=", "") & oCampo.GetDatoSql
        If oCampo.GetTablas Is Nothing OrElse oCampo.GetTablas.Count = 0 Then
            Return sSql & System.Environment.NewLine
        End If

        For Each oTabla In oCampo.GetTablas
            oLlave = Nothing
            oTabla.GetCollLlave(oLlave)
            aTablas.Clear()
            aTablas.Add(oTabla)
            aCampos.Clear()
            For Each oCampoLlave In oLlave
                If oTablaFuente.GetCampo(oCampoLlave.Nombre) Then aCampos.Add(oCampoLlave)
            Next
            sExpr = GetLogicExprParamsPref(aTablas, aCampos, "And", "Cur")
            If sExpr.Length > 0 Then sWhere = sWhere & IIf(sWhere.Length > 0, " And ", "") & sExpr
        Next

        sSql = sSql & " From " & GetFrom(oCampo.GetTablas)
        If sWhere.Length > 0 Then sSql = sSql & " Where " & sWhere
        Return sSql & System.Environment.NewLine
    End Function
End Class
