' Holds the shared state for working on a document: its header, type, detail lines, payment,
' formula and general parameters, plus a result DataSet and a product table. Conversions and
' rounding are passed on to one FuncGeneral instance, and a single SqlTransaction is kept in
' Trans. BeginTransaccion must run before CommitTransaccion or RollbackTransaccion.
Option Compare Text

Imports System.Data
Imports System.Data.SqlClient

Partial Public Class elvavelPOSDA_Documentos

    Public Documento As brimeMex.brimeMex.Idocumento
    Public Curtipodocto As brimeMex.brimeMex.ITipoDocumento
    Public Producto As brimeMex.brimeMex.IDocumentoD
    Public ProductoK As brimeMex.brimeMex.IDocumentoD
    Public Pago As brimeMex.brimeMex.IDocumentoP
    Public Formula As brimeMex.brimeMex.ITipoDocumentoFormula
    Public ParamGeneral As brimeMex.brimeMex.IParamGenerales

    Public ReturnDS As DataSet
    Public oDtProd As DataTable
    Public Trans As SqlTransaction
    ''' <summary>
    ''' Fixed one-character codes "0", "1" and "2"; being Private, they are reachable only from this
    ''' class's partial files.
    ''' </summary>
    Private ReturnVac As Char = "0"
    Private ReturnOk As Char = "1"
    Private ReturnErr As Char = "2"
    Public FuncGeneral As New welreLix.BeldaRio
    ' The conversions that the partial files call without FuncGeneral.
    Private Function Sql2Vb(ByVal SqlValue As Object, ByVal VbType As Integer) As Object
        Return FuncGeneral.Sql2Vb(SqlValue, VbType)
    End Function
    Private Function Vb2Sql(ByVal VbValue As Object, Optional ByVal VbType As Integer = 0) As String
        Return FuncGeneral.Vb2Sql(VbValue, VbType)
    End Function
    Private Function RoundB(ByVal pValue As Double, Optional ByVal Dec As Integer = 2) As Double
        Return FuncGeneral.RoundB(pValue, Dec)
    End Function
    ''' <summary>
    ''' SqlConnection.BeginTransaction needs an already open connection.
    ''' </summary>
    Public Sub BeginTransaccion(ByVal conexion As SqlConnection)
        Trans = conexion.BeginTransaction
    End Sub
    ''' <summary>
    ''' Commit and rollback both reset Trans to Nothing, so each needs a new BeginTransaccion; a
    ''' second call without one throws NullReferenceException.
    ''' </summary>
    Public Sub CommitTransaccion()
        Trans.Commit()
        Trans = Nothing
    End Sub
    Public Sub RollbackTransaccion()
        Trans.Rollback()
        Trans = Nothing
    End Sub

End Class
