Imports System.Data.SqlClient
Imports Xunit
Imports welreLix

''' <summary>
''' The WHERE that CResultProvider.GetResult adds to a lookup's SELECT, run on the database stand-in
''' over rows of company T41 in gen_tabcod (codes A1..D1, Valor1 1..7).
''' </summary>
Public Class CResultProviderTests
    Implements IDisposable

    ''' <summary>
    ''' Every case except the last two paging ones starts from this query; its ORDER BY Codigo fixes
    ''' the order in which Codigos joins the expected codes, and it is what lets the paging case
    ''' page.
    ''' </summary>
    Private Const SELECT_T41 As String = "SELECT Codigo, Descripcion, Valor1 FROM gen_tabcod WHERE Empresa = 'T41' ORDER BY Codigo"
    ''' <summary>
    ''' Shared by the seeding, the cleanup and every provider; xUnit builds a new instance per test,
    ''' so each test opens its own connection and reseeds.
    ''' </summary>
    Private ReadOnly oCnn As New SqlConnection(TestDb.ConnectionString)

    Public Sub New()
        oCnn.Open()
        ' Deleting first keeps rows left by an interrupted run from doubling the expected lists.
        Ejecutar("DELETE FROM gen_tabcod WHERE Empresa = 'T41'")
        ' Valor1 is the position plus one, so A1=1, A2=2, B1=3, B2=4, C1=5, C2=6, D1=7; the
        ' numeric and range cases count on this.
        Dim aFilas() As String = {"A1", "A2", "B1", "B2", "C1", "C2", "D1"}
        For i As Integer = 0 To aFilas.Length - 1
            Dim oCmd As New SqlCommand("INSERT INTO gen_tabcod (Empresa, Tipo, Codigo, Descripcion, Valor1) VALUES ('T41', 'LIX', @c, @d, @v)", oCnn)
            oCmd.Parameters.AddWithValue("@c", aFilas(i))
            ' Only C1 gets a description with an apostrophe, for the equality case that needs the
            ' quote doubled in the generated WHERE.
            oCmd.Parameters.AddWithValue("@d", If(aFilas(i) = "C1", "O'Higgins", "Desc " & aFilas(i)))
            oCmd.Parameters.AddWithValue("@v", i + 1)
            oCmd.ExecuteNonQuery()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Ejecutar("DELETE FROM gen_tabcod WHERE Empresa = 'T41'")
        oCnn.Close()
    End Sub

    Private Sub Ejecutar(ByVal sSql As String)
        Call New SqlCommand(sSql, oCnn).ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Sets the shared connection, the lookup type and the SQL, before the column calls each test
    ''' adds.
    ''' </summary>
    Private Function Proveedor(ByVal sSql As String, Optional ByVal sTipo As String = "F8") As CResultProvider
        Dim oProv As New CResultProvider
        oProv.SetConnectionParams(oCnn)
        oProv.Tipo = sTipo
        oProv.SetSqlCommand(sSql)
        Return oProv
    End Function

    Private Shared Function Codigos(ByVal oProv As CResultProvider, Optional ByVal iPaginar As Integer = 0,
                                    Optional ByVal sAnterior As String = "") As String
        ' The empty first argument, the page size, the key column Codigo and the previous key,
        ' already written as an SQL literal, go straight to GetResult.
        Dim oDs As DataSet = oProv.GetResult("", iPaginar, "Codigo", sAnterior)
        ' Checking ErrorFound before touching the tables turns a failed query into a failure that
        ' shows Status, not a null reference.
        Assert.False(oProv.ErrorFound, oProv.Status)
        Return String.Join(",", oDs.Tables(0).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Codigo"))))
    End Function

    <Fact>
    Public Sub Los_textos_se_filtran_con_LIKE_o_igualdad_y_las_comillas_se_duplican()
        Dim oProv As CResultProvider = Proveedor(SELECT_T41)
        ' The tenth argument turns on LIKE: the lowercase 'b' matches B1 and B2 under the
        ' database's collation, and no other code holds a b.
        oProv.AddColumn("Codigo", 80, "Codigo", True, "STRING", "", True, True, True, True, "b")
        Assert.Equal("B1,B2", Codigos(oProv))

        oProv = Proveedor(SELECT_T41)
        ' With LIKE off the comparison is equality, and O'Higgins only reaches C1 if its quote is
        ' doubled in the literal.
        oProv.AddColumn("Descripcion", 80, "Descripcion", False, "STRING", "", True, True, True, False, "O'Higgins")
        Assert.Equal("C1", Codigos(oProv))

        ' A parameter that is not shown (VISIBLEPARAM false) does not filter.
        oProv = Proveedor(SELECT_T41)
        oProv.AddColumn("Codigo", 80, "Codigo", True, "STRING", "", True, True, False, True, "B")
        Assert.Equal("A1,A2,B1,B2,C1,C2,D1", Codigos(oProv))
    End Sub

    <Fact>
    Public Sub Los_numeros_se_comparan_segun_mayor_menor_e_igual()
        ' Value 5 against Valor1: greater gives 6 and 7 (C2, D1), greater-or-equal adds C1, less
        ' gives 1 to 4, less-or-equal adds C1, and no flag means equality, only C1.
        Dim aCasos As (bMayor As Boolean, bMenor As Boolean, bIgual As Boolean, sEsperado As String)() = {
            (True, False, False, "C2,D1"), (True, False, True, "C1,C2,D1"),
            (False, True, False, "A1,A2,B1,B2"), (False, True, True, "A1,A2,B1,B2,C1"), (False, False, False, "C1")}
        For Each oCaso In aCasos
            Dim oProv As CResultProvider = Proveedor(SELECT_T41)
            ' The two Nothing arguments are the range bounds the SE case fills; the three flags
            ' follow them.
            oProv.AddColumn("Valor1", 10, "Valor1", False, "NUMERIC", "", True, True, True, False, "5",
                            Nothing, Nothing, oCaso.bMayor, oCaso.bMenor, oCaso.bIgual)
            Assert.Equal(oCaso.sEsperado, Codigos(oProv))
        Next
    End Sub

    <Fact>
    Public Sub SE_filtra_por_rangos_y_agrega_la_columna_de_marca()
        Dim oProv As CResultProvider = Proveedor(SELECT_T41, "SE")
        ' Codigo from A2 to C1 keeps A2, B1, B2, C1; Valor1 from 3 with an empty upper bound then
        ' drops A2 (2), leaving B1, B2, C1.
        oProv.AddColumn("Codigo", 80, "Codigo", True, "STRING", "", True, True, True, False, Nothing, "A2", "C1")
        oProv.AddColumn("Valor1", 10, "Valor1", False, "NUMERIC", "", True, True, True, False, Nothing, "3", "")
        Dim oDs As DataSet = oProv.GetResult()
        Assert.Equal("check", oDs.Tables(0).Columns(0).ColumnName)
        Assert.Equal({"B1", "B2", "C1"}, oDs.Tables(0).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Codigo"))).ToArray())
    End Sub

    <Fact>
    Public Sub Pagina_desde_la_clave_anterior_con_o_sin_marca_WHR_PAG()
        ' Without the marker the page key goes after the last WHERE.
        Dim oProv As CResultProvider = Proveedor(SELECT_T41)
        Assert.Equal("A1,A2,B1", Codigos(oProv, 3, "''"))
        ' Page size 3 after key 'B1' gives the next three codes in Codigo order: B2, C1, C2.
        Assert.Equal("B2,C1,C2", Codigos(oProv, 3, "'B1'"))

        ' With the marker the key goes where it stands (here inside a subquery with its own WHERE).
        oProv = Proveedor("SELECT Codigo FROM gen_tabcod WHERE /*WHR-PAG*/ Empresa = 'T41' AND Codigo IN " &
                          "(SELECT Codigo FROM gen_tabcod WHERE Valor1 > 1) ORDER BY Codigo")
        ' The subquery keeps codes with Valor1 above 1; after 'C1' that leaves C2 and D1.
        Assert.Equal("C2,D1", Codigos(oProv, 3, "'C1'"))

        ' Without ORDER BY there is no paging: every row comes back.
        oProv = Proveedor("SELECT Codigo FROM gen_tabcod WHERE Empresa = 'T41'")
        Assert.Equal(7, Codigos(oProv, 3, "'B1'").Split(","c).Length)
    End Sub

    <Fact>
    Public Sub Un_numero_que_no_lo_es_no_llega_al_SQL_y_queda_en_Status()
        Dim oProv As CResultProvider = Proveedor(SELECT_T41)
        ' Pasted as text this value would make the condition true for every row; the NUMERIC
        ' column rejects it before any query runs.
        oProv.AddColumn("Valor1", 10, "Valor1", False, "NUMERIC", "", True, True, True, False, "1 OR 1=1")
        ' GetResult then returns Nothing instead of a DataSet, so callers check ErrorFound first.
        Assert.Null(oProv.GetResult())
        Assert.True(oProv.ErrorFound)
        Assert.NotEmpty(oProv.Status)
    End Sub
End Class
