Imports Xunit
Imports DraviFen.Comercial

Public Class TTipoDocumentoTests

    <Fact>
    Public Sub NewNumero_reserva_el_siguiente_correlativo_libre_y_le_da_el_formato_del_tipo()
        Ejecutar("delete from tipodocumento where empresa = @p0", "T039")
        Ejecutar("delete from documento where empresa = @p0", "T039")
        ' Current correlativo 6, series length 2, number length 5, FactorInventario -1, and
        ' VENDEDOR as the second linked analysis.
        Ejecutar("insert into tipodocumento (empresa, tipodocto, correlativoactual, largoserie, largonumero, factormonto, factormontoproyectado, factorinventario, factorinvproyectado, asiganalisis2) " &
                 "values (@p0, @p1, 6, 2, 5, 1, 0, -1, 0, @p2)", "T039", "FACTURA", "VENDEDOR")
        ' Correlativo 7 is already used by a document, so the next free one is 8, not 7.
        Ejecutar("insert into documento (empresa, tipodocto, correlativo) values (@p0, @p1, 7)", "T039", "FACTURA")
        Try
            Dim oTipo As New TTipoDocumento("T039", TestDb.ConnectionString, "FACTURA", 30)
            oTipo.Load()
            Assert.Equal(-1, oTipo.FactorInventario)
            Assert.Equal("VENDEDOR", oTipo(TTipoDocumento.eAnalisisEnlazados.AsigAnalisis2))

            Assert.Equal(1L, oTipo.NewNumero())
            Assert.Equal(8L, CLng(oTipo.Correlativo))
            ' 8 becomes five digits, 00008, after a series part two characters wide.
            Assert.Equal("XX00008", oTipo.Numero)
            ' NewNumero also writes the reserved 8 back to correlativoactual.
            Assert.Equal(8, CInt(Ejecutar("select correlativoactual from tipodocumento where empresa = @p0 and tipodocto = @p1", "T039", "FACTURA")))

            Dim sNumero As String = "123"
            ' FormatNumero formats its ByRef argument the same way: 123 becomes XX00123.
            oTipo.FormatNumero(sNumero)
            Assert.Equal("XX00123", sNumero)
        Finally
            Ejecutar("delete from tipodocumento where empresa = @p0", "T039")
            Ejecutar("delete from documento where empresa = @p0", "T039")
        End Try
    End Sub

    <Fact>
    Public Sub FindCorrelativo_de_un_tipo_sin_fila_en_tipodocumento_devuelve_0()
        Ejecutar("delete from tipodocumento where empresa = @p0", "T039")
        Dim oTipo As New TTipoDocumento("T039", TestDb.ConnectionString, "FACTURA", 30)

        ' Runs on a task so that a hang shows up as a failed 20-second Wait instead of blocking
        ' the run.
        Dim oTarea As Task(Of Long) = Task.Run(Function() oTipo.FindCorrelativo())

        Assert.True(oTarea.Wait(20000), "FindCorrelativo no termina")
        Assert.Equal(0L, oTarea.Result)
    End Sub

End Class
