' Writes payment lines to the database and tells whether product, formula and payment objects have
' changed or are empty. GrabarDatosPago walks a collection of payments; for each one DATOSPAGO
' fills a copy of a SQL template with that payment's values, and Ejecutar runs it through the
' shared welreLix.VSQL object. The three Sys*Modif functions compare each current value with its
' Save_ counterpart. SysProductosNull checks whether every product field still holds its empty
' default. Option Compare Text makes every string = and <> in this file ignore case, including the
' Tipo test and all field comparisons.
Option Compare Text

Imports brimeMex.brimeMex

Partial Public Class elvavelPOSDA_Documentos

    ''' <summary>
    ''' Only Tipo "I" (or "i", since comparison is text-based) does any work. Each payment runs as
    ''' its own statement, and the first failure returns ReturnErr at once. Payments already written
    ''' stay written, and Ejecutar leaves the error text in MsgErr.
    ''' </summary>
    Private Function GrabarDatosPago(ByVal Tipo As String, ByVal Colpago As Collection,
                             ByVal sqltext As String, ByVal OBD As welreLix.VSQL,
                       ByRef MsgErr As String, ByRef line As Long) As String

        If Tipo = "I" Then  'INSERT DE LAS LINEAS Productos
            For Each Pago In Colpago
                With Pago
                    ' The template is copied for every payment because DATOSPAGO rewrites its
                    ' argument ByRef. Reusing sqltext would leave no placeholders for the second
                    ' payment, so it would repeat the first payment's values.
                    Dim sqlPago As String = sqltext
                    DATOSPAGO(sqlPago, Pago)
                    ' The same OBD is reused for each iteration, so Ejecutar must close its reader
                    ' before the next payment's statement runs.
                    If Ejecutar(sqlPago, OBD, MsgErr) = ReturnErr Then
                        Return ReturnErr
                    End If
                End With
            Next
        End If
    End Function

    ''' <summary>
    ''' Puts the finished SQL into OBD.tSql and runs it. A Nothing reader from ExecuteSql is taken
    ''' as failure, with the message left in Msgerr by ExecuteSql.
    ''' </summary>
    Private Function Ejecutar(ByVal sqltextD As String, ByVal OBD As welreLix.VSQL, ByRef Msgerr As String) As String
        Dim Result As System.Data.SqlClient.SqlDataReader
        Dim sqlText As New System.Text.StringBuilder
        ' The builder is brand new, so this Remove clears nothing; the text is passed through the
        ' builder unchanged.
        sqlText.Remove(0, sqlText.Length)
        sqlText.Append(sqltextD)
        OBD.tSql = sqlText.ToString
        Result = OBD.ExecuteSql(Msgerr)
        If IsNothing(Result) Then Return ReturnErr
        ' The reader is closed before returning so the connection held by OBD is free for the next
        ' statement in GrabarDatosPago's loop.
        Result.Close()
        Return ReturnOk

    End Function

    ''' <summary>
    ''' The result comes back through SQLTEXTD, not through a return value. Each $Name$ token is
    ''' replaced by FuncGeneral.Vb2Sql of the matching property, with the second argument passed
    ''' through as written (20, 8, 7 or 5 per field). Start 1 with count -1 replaces every
    ''' occurrence, and vbTextCompare also matches tokens written in another case.
    ''' </summary>
    Private Function DATOSPAGO(ByRef SQLTEXTD As String, ByVal PAGO As IDocumentoP)
        With PAGO
            ' The closing $ keeps tokens that share a prefix apart. "$Linea$" does not occur
            ' inside "$LineaTipo$", so the order of these replacements does not matter.
            SQLTEXTD = Replace(SQLTEXTD, "$Linea$", FuncGeneral.Vb2Sql(.Linea, 20), 1, -1, Compare:=vbTextCompare)
            SQLTEXTD = Replace(SQLTEXTD, "$LineaTipo$", FuncGeneral.Vb2Sql(.LineaTipo, 20), 1, -1, Compare:=vbTextCompare)
            SQLTEXTD = Replace(SQLTEXTD, "$CodigoPago$", FuncGeneral.Vb2Sql(.CodigoPago, 8), 1, -1, Compare:=vbTextCompare)
            SQLTEXTD = Replace(SQLTEXTD, "$TipoPago$", FuncGeneral.Vb2Sql(.Tipopago, 8), 1, -1, Compare:=vbTextCompare)
            ' "$FechaVcto$" leaves "$FechaVctoTarjeta$" and "$FechaVctoDocto$" untouched, because
            ' the character after FechaVcto in those tokens is not $.
            SQLTEXTD = Replace(SQLTEXTD, "$FechaVcto$", FuncGeneral.Vb2Sql(.FechaVcto, 7), 1, -1, Compare:=vbTextCompare)
            ' In the same way, "$Monto$" leaves "$MontoIngreso$", "$MontoBimoneda$" and
            ' "$MontoPago$" intact.
            SQLTEXTD = Replace(SQLTEXTD, "$Monto$", FuncGeneral.Vb2Sql(.Monto, 5), 1, -1, Compare:=vbTextCompare)
            SQLTEXTD = Replace(SQLTEXTD, "$MontoIngreso$", FuncGeneral.Vb2Sql(.MontoIngreso, 5), 1, -1, Compare:=vbTextCompare)
            SQLTEXTD = Replace(SQLTEXTD, "$MontoBimoneda$", FuncGeneral.Vb2Sql(.MontoBimoneda, 5), 1, -1, Compare:=vbTextCompare)
            SQLTEXTD = Replace(SQLTEXTD, "$TipoDoctoPago$", FuncGeneral.Vb2Sql(.TipoDoctoPago, 8), 1, -1, Compare:=vbTextCompare)
            SQLTEXTD = Replace(SQLTEXTD, "$NroDoctoPago$", FuncGeneral.Vb2Sql(.NroDoctoPago, 8), 1, -1, Compare:=vbTextCompare)
            SQLTEXTD = Replace(SQLTEXTD, "$Cuenta$", FuncGeneral.Vb2Sql(.Cuenta, 8), 1, -1, Compare:=vbTextCompare)
            SQLTEXTD = Replace(SQLTEXTD, "$Entidad$", FuncGeneral.Vb2Sql(.Entidad, 8), 1, -1, Compare:=vbTextCompare)
            SQLTEXTD = Replace(SQLTEXTD, "$NumAutoriza$", FuncGeneral.Vb2Sql(.NumAutoriza, 8), 1, -1, Compare:=vbTextCompare)
            SQLTEXTD = Replace(SQLTEXTD, "$CuentaPago$", FuncGeneral.Vb2Sql(.CuentaPago, 8), 1, -1, Compare:=vbTextCompare)
            SQLTEXTD = Replace(SQLTEXTD, "$FechaVctoTarjeta$", FuncGeneral.Vb2Sql(.FechaVctoTarjeta, 8), 1, -1, Compare:=vbTextCompare)
            SQLTEXTD = Replace(SQLTEXTD, "$PropietarioTarjeta$", FuncGeneral.Vb2Sql(.PropietarioTarjeta, 8), 1, -1, Compare:=vbTextCompare)
            SQLTEXTD = Replace(SQLTEXTD, "$FechaVctoDocto$", FuncGeneral.Vb2Sql(.FechaVctoDocto, 7), 1, -1, Compare:=vbTextCompare)
            SQLTEXTD = Replace(SQLTEXTD, "$RutComprador$", FuncGeneral.Vb2Sql(.RutComprador, 8), 1, -1, Compare:=vbTextCompare)
            SQLTEXTD = Replace(SQLTEXTD, "$RutGirador$", FuncGeneral.Vb2Sql(.RutGirador, 8), 1, -1, Compare:=vbTextCompare)
            SQLTEXTD = Replace(SQLTEXTD, "$MonedaPago$", FuncGeneral.Vb2Sql(.MonedaPago, 8), 1, -1, Compare:=vbTextCompare)
            SQLTEXTD = Replace(SQLTEXTD, "$ParidadPago$", FuncGeneral.Vb2Sql(.Paridadpago, 5), 1, -1, Compare:=vbTextCompare)
            SQLTEXTD = Replace(SQLTEXTD, "$MontoPago$", FuncGeneral.Vb2Sql(.MontoPago, 5), 1, -1, Compare:=vbTextCompare)
            SQLTEXTD = Replace(SQLTEXTD, "$ValorGenerico$", FuncGeneral.Vb2Sql(.ValorGenerico, 8), 1, -1, Compare:=vbTextCompare)

        End With
    End Function

    ''' <summary>
    ''' True when any of the eleven listed product fields differs from its Save_ copy. Or evaluates
    ''' every comparison, not just up to the first difference. Under text comparison, changing only
    ''' the case of Serie or Lote still gives False. A change confined to other fields, such as
    ''' ImpuestoIngreso, also gives False.
    ''' </summary>
    Private Function SysProductosModif() As Boolean
        SysProductosModif = (Producto.producto <> Producto.Save_Producto Or
                            Producto.Linea <> Producto.Save_Linea Or
                            Producto.UnidadIngreso <> Producto.Save_UnidadIngreso Or
                            Producto.CantidadIngreso <> Producto.Save_CantidadIngreso Or
                            Producto.PrecioIngreso <> Producto.Save_PrecioIngreso Or
                            Producto.PorcentajeDR <> Producto.Save_PorcentajeDR Or
                            Producto.SubTotalIngreso <> Producto.Save_SubTotalIngreso Or
                            Producto.NetoIngreso <> Producto.Save_NetoIngreso Or
                            Producto.TotalIngreso <> Producto.Save_TotalIngreso Or
                            Producto.Serie <> Producto.Save_Serie Or
                            Producto.Lote <> Producto.Save_Lote)
    End Function

    ''' <summary>
    ''' True only when every listed field is at its empty value: numbers 0, strings of length 0, and
    ''' FechaVcto at 1 Jan 1900. Len of a Nothing string is 0 and Nothing = "" is True in VB, so
    ''' unset strings count as empty. A single non-zero field, for example CantidadIngreso = 1,
    ''' makes the whole result False.
    ''' </summary>
    Public Function SysProductosNull() As Boolean

        SysProductosNull = ((Producto.Secuencia = 0) And
                            (Len(Producto.producto) = 0) And
                            (Producto.PrecioAjustado = 0) And
                            (Len(Producto.UnidadIngreso) = 0) And
                            (Producto.CantidadIngreso = 0) And
                            (Producto.PrecioIngreso = 0) And
                            (Producto.PorcentajeDR = 0) And
                            (Producto.PorcentajeDR1 = 0) And
                            (Producto.PorcentajeDR2 = 0) And
                            (Producto.PorcentajeDR3 = 0) And
                            (Producto.PorcentajeDR4 = 0) And
                            (Producto.SubTotalIngreso = 0) And
                            (Producto.ImpuestoIngreso = 0) And
                            (Producto.NetoIngreso = 0) And
                            (Producto.DRGlobalIngreso = 0) And
                            (Producto.TotalIngreso = 0) And
                            (Len(Producto.Serie) = 0) And
                            (Len(Producto.Lote) = 0) And
                            (Producto.FechaVcto = CDate("01/01/1900")) And
                            (Len(Producto.CentroCosto) = 0) And
                            (Len(Producto.TipodoctoOrigen) = 0) And
                            (Producto.CorrelativoOrigen = 0) And
                            (Producto.SecuenciaOrigen = 0) And
                            (Len(Producto.Comentario) = 0) And
                            (Producto.CantidadAsignada = 0) And
                            (Len(Producto.Analisis1) = 0) And
                            (Len(Producto.Analisis2) = 0) And
                            (Len(Producto.Analisis3) = 0) And
                            (Len(Producto.Analisis4) = 0) And
                            (Len(Producto.Analisis5) = 0) And
                            (Len(Producto.Analisis6) = 0) And
                            (Len(Producto.Analisis7) = 0) And
                            (Len(Producto.Analisis8) = 0) And
                            (Len(Producto.Analisis9) = 0) And
                            (Len(Producto.Analisis10) = 0) And
                            (Len(Producto.Analisis11) = 0) And
                            (Len(Producto.Analisis12) = 0) And
                            (Len(Producto.Analisis13) = 0) And
                            (Len(Producto.Analisis14) = 0) And
                            (Len(Producto.Analisis15) = 0) And
                            (Len(Producto.Analisis16) = 0) And
                            (Len(Producto.Analisis17) = 0) And
                            (Len(Producto.Analisis18) = 0) And
                            (Len(Producto.Analisis19) = 0) And
                            (Len(Producto.Analisis20) = 0) And
                            (Producto.UniMedDynamic = 0) And
                            (Producto.ProdAlias = ""))
    End Function

    ''' <summary>
    ''' True when any of the seven formula values differs from its saved copy. Texto is compared
    ''' without regard to case.
    ''' </summary>
    Private Function SysFormulasModif(ByVal formula As brimeMex.brimeMex.ITipoDocumentoFormula) As Boolean

        SysFormulasModif = (formula.Save_Monto <> formula.Monto Or
                         formula.Save_MontoIngreso <> formula.MontoIngreso Or
                         formula.Save_Porcentaje <> formula.Porcentaje Or
                         formula.Save_Texto <> formula.Texto Or
                         formula.Save_Ajuste <> formula.Ajuste Or
                         formula.Save_AjusteIngreso <> formula.AjusteIngreso Or
                         formula.Save_MontoBimoneda <> formula.MontoBimoneda)
    End Function

    ''' <summary>
    ''' True when any of these 21 payment fields differs from its saved copy. LineaTipo and
    ''' MontoBimoneda are written by DATOSPAGO but not compared here, so a change confined to them
    ''' leaves the result False.
    ''' </summary>
    Private Function SysPagosModif(ByVal pago As brimeMex.brimeMex.IDocumentoP) As Boolean

        SysPagosModif = (pago.Save_Linea <> pago.Linea Or
                         pago.Save_CodigoPago <> pago.CodigoPago Or
                         pago.Save_TipoPago <> pago.Tipopago Or
                         pago.Save_FechaVcto <> pago.FechaVcto Or
                         pago.Save_Monto <> pago.Monto Or
                         pago.Save_MontoIngreso <> pago.MontoIngreso Or
                         pago.Save_TipoDoctoPago <> pago.TipoDoctoPago Or
                         pago.Save_NroDoctoPago <> pago.NroDoctoPago Or
                         pago.Save_Cuenta <> pago.Cuenta Or
                         pago.save_entidad <> pago.Entidad Or
                         pago.save_NumAutoriza <> pago.NumAutoriza Or
                         pago.save_CuentaPago <> pago.CuentaPago Or
                         pago.Save_FechaVctoTarjeta <> pago.FechaVctoTarjeta Or
                         pago.Save_PropietarioTarjeta <> pago.PropietarioTarjeta Or
                         pago.Save_FechaVctoDocto <> pago.FechaVctoDocto Or
                         pago.Save_RutComprador <> pago.RutComprador Or
                         pago.Save_RutGirador <> pago.RutGirador Or
                         pago.Save_MontoPago <> pago.MontoPago Or
                         pago.Save_MonedaPago <> pago.MonedaPago Or
                         pago.Save_ParidadPago <> pago.Paridadpago Or
                         pago.save_ValorGenerico <> pago.ValorGenerico)
    End Function

End Class
