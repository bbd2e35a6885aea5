Option Compare Text

Partial Public Class elvavelComercial

    ''' <summary>
    ''' Proposes how CantidadIng of the product is taken from the lots or series that LeerSerieLotes
    ''' left in DtGrSerieLotes, the earliest expiry first, leaving out the series that the document
    ''' already holds (ColAsignados). The grid shows each proposal in CantidadS, and SerieLotes gets
    ''' one entry a lot or series used, with the quantity taken (Cantidad) and its balance (CantidadS).
    ''' </summary>
    Public Sub SetearValoresProp(producto As String, CantidadIng As Double, Tipo As String, ColAsignados As Collection)
        Dim Resto As Double = CantidadIng
        Dim Toma As Double
        Dim Saldo As Double
        Dim Serie As String
        Dim Asignada As Boolean
        pSerieLotes = New Collection
        For Each dr As DataRow In pDtGrSerieLotes.Rows
            If Resto <= 0 Then Exit For
            Serie = FunGeneral.Sql2Vb(dr("Serie"), 8)
            Asignada = False
            For Each s As Object In ColAsignados
                If Serie <> "" And s = Serie Then Asignada = True
            Next
            If Not Asignada Then
                Saldo = FunGeneral.Sql2Vb(dr("Saldo"), 5)
                Toma = Math.Min(Resto, Saldo)
                dr("CantidadS") = Toma
                Dim Prop As New ElvavelLotesSeries
                Prop.Serie = Serie
                Prop.Lote = FunGeneral.Sql2Vb(dr("Lote"), 8)
                Prop.Bodega = FunGeneral.Sql2Vb(dr("Bodega"), 8)
                Prop.Ubicacion = FunGeneral.Sql2Vb(dr("Ubicacion"), 8)
                Prop.FechaVcto = FunGeneral.Sql2Vb(dr("FechaVcto"), 7)
                Prop.Cantidad = Toma
                Prop.CantidadS = Saldo
                pSerieLotes.Add(Prop)
                Resto = Resto - Toma
            End If
        Next
    End Sub

End Class
