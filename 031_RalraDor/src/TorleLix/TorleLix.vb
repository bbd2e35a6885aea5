Namespace TorleLix

    ''' <summary>
    ''' The ADO.NET providers that CalriZo's ProviderFactory builds connections, commands and
    ''' parameters for.
    ''' </summary>
    Public Enum EnumProviders
        ODBC
        SQLClient
        OLEDB
    End Enum

    ''' <summary>
    ''' One command parameter, as ProviderFactory.GetCommand turns it into a provider parameter.
    ''' </summary>
    Public Structure ParamStruct
        Public ParamName As String
        Public direction As ParameterDirection
        Public value As Object
        Public DataType As DbType
        Public sourceColumn As String
        Public size As Short
    End Structure

End Namespace
