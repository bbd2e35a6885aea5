Option Explicit On 

Imports System.Data.SqlClient
Imports System.Drawing

Namespace solreNex
    ''' <summary>
    ''' As a Structure it is copied on assignment, so editing a value returned by AddParamDef or
    ''' AddColumn changes only that copy.
    ''' </summary>
    Public Structure ColParamDefStruct
        'Elemento Standard que obtiene un ResultProvider de un grid de resultados para definir las columnas
        'Param para realizar la búsqueda de filas
        'Value: valor por defecto u opcional en el caso del WherePArameters
        'valueSE_D : Cuando IsDateDBType o IsNumberDBType, es el valor mayor o igual (de más que hay que filtrar)
        'ValueSE_H : Solo para IsNumberDBType o IsDateDBType es el valor Menor o Igual (de menos que hay que filtrar)
        Public Name As String
        Public pType As String
        Public value As Object
        ''' <summary>
        ''' valueSE_D and valueSE_H bound a range inclusively; 10 and 20 select values from 10 to
        ''' 20.
        ''' </summary>
        Public valueSE_D As Object
        Public valueSE_H As Object
        Public sourceColumn As String
        Public key As Boolean
        Public length As Short
        Public size As Int16
        Public Visible As Boolean
        Public Alignment As String

        ''' <summary>
        ''' These flags choose how a column takes part in the filter: as a parameter, shown as a
        ''' parameter, compared with LIKE, or compared numerically.
        ''' </summary>
        Public WithParameter As Boolean, VisibleParam As Boolean, bLIKEPARAM As Boolean,
            bMAYORNUMBERPARAM As Boolean, bMENORNUMBERPARAM As Boolean, bIGUALNUMBERPARAM As Boolean
    End Structure

    Public Interface IResultProvider
        'Define un ResultProvider de un grid de resultados
        'Params=  setor of "ColParamDef" defines all the columns to be used as filter parameter for the query
        'Columns= defines all the possible columns
        'Default early bound application Method
        Function GetResult(Optional ByVal sEmpresa As String = "", Optional ByVal paginar As Integer = 0,
                           Optional ByVal clavePagina As String = "", Optional ByRef claveAnterior As String = "") As DataSet

        Function SetCommand(ByVal sCommandName As String) As Boolean
        'Se uitiliza cuando se pregeneran y ejecutan Stored Proccedure para que Resultprovider los lea de sys.catalog
        '(se anula si se define Query)
        Function SetSqlCommand(ByVal sSqlCommand As String) As Boolean
        'Que permite asignar un query estático incluyendo los parámetros que hay que completar, enviando una coleccion colParams de las columnas
        'de PArams
        ' + colColumns (para definir estas columnas que normalmente son tablas sinc join o subqueries

        Function AddParamDef(ByVal sName As String, Optional ByVal Value As Object = Nothing, Optional ByVal sSource As String = "",
                             Optional ByVal sKey As Boolean = False, Optional ByVal Visible As Boolean = False,
                             Optional ByVal Length As Integer = 0, Optional tType As String = "") As ColParamDefStruct

        Function AddColumn(ByVal sName As String, Optional ByVal Length As Integer = 0, Optional ByVal sSource As String = "",
                           Optional ByVal sKey As Boolean = False, Optional tType As String = "",
                           Optional sAlignment As String = "", Optional VisibleCol As Boolean = True,
                           Optional WithParameter As Boolean = False, Optional VisibleParam As Boolean = False,
                           Optional bLIKEPARAM As Boolean = False, Optional Value As Object = Nothing,
                           Optional ValueSE_D As Object = Nothing, Optional ValueSE_H As Object = Nothing,
                           Optional bMAYORNUMBERPARAM As Boolean = False, Optional bMENORNUMBERPARAM As Boolean = False,
                           Optional bIGUALNUMBERPARAM As Boolean = False) As ColParamDefStruct

        Function GetLstFieldNames() As String
        Function GetLstHeaders() As String

        Function Reset() As Boolean
        ''' <summary>
        ''' ArrayList stores each ColParamDefStruct boxed, so an item must be cast back and
        ''' reassigned for a change to be kept.
        ''' </summary>
        Property colParams() As ArrayList
        Property colColumns() As ArrayList
        ''' <summary>
        ''' Tipo is a free string with no fixed set of values in this interface.
        ''' </summary>
        Property Tipo() As String

    End Interface
End Namespace
