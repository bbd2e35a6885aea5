' Holds the parameter interfaces, document type, a result DataSet, a private transaction and
' helper, and three character codes '0', '1' and '2'; no methods are present.
Imports brimeMex.brimeMex
Imports System.data
Imports System.data.SqlClient
Imports welreLix
Imports elvavelCommonDataAccess.CommonDataAccess
Imports elvavelBaseDatos
Imports System.Data.SqlDbType

Public Class elvavelPOSDA_ParamGenerales

    Public ParamGenerales As IParamGenerales
    Public Parametro As IParametros
    Public TipoDocto As ITipoDocumento
    Public ReturnDS As DataSet
    Private Trans As SqlTransaction
    Private FuncDA As New ElvavelGeneral
    Private ReturnVac As Char = "0"c
    Private ReturnOk As Char = "1"c
    Private ReturnErr As Char = "2"c


End Class
