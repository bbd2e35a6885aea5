''' <summary>
''' Loads the company configuration rows (tipo 'config.empresa' in gen_tabcod) into
''' ParamConfigEmpresaERP.ConfigEmpresa. Return codes and ReturnDS follow the same rules as
''' elvavelDA_ParamGeneralesERP.
''' </summary>
Public Class elvavelDA_ParamConfigEmpresaERP

    ''' <summary>
    ''' ParamConfigEmpresaERP supplies ConexionGL, Empresa and the ConfigEmpresa collection;
    ''' ConfigEmpresaERP is the working reference to the entry being filled in the loop below.
    ''' </summary>
    Public ParamConfigEmpresaERP As elvavelParamGeneralesCE.IParamConfigEmpresaERP
    Public ConfigEmpresaERP As elvavelParamGeneralesCE.IParametrosERP

    Public ReturnDS As DataSet

    Private Trans As SqlClient.SqlTransaction
    Private FuncDA As New FuncionesComunesDA
    ''' <summary>
    ''' "0" means no rows, "1" means at least one row, and "2" means GetDataSet returned Nothing.
    ''' </summary>
    Private ReturnVac As Char = "0"
    Private ReturnOk As Char = "1"
    Private ReturnErr As Char = "2"

    Public Function LoadParamConfigEmpresa() As Char

        Dim Sql As New SQL

        Dim Comm As String

        Dim SqlStmt As New System.Text.StringBuilder

        Dim dsParamConfigEmpresa As New DataSet

        Sql.Open(ParamConfigEmpresaERP.ConexionGL, Trans)

        Sql.ClearParameter()

        SqlStmt.Remove(0, SqlStmt.Length)
        Comm = " select codigo,nemotecnico,descripcion,texto,texto1,texto2,texto3,texto4,texto5,valor1,valor2,valor3,valor4,valor5 " & _
               "   from  gen_tabcod" & _
               " where empresa=@empresa and tipo='config.empresa' "
        SqlStmt.Append(Comm)
        Sql.tSql = SqlStmt.ToString

        ' The company code is bound as a parameter after Vb2Sql, not concatenated into the query
        ' text.
        Sql.AddParameter("@empresa", FuncDA.Vb2Sql(ParamConfigEmpresaERP.Empresa, 8))

        dsParamConfigEmpresa = Sql.GetDataSet

        If Not IsNothing(dsParamConfigEmpresa) Then

            ' Both non-Nothing cases keep the DataSet in ReturnDS, so only the "2" case leaves
            ' ReturnDS unusable for CargarColeccionParamConfigEmpresa.
            If dsParamConfigEmpresa.Tables(0).Rows.Count > 0 Then
                ReturnDS = dsParamConfigEmpresa
                Return ReturnOk
            Else
                ReturnDS = dsParamConfigEmpresa
                Return ReturnVac
            End If
        Else
            ReturnDS = Nothing
            Return ReturnErr

        End If

    End Function

    ''' <summary>
    ''' Reads ds.Tables(0), so ds must not be Nothing. Existing entries in ConfigEmpresa are filled
    ''' from the rows, added again under their Codigo as key, and then the original positions are
    ''' removed.
    ''' </summary>
    Public Sub CargarColeccionParamConfigEmpresa(ByVal ds As DataSet)

        Dim ParametroDR As DataRow

        Dim ParametroDT As DataTable = ds.Tables(0)

        Dim i As Integer = 1
        ' z is taken before any Add, so it counts only the entries that were already present.
        Dim z As Integer = ParamConfigEmpresaERP.ConfigEmpresa.Count

        For Each ParametroDR In ParametroDT.Rows
            ' Row k reads position k. With z = 3 and three rows, positions 1 to 3 are the original
            ' entries and the Adds land at positions 4 to 6.
            ConfigEmpresaERP = ParamConfigEmpresaERP.ConfigEmpresa(i)

            ConfigEmpresaERP.Codigo = FuncDA.Sql2Vb(ParametroDR.Item("CODIGO").ToString, 8)
            ConfigEmpresaERP.Descripcion = FuncDA.Sql2Vb(ParametroDR.Item("DESCRIPCION").ToString, 8)
            ConfigEmpresaERP.Nemotecnico = FuncDA.Sql2Vb(ParametroDR.Item("NEMOTECNICO").ToString, 8)
            ConfigEmpresaERP.Texto = FuncDA.Sql2Vb(ParametroDR.Item("Texto").ToString, 8)
            ConfigEmpresaERP.Texto1 = FuncDA.Sql2Vb(ParametroDR.Item("Texto1").ToString, 8)
            ConfigEmpresaERP.Texto2 = FuncDA.Sql2Vb(ParametroDR.Item("Texto2").ToString, 8)
            ConfigEmpresaERP.Texto3 = FuncDA.Sql2Vb(ParametroDR.Item("Texto3").ToString, 8)
            ConfigEmpresaERP.Texto4 = FuncDA.Sql2Vb(ParametroDR.Item("Texto4").ToString, 8)
            ConfigEmpresaERP.Texto5 = FuncDA.Sql2Vb(ParametroDR.Item("Texto5").ToString, 8)
            ConfigEmpresaERP.Valor1 = FuncDA.Sql2Vb(ParametroDR.Item("Valor1").ToString, 5)
            ConfigEmpresaERP.Valor2 = FuncDA.Sql2Vb(ParametroDR.Item("Valor2").ToString, 5)
            ConfigEmpresaERP.Valor3 = FuncDA.Sql2Vb(ParametroDR.Item("Valor3").ToString, 5)
            ConfigEmpresaERP.Valor4 = FuncDA.Sql2Vb(ParametroDR.Item("Valor4").ToString, 5)
            ConfigEmpresaERP.Valor5 = FuncDA.Sql2Vb(ParametroDR.Item("Valor5").ToString, 5)

            ' The Add goes to the end of the collection under Codigo as key, so the entries can
            ' later be found by code.
            ParamConfigEmpresaERP.ConfigEmpresa.Add(ConfigEmpresaERP, ConfigEmpresaERP.Codigo)
            i = i + 1
        Next

        ' Runs once for each value from 1 to z, so position 1 is removed z times. With z = 3,
        ' the first three entries are removed.
        For i = 1 To z
            ParamConfigEmpresaERP.ConfigEmpresa.Remove(1)
        Next

    End Sub

End Class
