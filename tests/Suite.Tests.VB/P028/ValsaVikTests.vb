Imports Xunit
Imports welreLix
Imports welreLix.valsaVik

''' <summary>
''' Shared helpers of valsaVik for fixed-width text fields, database and SQL values, collection
''' lookup and INI reading, and a tree kept as XML.
''' </summary>
Public Class ValsaVikTests

    <Fact>
    Public Sub Los_campos_de_ancho_fijo_se_rellenan_justifican_y_recortan()
        ' Numbers are padded with leading zeros to the width ("42" at 5 gives "00042"); True as
        ' the third argument pads on the right instead, giving "42000".
        Assert.Equal("00042", valsaVik.SetFormatNumber("42", 5))
        Assert.Equal("42000", valsaVik.SetFormatNumber("42", 5, True))
        ' A value longer than the width keeps its rightmost characters: "12345" at width 3 gives
        ' "345".
        Assert.Equal("345", valsaVik.SetFormatNumber("12345", 3))
        ' With the fourth argument True the last two places hold decimals: 12.5 becomes 1250 and
        ' 12 becomes 1200, each then zero-padded to 7.
        Assert.Equal("0001250", valsaVik.SetFormatNumber("12.5", 7, False, True))
        Assert.Equal("0001200", valsaVik.SetFormatNumber("12", 7, False, True))
        ' Text that is not a number gives an empty string, not zeros.
        Assert.Equal("", valsaVik.SetFormatNumber("abc", 5))
        ' Strings are left-justified and space-padded by default, right-justified with False, and
        ' cut to their rightmost characters when too long ("ABCDEF" at 4 gives "CDEF").
        Assert.Equal("ab   ", valsaVik.SetFormatString("ab  ", 5))
        Assert.Equal("   ab", valsaVik.SetFormatString("ab", 5, False))
        Assert.Equal("CDEF", valsaVik.SetFormatString("ABCDEF", 4))
        ' A date string comes out as yyyyMMdd, or as dd/MM/yyyy with True; text that is not a date
        ' comes back unchanged.
        Assert.Equal("20240305", valsaVik.SetFormatDate(New Date(2024, 3, 5).ToString()))
        Assert.Equal("05/03/2024", valsaVik.SetFormatDate(New Date(2024, 3, 5).ToString(), True))
        Assert.Equal("n/a", valsaVik.SetFormatDate("n/a"))
        Assert.Equal("1", valsaVik.SetFormatFlag(True))
        Assert.Equal("0", valsaVik.SetFormatFlag(False))
    End Sub

    <Fact>
    Public Sub Los_valores_de_base_de_datos_pasan_a_vb_y_a_literales_sql()
        ' DBNull turns into the empty value of the named type ("" for String, 0 for Integer, the
        ' default Date); a non-null value is returned as it is, even when it does not match the
        ' type.
        Assert.Equal("", valsaVik.GetDbVal(DBNull.Value, "String"))
        Assert.Equal(0, valsaVik.GetDbVal(DBNull.Value, "Integer"))
        Assert.Equal(New Date(), valsaVik.GetDbVal(DBNull.Value, "Date"))
        Assert.Equal("x", valsaVik.GetDbVal("x", "Integer"))
        ' SQL literals: strings are quoted with inner quotes doubled, and numbers stay bare unless
        ' "STRING" is given as the type.
        Assert.Equal("'it''s'", valsaVik.GetQVal("it's"))
        Assert.Equal("7", valsaVik.GetQVal(7))
        Assert.Equal("'7'", valsaVik.GetQVal(7, "STRING"))
        Assert.Equal("05/03/2024", valsaVik.Vb2Sql(New Date(2024, 3, 5)))
        ' A null date taken through Sql2Vb and back through Vb2Sql gives an empty string, not a
        ' date literal.
        Assert.Equal("", valsaVik.Vb2Sql(valsaVik.Sql2Vb(DBNull.Value, VariantType.Date), VariantType.Date))
    End Sub

    <Fact>
    Public Sub GetIndexInCollection_da_la_posicion_desde_uno_o_menos_uno()
        ' The lookup matches cCodDesc items by code and returns the 1-based position used by a VB
        ' Collection, or -1 when no code matches.
        Dim oColl As New Collection
        oColl.Add(New cCodDesc("A", "Alfa"))
        oColl.Add(New cCodDesc("B", "Beta"))
        Assert.Equal(2, valsaVik.GetIndexInCollection(oColl, "B"))
        Assert.Equal(-1, valsaVik.GetIndexInCollection(oColl, "Z"))
    End Sub

    <Fact>
    Public Sub GetStringLin_lee_la_clave_de_su_seccion_sin_importar_mayusculas()
        Dim sFile As String = IO.Path.GetTempFileName()
        ' "Server" also appears under [Otra], so a match there would show the section being
        ' ignored.
        IO.File.WriteAllText(sFile, "[Otra]" & vbCrLf & "Server=no" & vbCrLf & "[Conexion]" & vbCrLf & "server = srv=1 " & vbCrLf & "[Fin]" & vbCrLf & "Clave=x" & vbCrLf)
        Try
            ' Section and key match regardless of case, and spaces around the key are skipped, but
            ' the value keeps all text after the first "=", including the later "=" and its
            ' spaces.
            Assert.Equal(" srv=1 ", IniFile.GetStringLin("conexion", "SERVER", "def", sFile))
            ' "Clave" exists only under [Fin]; the next section header ends the search, so the
            ' default comes back and ErrorFound stays False.
            Assert.Equal("def", IniFile.GetStringLin("Conexion", "Clave", "def", sFile))
            Assert.False(IniFile.ErrorFound)
            ' A file that cannot be read also returns the default, but sets ErrorFound to True.
            Assert.Equal("def", IniFile.GetStringLin("Conexion", "Clave", "def", sFile & ".missing"))
            Assert.True(IniFile.ErrorFound)
            ' A blank line inside the section does not end the search.
            IO.File.WriteAllText(sFile, "[Conexion]" & vbCrLf & vbCrLf & "Server=srv" & vbCrLf)
            Assert.Equal("srv", IniFile.GetStringLin("Conexion", "Server", "def", sFile))
        Finally
            ' Runs even when an assertion fails, so the temporary file is always removed.
            IO.File.Delete(sFile)
        End Try
    End Sub

    <Fact>
    Public Sub El_arbol_guarda_nodos_bajo_su_padre_y_los_encuentra_por_clave()
        Dim oTree As ITreeManager = New TreeManager
        ' The root gets key "0"; AddNode with no parent key puts a node under the root, and with
        ' one under that parent.
        oTree.Init("Menu", "0")
        oTree.AddNode("Ventas", "V")
        ' Properties are given as an XML fragment, and GetPropertyValue reads them both as
        ' elements ("Rojo") and as "name=value" text ("Azul").
        oTree.AddNode("Facturas", "F", "V", "", "<p><Color>Rojo</Color><Orden>2</Orden></p>")
        oTree.AddNode("Notas", "N", "V", "", "<p>Color=Azul</p>")
        oTree.AddNode("Compras", "C")

        Dim oNode As ITreeItemManager = Nothing
        Dim sValue As String = ""
        Assert.True(oTree.GetNodeByKey(oNode, "F"))
        oNode.GetPropertyValue("Color", sValue)
        Assert.Equal("Rojo", sValue)
        Assert.True(oNode.IsLeaf)

        ' Children come back as cCodDesc pairs of key and name in the order added, so zero-based
        ' item 1 is "N", "Notas".
        Dim aItems As Array = oTree.GetItemArray("V")
        Assert.Equal(2, aItems.Length)
        Assert.Equal("N", CType(aItems(1), cCodDesc).Codigo)
        Assert.Equal("Notas", CType(aItems(1), cCodDesc).Descripcion)
        Assert.Equal(1, oTree.GetItemArray("0", False).Length)

        Dim sKey As String = ""
        oNode = Nothing
        Assert.True(oTree.GetRoot(oNode, sKey))
        Assert.Equal("0", sKey)
        ' An unknown key returns False whether or not a node variable is passed.
        Assert.False(oTree.GetNodeByKey(Nothing, "Z"))
        Assert.False(oTree.GetNodeByKey(oNode, "Z"))

        Dim oCopy As ITreeManager = New TreeManager
        ' GetXml and LoadXml carry names and properties over to the copy, so Notas is found there
        ' by name with its colour; malformed XML makes LoadXml return False.
        Assert.True(oCopy.LoadXml(oTree.GetXml()))
        oNode = Nothing
        Assert.True(oCopy.GetNodeByName(oNode, "Notas"))
        oNode.GetPropertyValue("Color", sValue)
        Assert.Equal("Azul", sValue)
        Assert.False(oCopy.LoadXml("<roto>"))
    End Sub

End Class
