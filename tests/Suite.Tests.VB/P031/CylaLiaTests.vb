Imports Xunit
Imports RalraDor
Imports RalraDor.CylaLia

Public Class CylaLiaTests

    <Fact>
    Public Sub Los_campos_de_ancho_fijo_se_rellenan_a_la_derecha_por_defecto()
        Assert.Equal("00042", CylaLia.SetFormatNumber("42", 5))
        Assert.Equal("3456", CylaLia.SetFormatNumber("123456", 4))
        Assert.Equal("  abc", CylaLia.SetFormatString("abc ", 5))
        Assert.Equal("abc  ", CylaLia.SetFormatString("abc", 5, True))
        Assert.Equal("05032010", CylaLia.SetFormatDate(New Date(2010, 3, 5).ToString()))
        Assert.Equal(Space(8), CylaLia.SetFormatDate("n/a"))
        Assert.Equal("1", CylaLia.SetFormatFlag(True))
    End Sub

    <Fact>
    Public Sub GetStringLin_sigue_tras_lineas_en_blanco_y_para_en_la_seccion_siguiente()
        Dim sFile As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(sFile, "[Conexion]" & vbCrLf & vbCrLf & "Port= 80 " & vbCrLf & "[Otra]" & vbCrLf & "Clave=x" & vbCrLf)
        Try
            Assert.Equal(" 80 ", IniFile.GetStringLin("CONEXION", "port", "def", sFile))
            Assert.Equal("def", IniFile.GetStringLin("Conexion", "Clave", "def", sFile))
        Finally
            IO.File.Delete(sFile)
        End Try
    End Sub

    <Fact>
    Public Sub El_arbol_anida_nodos_y_lista_los_hijos_con_hijos()
        Dim oTree As ITreeManager = New TreeManager
        oTree.Init("Menu", "0")
        oTree.AddNode("Ventas", "V")
        oTree.AddNode("Facturas", "F", "V")
        oTree.AddNode("Compras", "C")

        Dim aItems As Array = CType(oTree, TreeManager).GetItemArray("0", False)
        Assert.Equal(1, aItems.Length)
        Assert.Equal("V", CType(aItems(0), cCodDesc).Codigo)
        Dim oNode As ITreeItemManager = Nothing
        Dim bLeaf As Boolean
        Assert.True(oTree.GetItem(oNode, "F", bLeaf))
        Assert.True(bLeaf)
        Assert.Null(CType(oTree, TreeManager).GetItemArray("C"))
    End Sub

    <Fact>
    Public Sub XmlChk_sigue_la_ruta_de_etiquetas()
        Dim oXml As New Chilkat.Xml
        oXml.LoadXml("<Doc><Cab><Num>12</Num></Cab><Det>x</Det></Doc>")
        Assert.Equal("12", XmlChk.GetElmtValue(oXml, "Cab/Num"))
        Assert.Equal("x", XmlChk.GetElmtValue(oXml, "Det"))
        Assert.Equal("", XmlChk.GetElmtValue(oXml, "Cab/Otro"))
        Assert.Equal("Num", XmlChk.GetElmt(oXml, "Cab/Num").Tag)
    End Sub

End Class
