' Describes a provider of DataSet results that is built around a named command. SetCommand selects
' the command, and AddParamDef and AddColumn build the definitions that are exposed through
' colParams and colColumns. GetResult returns a DataSet and can take an optional sEmpresa value.
' Reset clears the setup, and the field names and headers come back as single strings.
Imports welreLix.dravoLor.Comunes
Namespace Interfaces
    Public Interface IResultProvider
        Property colParams() As ArrayList
        Property colColumns() As ArrayList
        Function SetCommand(ByVal sCommandName As String) As Boolean
        ''' <summary>
        ''' Because the return type is a structure, the caller gets a copy, so changing its fields
        ''' does not change any definition that is already stored.
        ''' </summary>
        Function AddParamDef(ByVal sName As String, Optional ByVal Value As Object = Nothing, Optional ByVal sSource As String = "", Optional ByVal Visible As Boolean = False, Optional ByVal Length As Integer = 0, Optional ByVal tType As Type = Nothing) As ColParamDefStruct
        Function AddColumn(ByVal sName As String, Optional ByVal Length As Integer = 0, Optional ByVal sSource As String = "", Optional ByVal WithParameter As Boolean = False, Optional ByVal VisibleParam As Boolean = False, Optional ByVal VisibleCol As Boolean = True, Optional ByVal Value As Object = Nothing, Optional ByVal tType As Type = Nothing) As ColParamDefStruct
        Function GetLstFieldNames() As String
        Function GetLstHeaders() As String
        Function GetResult(Optional ByVal sEmpresa As String = "") As DataSet
        Function Reset() As Boolean
    End Interface
End Namespace
