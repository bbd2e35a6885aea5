' Reads lookup rows from gen_tabcod for the company in ParamGeneralesERP.Empresa, with one
' Load/Cargar pair for each kind: comuna, ciudad, moneda, banco, area and pais. Each Load function
' opens a SQL helper on ConexionGL and Trans, runs one parameterized query, stores the result in
' the shared ReturnDS field and returns "1", "0" or "2". The matching Cargar method takes that
' DataSet and copies each row onto the entry at the same 1-based position in the matching
' collection of ParamGeneralesERP. Cargar needs a non-Nothing DataSet, and it must receive
' ReturnDS before another Load call overwrites it.
Imports elvavelBLComunesCE
Public Class elvavelDA_ParamGeneralesERP

    ''' <summary>
    ''' ParamGeneralesERP supplies the connection, the company code and the six target collections.
    ''' ParametroERP is only a working reference that each Cargar loop reassigns for every row.
    ''' </summary>
    Public ParamGeneralesERP As elvavelParamGeneralesCE.IParamGeneralesERP
    Public ParametroERP As elvavelParamGeneralesCE.IParametrosERP

    Public ReturnDS As DataSet

    Private Trans As SqlClient.SqlTransaction
    Private FuncDA As New FuncionesComunesDA
    ''' <summary>
    ''' ReturnVac means the query ran but found no rows, ReturnOk means at least one row came back,
    ''' and ReturnErr means GetDataSet gave Nothing; every loader below returns one of these three.
    ''' </summary>
    Private ReturnVac As Char = "0"
    Private ReturnOk As Char = "1"
    Private ReturnErr As Char = "2"

    ''' <summary>
    ''' Returns rows of tipo 'GEN_COMUNA' ordered by codigo, so after
    ''' CargarColeccionParamGeneralComunas, Comuna(1) holds the lowest code, Comuna(2) the next one,
    ''' and so on.
    ''' </summary>
    Public Function LoadParamGeneralComunas() As Char

        Dim Sql As New SQL

        Dim Comm As String

        Dim SqlStmt As New System.Text.StringBuilder

        Dim dsParamGeneralCom As New DataSet

        Sql.Open(ParamGeneralesERP.ConexionGL, Trans)

        Sql.ClearParameter()

        SqlStmt.Remove(0, SqlStmt.Length)
        Comm = " select codigo,nemotecnico,descripcion " & _
               "   from  gen_tabcod" & _
               " where empresa=@empresa and tipo='GEN_COMUNA' order by Codigo"
        SqlStmt.Append(Comm)
        Sql.tSql = SqlStmt.ToString

        ' The company code is bound as @empresa after Vb2Sql, not concatenated into the text;
        ' every loader in this class does the same.
        Sql.AddParameter("@empresa", FuncDA.Vb2Sql(ParamGeneralesERP.Empresa, 8))

        dsParamGeneralCom = Sql.GetDataSet

        If Not IsNothing(dsParamGeneralCom) Then

            ' The empty case still stores the DataSet, so ReturnDS is Nothing only when the result
            ' is ReturnErr.
            If dsParamGeneralCom.Tables(0).Rows.Count > 0 Then
                ReturnDS = dsParamGeneralCom
                Return ReturnOk
            Else
                ReturnDS = dsParamGeneralCom
                Return ReturnVac
            End If
        Else
            ReturnDS = Nothing
            Return ReturnErr

        End If

    End Function

    ''' <summary>
    ''' Needs a DataSet whose Tables(0) has CODIGO, DESCRIPCION and NEMOTECNICO columns. Nothing is
    ''' added to Comuna, so it must already hold an entry at every position from 1 to the row count;
    ''' with 3 rows, positions 1 to 3 are overwritten.
    ''' </summary>
    Public Sub CargarColeccionParamGeneralComunas(ByVal ds As DataSet)

        Dim ParametroDR As DataRow

        Dim ParametroDT As DataTable = ds.Tables(0)

        Dim i As Integer = 1

        For Each ParametroDR In ParametroDT.Rows
            ' i starts at 1 and rises once per row, so row k of the table writes to position k.
            ParametroERP = ParamGeneralesERP.Comuna(i)

            ParametroERP.Codigo = FuncDA.Sql2Vb(ParametroDR.Item("CODIGO").ToString, 8)
            ParametroERP.Descripcion = FuncDA.Sql2Vb(ParametroDR.Item("DESCRIPCION").ToString, 8)
            ParametroERP.Nemotecnico = FuncDA.Sql2Vb(ParametroDR.Item("NEMOTECNICO").ToString, 8)

            i = i + 1
        Next

    End Sub

    ''' <summary>
    ''' Same pattern as the comuna loader, with tipo 'GEN_CIUDAD' ordered by codigo; its rows feed
    ''' the Ciudad collection.
    ''' </summary>
    Public Function LoadParamGeneralCiudad() As Char

        Dim Sql As New SQL

        Dim Comm As String

        Dim SqlStmt As New System.Text.StringBuilder

        Dim dsParamGeneralCiu As New DataSet

        Sql.Open(ParamGeneralesERP.ConexionGL, Trans)

        Sql.ClearParameter()

        SqlStmt.Remove(0, SqlStmt.Length)
        Comm = " select codigo,nemotecnico,descripcion  " & _
               "  from  gen_tabcod" & _
               " where empresa=@empresa and tipo='GEN_CIUDAD' order by codigo "
        SqlStmt.Append(Comm)
        Sql.tSql = SqlStmt.ToString

        Sql.AddParameter("@empresa", FuncDA.Vb2Sql(ParamGeneralesERP.Empresa, 8))

        dsParamGeneralCiu = Sql.GetDataSet

        If Not IsNothing(dsParamGeneralCiu) Then

            If dsParamGeneralCiu.Tables(0).Rows.Count > 0 Then
                ReturnDS = dsParamGeneralCiu
                Return ReturnOk
            Else
                ReturnDS = dsParamGeneralCiu
                Return ReturnVac
            End If
        Else
            ReturnDS = Nothing
            Return ReturnErr

        End If

    End Function

    Public Sub CargarColeccionParamGeneralCiudad(ByVal ds As DataSet)

        Dim ParametroDR As DataRow

        Dim ParametroDT As DataTable = ds.Tables(0)

        Dim i As Integer = 1

        For Each ParametroDR In ParametroDT.Rows
            ParametroERP = ParamGeneralesERP.Ciudad(i)

            ParametroERP.Codigo = FuncDA.Sql2Vb(ParametroDR.Item("CODIGO").ToString, 8)
            ParametroERP.Descripcion = FuncDA.Sql2Vb(ParametroDR.Item("DESCRIPCION").ToString, 8)
            ParametroERP.Nemotecnico = FuncDA.Sql2Vb(ParametroDR.Item("NEMOTECNICO").ToString, 8)

            i = i + 1
        Next

    End Sub

    ''' <summary>
    ''' Joins the GEN_MONEDA rows (g) with two single setting rows: M, the config.empresa row coded
    ''' 'Moneda', and B, the config.contab row coded 'BiMoneda'. If either setting row is missing,
    ''' the join yields no rows and the result is ReturnVac. There is no ORDER BY, so row order is
    ''' whatever the server returns.
    ''' </summary>
    Public Function LoadParamGeneralMonedas(Optional ByVal fecha As String = "") As Char

        Dim Sql As New SQL

        Dim Comm As String

        Dim SqlStmt As New System.Text.StringBuilder

        Dim dsParamGeneralMon As New DataSet

        Sql.Open(ParamGeneralesERP.ConexionGL, Trans)

        Sql.ClearParameter()

        SqlStmt.Remove(0, SqlStmt.Length)
        ' texto1 is computed rather than read. If M.texto is "A" and B.texto is "B", currency A
        ' gets 'BASE', currency B gets 'BIMONEDA', and any other currency gets NULL. $VALOR4$ and
        ' $GENTASCAM$ are placeholders filled in below; the trailing space lets further AND
        ' conditions be appended.
        Comm = "select g.codigo,g.nemotecnico,g.descripcion  ,g.texto ,case g.codigo when M.texto then 'BASE' else case g.codigo when B.texto then 'BIMONEDA' end  end texto1 ,g.texto2,g.texto3,g.texto4,g.texto5 ,g.valor1,g.valor2,g.valor3, $VALOR4$ valor4,g.valor5  from gen_tabcod g,gen_tabcod M , gen_tabcod B $GENTASCAM$  where g.empresa=@empresa and g.tipo='GEN_MONEDA'  and M.empresa=@empresa and M.tipo='config.empresa' and M.codigo='Moneda'  and B.empresa=@empresa and B.tipo='config.contab' and B.codigo='BiMoneda' "

        ' With a date, the query adds gen_tascam t through the legacy =* outer join on the
        ' currency code, so g rows are kept. valor4 then becomes t.valor for that date, which is
        ' parsed with style 103 (dd/mm/yyyy).
        If Trim(fecha) <> "" Then
            Comm = Comm & "AND t.empresa=@empresa AND t.moneda =* g.codigo AND t.fecha = CONVERT(datetime,@fecha,103) "
            Comm = Replace(Comm, "$VALOR4$", "t.valor")
            Comm = Replace(Comm, "$GENTASCAM$", ", gen_tascam t ")
            Sql.AddParameter("@fecha", fecha)
        Else
            ' Both placeholders are replaced in either branch; a placeholder left in place would
            ' reach the server as literal text.
            Comm = Replace(Comm, "$VALOR4$", "g.valor4")
            Comm = Replace(Comm, "$GENTASCAM$", "")
        End If

        SqlStmt.Append(Comm)
        Sql.tSql = SqlStmt.ToString

        Sql.AddParameter("@empresa", FuncDA.Vb2Sql(ParamGeneralesERP.Empresa, 8))

        dsParamGeneralMon = Sql.GetDataSet

        If Not IsNothing(dsParamGeneralMon) Then

            If dsParamGeneralMon.Tables(0).Rows.Count > 0 Then
                ReturnDS = dsParamGeneralMon
                Return ReturnOk
            Else
                ReturnDS = dsParamGeneralMon
                Return ReturnVac
            End If
        Else
            ReturnDS = Nothing
            Return ReturnErr

        End If

    End Function

    ''' <summary>
    ''' Copies all fourteen columns onto Moneda(i). A NULL texto1 or valor4 arrives as an empty
    ''' string through DBNull.ToString before Sql2Vb. Valor4 holds either g.valor4 or the rate for
    ''' the date, depending on how the loader was called.
    ''' </summary>
    Public Sub CargarColeccionParamGeneralMonedas(ByVal ds As DataSet)

        Dim ParametroDR As DataRow

        Dim ParametroDT As DataTable = ds.Tables(0)

        Dim i As Integer = 1

        For Each ParametroDR In ParametroDT.Rows
            ParametroERP = ParamGeneralesERP.Moneda(i)

            ParametroERP.Codigo = FuncDA.Sql2Vb(ParametroDR.Item("CODIGO").ToString, 8)
            ParametroERP.Descripcion = FuncDA.Sql2Vb(ParametroDR.Item("DESCRIPCION").ToString, 8)
            ParametroERP.Nemotecnico = FuncDA.Sql2Vb(ParametroDR.Item("NEMOTECNICO").ToString, 8)
            ParametroERP.Texto = FuncDA.Sql2Vb(ParametroDR.Item("TEXTO").ToString, 8)
            ParametroERP.Texto1 = FuncDA.Sql2Vb(ParametroDR.Item("TEXTO1").ToString, 8)
            ParametroERP.Texto2 = FuncDA.Sql2Vb(ParametroDR.Item("TEXTO2").ToString, 8)
            ParametroERP.Texto3 = FuncDA.Sql2Vb(ParametroDR.Item("TEXTO3").ToString, 8)
            ParametroERP.Texto4 = FuncDA.Sql2Vb(ParametroDR.Item("TEXTO4").ToString, 8)
            ParametroERP.Texto5 = FuncDA.Sql2Vb(ParametroDR.Item("TEXTO5").ToString, 8)
            ParametroERP.Valor1 = FuncDA.Sql2Vb(ParametroDR.Item("VALOR1").ToString, 5)
            ParametroERP.Valor2 = FuncDA.Sql2Vb(ParametroDR.Item("VALOR2").ToString, 5)
            ParametroERP.Valor3 = FuncDA.Sql2Vb(ParametroDR.Item("VALOR3").ToString, 5)
            ParametroERP.Valor4 = FuncDA.Sql2Vb(ParametroDR.Item("VALOR4").ToString, 5)
            ParametroERP.Valor5 = FuncDA.Sql2Vb(ParametroDR.Item("VALOR5").ToString, 5)

            i = i + 1
        Next

    End Sub

    ''' <summary>
    ''' Same pattern, with tipo 'GEN_BCO' ordered by codigo; its rows feed the Banco collection.
    ''' </summary>
    Public Function LoadParamGeneralBanco() As Char

        Dim Sql As New SQL

        Dim Comm As String

        Dim SqlStmt As New System.Text.StringBuilder

        Dim dsParamGeneralBco As New DataSet

        Sql.Open(ParamGeneralesERP.ConexionGL, Trans)

        Sql.ClearParameter()

        SqlStmt.Remove(0, SqlStmt.Length)
        Comm = " select codigo,nemotecnico,descripcion   " & _
               " from  gen_tabcod " & _
               "where empresa=@empresa and tipo='GEN_BCO' order by codigo"
        SqlStmt.Append(Comm)
        Sql.tSql = SqlStmt.ToString

        Sql.AddParameter("@empresa", FuncDA.Vb2Sql(ParamGeneralesERP.Empresa, 8))

        dsParamGeneralBco = Sql.GetDataSet

        If Not IsNothing(dsParamGeneralBco) Then

            If dsParamGeneralBco.Tables(0).Rows.Count > 0 Then
                ReturnDS = dsParamGeneralBco
                Return ReturnOk
            Else
                ReturnDS = dsParamGeneralBco
                Return ReturnVac
            End If
        Else
            ReturnDS = Nothing
            Return ReturnErr

        End If

    End Function

    ''' <summary>
    ''' Needs Banco to already hold an entry for each row position, because entries are overwritten
    ''' and never added.
    ''' </summary>
    Public Sub CargarColeccionParamGeneralBanco(ByVal ds As DataSet)

        Dim ParametroDR As DataRow

        Dim ParametroDT As DataTable = ds.Tables(0)

        Dim i As Integer = 1

        For Each ParametroDR In ParametroDT.Rows
            ParametroERP = ParamGeneralesERP.Banco(i)

            ParametroERP.Codigo = FuncDA.Sql2Vb(ParametroDR.Item("CODIGO").ToString, 8)
            ParametroERP.Descripcion = FuncDA.Sql2Vb(ParametroDR.Item("DESCRIPCION").ToString, 8)
            ParametroERP.Nemotecnico = FuncDA.Sql2Vb(ParametroDR.Item("NEMOTECNICO").ToString, 8)

            i = i + 1
        Next

    End Sub

    ''' <summary>
    ''' Same pattern, with tipo 'GEN_AREA' ordered by codigo; its rows feed the Area collection.
    ''' </summary>
    Public Function LoadParamGeneralArea() As Char

        Dim Sql As New SQL

        Dim Comm As String

        Dim SqlStmt As New System.Text.StringBuilder

        Dim dsParamGeneralAr As New DataSet

        Sql.Open(ParamGeneralesERP.ConexionGL, Trans)

        Sql.ClearParameter()

        SqlStmt.Remove(0, SqlStmt.Length)
        Comm = " select codigo,nemotecnico,descripcion  " & _
               "  from  gen_tabcod" & _
               " where empresa=@empresa and tipo='GEN_AREA' order by codigo"
        SqlStmt.Append(Comm)
        Sql.tSql = SqlStmt.ToString

        Sql.AddParameter("@empresa", FuncDA.Vb2Sql(ParamGeneralesERP.Empresa, 8))

        dsParamGeneralAr = Sql.GetDataSet

        If Not IsNothing(dsParamGeneralAr) Then

            If dsParamGeneralAr.Tables(0).Rows.Count > 0 Then
                ReturnDS = dsParamGeneralAr
                Return ReturnOk
            Else
                ReturnDS = dsParamGeneralAr
                Return ReturnVac
            End If
        Else
            ReturnDS = Nothing
            Return ReturnErr

        End If

    End Function

    Public Sub CargarColeccionParamGeneralArea(ByVal ds As DataSet)

        Dim ParametroDR As DataRow

        Dim ParametroDT As DataTable = ds.Tables(0)

        Dim i As Integer = 1

        For Each ParametroDR In ParametroDT.Rows
            ParametroERP = ParamGeneralesERP.Area(i)

            ParametroERP.Codigo = FuncDA.Sql2Vb(ParametroDR.Item("CODIGO").ToString, 8)
            ParametroERP.Descripcion = FuncDA.Sql2Vb(ParametroDR.Item("DESCRIPCION").ToString, 8)
            ParametroERP.Nemotecnico = FuncDA.Sql2Vb(ParametroDR.Item("NEMOTECNICO").ToString, 8)

            i = i + 1
        Next

    End Sub

    ''' <summary>
    ''' Reads the rows of tipo 'GEN_PAIS', ordered by codigo; CargarColeccionParamGeneralNacion
    ''' places them in the Nacion collection.
    ''' </summary>
    Public Function LoadParamGeneralNacion() As Char

        Dim Sql As New SQL

        Dim Comm As String

        Dim SqlStmt As New System.Text.StringBuilder

        Dim dsParamGeneralN As New DataSet

        Sql.Open(ParamGeneralesERP.ConexionGL, Trans)

        Sql.ClearParameter()

        SqlStmt.Remove(0, SqlStmt.Length)
        Comm = " select codigo,nemotecnico,descripcion   " & _
               " from  gen_tabcod " & _
               "where empresa=@empresa and tipo='GEN_PAIS' order by codigo"
        SqlStmt.Append(Comm)
        Sql.tSql = SqlStmt.ToString

        Sql.AddParameter("@empresa", FuncDA.Vb2Sql(ParamGeneralesERP.Empresa, 8))

        dsParamGeneralN = Sql.GetDataSet

        If Not IsNothing(dsParamGeneralN) Then

            If dsParamGeneralN.Tables(0).Rows.Count > 0 Then
                ReturnDS = dsParamGeneralN
                Return ReturnOk
            Else
                ReturnDS = dsParamGeneralN
                Return ReturnVac
            End If
        Else
            ReturnDS = Nothing
            Return ReturnErr

        End If

    End Function

    ''' <summary>
    ''' Writes row k onto Nacion(k), so Nacion must already have at least as many entries as the
    ''' DataSet has rows.
    ''' </summary>
    Public Sub CargarColeccionParamGeneralNacion(ByVal ds As DataSet)

        Dim ParametroDR As DataRow

        Dim ParametroDT As DataTable = ds.Tables(0)

        Dim i As Integer = 1

        For Each ParametroDR In ParametroDT.Rows
            ParametroERP = ParamGeneralesERP.Nacion(i)

            ParametroERP.Codigo = FuncDA.Sql2Vb(ParametroDR.Item("CODIGO").ToString, 8)
            ParametroERP.Descripcion = FuncDA.Sql2Vb(ParametroDR.Item("DESCRIPCION").ToString, 8)
            ParametroERP.Nemotecnico = FuncDA.Sql2Vb(ParametroDR.Item("NEMOTECNICO").ToString, 8)

            i = i + 1
        Next

    End Sub

End Class
