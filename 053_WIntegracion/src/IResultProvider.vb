''' <summary>
''' Declares the kinds of database this integration code can target, a structure describing one
''' column or parameter definition, and the interface a result provider implements. A provider is
''' given either a stored command name or SQL text, collects column and parameter definitions in two
''' ArrayLists, and returns the query result as a DataSet through GetResult. Each ColParamDefStruct
''' carries a display setup (visibility, alignment, length), a source column, and flags saying which
''' comparison a parameter is used for.
''' </summary>
Public Enum nmTipoBD
    SqlServer
    Oracle
End Enum

Public Structure ColParamDefStruct
    Dim Name As String
    Dim pType As String
    Dim value As Object
    Dim valueSE_D As Object
    Dim valueSE_H As Object
    Dim sourceColumn As String
    Dim key As Boolean
    Dim length As Int16
    Dim size As Int16
    Dim Visible As Boolean
    Dim Alignment As String
    Dim WithParameter As Boolean
    Dim VisibleParam As Boolean
    Dim bLIKEPARAM As Boolean
    Dim bMAYORNUMBERPARAM As Boolean
    Dim bMENORNUMBERPARAM As Boolean
    Dim bIGUALNUMBERPARAM As Boolean

End Structure

Public Interface IResultProvider
    Property colParams() As ArrayList
    Property colColumns() As ArrayList
    Property Tipo() As String
    Function SetCommand(ByVal sCommandName As String) As Boolean
    Function SetSqlCommand(ByVal sSqlCommand As String) As Boolean
    Function AddParamDef(ByVal sName As String, Optional ByVal Value As Object = Nothing, Optional ByVal sSource As String = "", Optional ByVal sKey As Boolean = False, Optional ByVal Visible As Boolean = False, Optional ByVal Length As Integer = 0, Optional ByVal tType As String = "") As ColParamDefStruct
    ''' <summary>
    ''' Each optional argument matches one field of ColParamDefStruct, and the filled structure is
    ''' returned to the caller.
    ''' </summary>
    Function AddColumn(ByVal sName As String, Optional ByVal Length As Integer = 0, Optional ByVal sSource As String = "", Optional ByVal sKey As Boolean = False, Optional ByVal tType As String = "", Optional ByVal sAlignment As String = "", Optional ByVal VisibleCol As Boolean = True, Optional ByVal WithParameter As Boolean = False, Optional ByVal VisibleParam As Boolean = False, Optional ByVal bLIKEPARAM As Boolean = False, Optional ByVal Value As Object = Nothing, Optional ByVal ValueSE_D As Object = Nothing, Optional ByVal ValueSE_H As Object = Nothing, Optional ByVal bMAYORNUMBERPARAM As Boolean = False, Optional ByVal bMENORNUMBERPARAM As Boolean = False, Optional ByVal bIGUALNUMBERPARAM As Boolean = False) As ColParamDefStruct
    Function GetLstFieldNames() As String
    Function GetLstHeaders() As String
    ''' <summary>
    ''' claveAnterior is ByRef, so an implementation can hand a key back to the caller alongside the
    ''' paged DataSet.
    ''' </summary>
    Function GetResult(Optional ByVal sEmpresa As String = "", Optional ByVal paginar As Integer = 0 _
                       , Optional ByVal clavePagina As String = "", Optional ByRef claveAnterior As String = "") As DataSet
    Function Reset() As Boolean

End Interface
