Imports Xunit
Imports welreLix
Imports welreLix.valsaVik.Enumeraciones

Public Class SchemaTests

    ''' <summary>
    ''' Each field is laid out to its width by type. Numeric "42" in width 5 becomes 00042. String
    ''' "Ana" in width 6 becomes "Ana   ". Double "12.5" in width 7 becomes 0001250, with two
    ''' implied decimals. The date in width 8 becomes 20240305. Boolean TRUE becomes 1.
    ''' </summary>
    <Fact>
    Public Sub El_registro_arma_una_linea_de_ancho_fijo_por_tipo_de_campo()
        Dim oReg As New cRegister
        oReg.AddField("Cod", eTypes.eNumeric, 5, , "42", False)
        oReg.AddField("Nom", eTypes.eString, 6, , "Ana")
        oReg.AddField("Monto", eTypes.eDouble, 7, , "12.5", False)
        oReg.AddField("Fecha", eTypes.eDate, 8, , New Date(2024, 3, 5).ToString())
        oReg.AddField("Activo", eTypes.eBoolean, 1, , "TRUE")
        ' This record's line starts with vbCrLf, while the one-field oCab record below comes out
        ' with no line break.
        Assert.Equal(vbCrLf & "00042Ana   0001250202403051", oReg.ThisToString())

        ' With these extra arguments the value is padded on the left: "Bo" in width 6 becomes "
        ' Bo".
        Assert.True(oReg.SetFieldValue("Nom", "Bo", 0, True))
        Assert.Equal("    Bo", oReg.GetFieldValue("Nom"))
        ' "3" with two implied decimals is 300, zero-padded to the width of 7.
        Assert.True(oReg.SetFieldValue("Monto", "3"))
        Assert.Equal("0000300", oReg.GetFieldValue("Monto"))
        Assert.False(oReg.ErrorFound)

        ' An unknown field name makes SetFieldValue return False and set ErrorFound, and
        ' GetFieldValue returns an empty string for it.
        Assert.False(oReg.SetFieldValue("Otro", "x"))
        Assert.True(oReg.ErrorFound)
        Assert.Equal("", oReg.GetFieldValue("Otro"))

        Dim oCab As New cRegister
        oCab.AddField("Tipo", eTypes.eString, 2, , "01")
        Assert.Equal("01", oCab.ThisToString())
    End Sub

    ''' <summary>
    ''' CtaCte gets Empresa as its parent. Its foreign key, related tables and join expression are
    ''' all derived from the fields the two tables share.
    ''' </summary>
    <Fact>
    Public Sub Las_tablas_resuelven_llaves_padres_y_condiciones_de_enlace()
        Dim oSchema As New cSchemaManager
        Dim oEmpresa As New cTable
        oEmpresa.SetProps("Empresa", "e")
        oEmpresa.SetParent(oSchema)
        oEmpresa.AddCampo("Empresa", True, "", False, "varchar(20)")
        oSchema.CollTablas.Add(oEmpresa, oEmpresa.Nombre)
        Dim oCtaCte As New cTable
        oCtaCte.SetProps("CtaCte", "cc")
        oCtaCte.SetParent(oSchema)
        oCtaCte.AddCampo("Empresa", True, "", False, "varchar(20)")
        oCtaCte.AddCampo("CtaCte", False, "", True, "varchar(20)")
        oCtaCte.AddCampo("Saldo", False, "", False, "money", "", True)
        oSchema.CollTablas.Add(oCtaCte, oCtaCte.Nombre)
        oCtaCte.AddTablaPadre(oEmpresa)

        Dim aForanea As ArrayList = Nothing
        ' Only Empresa, the field added with True as its second argument, ends up in the foreign
        ' key. CtaCte, which was added with True in the fourth argument, does not.
        oCtaCte.GetLlaveForanea(aForanea)
        Assert.Equal(1, aForanea.Count)
        Assert.Equal("Empresa", CType(aForanea(0), cCampo).Nombre)
        ' The field's indexer, given an alias, prefixes the name with it.
        Assert.Equal("cc.Empresa", CType(aForanea(0), cCampo)("cc"))

        Dim aTablas As ArrayList = Nothing
        oCtaCte.GetTablasRel(aTablas, aForanea)
        ' The only related table is the one added at AddTablaPadre, and it holds every field of
        ' that key.
        Assert.Same(oEmpresa, Assert.Single(aTablas))
        Assert.True(oEmpresa.FoundAllCampos(aForanea))

        Dim oOrigen As New cTable
        oOrigen.SetProps("CtaCteAnt", "o")
        ' Each key field becomes cc.Field=o.Field. With a single field, no "And" joins the terms.
        Assert.Equal("cc.Empresa=o.Empresa", oCtaCte.GetLogicExpr(New ArrayList, aForanea, "And", oOrigen))

        ' Saldo, the field added with the trailing True, is left out of the list.
        Assert.Equal("x.Empresa,x.CtaCte", oSchema.GetLstCampos(oCtaCte.GetCollCampos(), "x."))
    End Sub

    <Fact>
    Public Sub El_esquema_registra_tablas_fuente_por_nombre_o_alias_y_destinos_unicos()
        Dim oSchema As New cSchemaManager
        Assert.True(oSchema.Init("esquema.xml", "E01"))
        Assert.False(oSchema.ErrorFound)
        Dim oDoc As New cTable
        oDoc.SetProps("Documento", "d")
        oSchema.CollTablas.Add(oDoc, oDoc.Nombre)

        Dim oTabla As cTable = Nothing
        ' GetTabla finds a table by its alias and returns False for an alias it does not know.
        Assert.True(oSchema.GetTabla("d", oTabla))
        Assert.Same(oDoc, oTabla)
        Assert.False(oSchema.GetTabla("z", oTabla))

        ' AddTablaFuente links the named table to a destination name, which is then readable as
        ' NombreTablaDestino.
        oSchema.AddTablaFuente("Documento", "DocDest")
        Assert.True(oSchema.GetTablaFuente("Documento", oTabla))
        Assert.Same(oDoc, oTabla)
        Assert.Equal("DocDest", oTabla.NombreTablaDestino)

        oSchema.AddTablaDestino("DocDest", "Correlativo", "A1")
        ' Adding the same destination entry a second time throws.
        Assert.ThrowsAny(Of Exception)(Sub() oSchema.AddTablaDestino("DocDest", "Correlativo", "A1"))
        oSchema.ClearCollections()
        ' ClearCollections empties all three collections.
        Assert.Equal(0, oSchema.CollTablas.Count + oSchema.CollTablasFuente.Count + oSchema.CollTablasDestino.Count)
    End Sub

End Class
