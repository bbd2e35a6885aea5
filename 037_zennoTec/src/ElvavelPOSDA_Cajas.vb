' Finds the registers that are open for the current company and user and loads them into the
' register collection held by Caja. LeerCajasAbiertas runs the query, leaves the rows in ReturnDS
' and reports a status character. That DataSet is then meant to be passed to
' CargarColeccionCajasAbiertas, which copies each row onto the collection's entries.
Option Compare Text
Imports brimeMex.brimeMex
Imports System.Text
Imports System.Data.SqlClient
Imports welreLix

Public Class elvavelPOSDA_Cajas

    Public ReturnDS As DataSet

    Public Caja As IAperturaCaja
    Public CajaAbierta As ICajasAbiertas
    Private Trans As SqlTransaction
    Private FuncGeneral As New ElvavelGeneral
    ' retorno de funciones.
    Private ReturnVac As Char = "0"
    Private ReturnOk As Char = "1"
    Private ReturnErr As Char = "2"


    ''' <summary>
    ''' Returns "1" when rows were found, "0" for an empty result and "2" when no DataSet came back;
    ''' in the last case ReturnDS is set to Nothing.
    ''' </summary>
    Public Function LeerCajasAbiertas() As Char
        Dim SQL As New VSQL
        Dim Parms As New StringBuilder
        Dim tSql As String
        Dim ds As New DataSet
        SQL.Open(Caja.ConexionGL, Trans)
        SQL.ClearParameter()
        Parms.Remove(0, Parms.Length)
        tSql = " Select c.caja, M.fecha as Fechaapertura, M.hora as HoraApertura, M.idMov , COALESCE(g.valor5,0) as subcontrato \" & _
                             " , ifiscal as ImpresoraFiscal, serieIF as SerieImpFiscal \" & _
                             " from  CajasMov M , cajas c left join Gen_tabcod G \" & _
                             " on  c.empresa = g.empresa and c.local = g.codigo \" & _
                             " and g.tipo = (select Texto from gen_tabcod  where empresa = '$Empresa$'  and tipo = 'config.tabdoc' and Codigo = 'LOCAL') \" & _
                             "  Where c.Empresa = '$Empresa$' and c.empresa = m.empresa and c.caja = m.idcaja and m.abierta = 'S' \" & _
                             " and m.usuario = '$User$' \ "
        ' Each backslash in the template becomes a CR/LF line break. Company and user values have
        ' their single quotes doubled before they are inserted into the text.
        tSql = Replace(tSql, Chr(92), Chr(13) & Chr(10))
        tSql = Replace(tSql, "$Empresa$", Replace(Caja.Empresa, "'", "''"))
        tSql = Replace(tSql, "$User$", Replace(Caja.Usuario, "'", "''"))
        tSql = Replace(tSql, "$IFISCAL$", Caja.CodImpFiscalRI)
        tSql = Replace(tSql, "$SerieIFiscal$", Caja.SerieIFiscalRI)
        Parms.Append(tSql)
        SQL.tSql = Parms.ToString
        ds = SQL.GetDataSet
        If Not IsNothing(ds) Then
            If ds.Tables(0).Rows.Count > 0 Then
                ReturnDS = ds
                Return ReturnOk
            Else
                ReturnDS = ds
                Return ReturnVac
            End If
        End If
        ReturnDS = Nothing
        Return ReturnErr
    End Function


    ''' <summary>
    ''' Expects the table layout produced by LeerCajasAbiertas.
    ''' </summary>
    Public Sub CargarColeccionCajasAbiertas(ByVal ds As DataSet)

        Dim dt As DataTable
        dt = ds.Tables(0)

        ' Crear 1Ra caja. 
        Dim Row As DataRow
        Dim Cajas As Integer

        Cajas = 1
        For Each Row In dt.Rows
            ' Takes the existing entry at position Cajas, fills it from the row, then appends it
            ' again keyed by its register code.
            CajaAbierta = Caja.BDCajaPos.Item(Cajas)
            CajaAbierta.Caja = FuncGeneral.Sql2Vb(Row.Item("Caja").ToString, 8)
            CajaAbierta.FechaApertura = FuncGeneral.Sql2Vb(Row.Item("FECHAAPERTURA").ToString, 7)
            CajaAbierta.HoraApertura = FuncGeneral.Sql2Vb(Row.Item("HORAAPERTURA").ToString, 8)
            CajaAbierta.IDApertura = FuncGeneral.Sql2Vb(Row.Item("IDMOV").ToString, 8)
            CajaAbierta.ImpresoraFiscal = FuncGeneral.Sql2Vb(Row.Item("ImpresoraFiscal").ToString, 8)
            CajaAbierta.SerialImpFiscal = FuncGeneral.Sql2Vb(Row.Item("SerieImpFiscal").ToString, 8)
            CajaAbierta.SubContratoGalnodorLocal = FuncGeneral.Sql2Vb(Row.Item("subcontrato").ToString, 8)
            Cajas = Cajas + 1

            ' considerar el caso que agreguen dos Cajas abiertas. 
            Caja.BDCajaPos.Add(CajaAbierta, CajaAbierta.Caja)
        Next

        ' Removes position 1 once per row. For example, if the collection starts with two entries
        ' and there are two rows, the filled entries are appended at positions 3 and 4, and the
        ' two removals leave just those.
        For Cajas = 1 To dt.Rows.Count
            Caja.BDCajaPos.Remove(1)

        Next


    End Sub


End Class
