Imports System.Data.SqlClient

''' <summary>
''' The parameters of one command, each with its name, value, source column, direction and type.
''' </summary>
Public Class ParameterCollection
    Inherits List(Of SqlParameter)

    ''' <summary>
    ''' The name is given with or without its "@"; Nothing is sent as NULL.
    ''' </summary>
    Public Overloads Sub Add(ByVal sName As String, ByVal oValue As Object, ByVal sSourceColumn As String, ByVal eDirection As ParameterDirection, ByVal eType As DbType)
        Dim oParam As New SqlParameter(If(sName.StartsWith("@"), sName, "@" & sName), If(oValue, DBNull.Value))
        oParam.SourceColumn = sSourceColumn
        oParam.Direction = eDirection
        oParam.DbType = eType
        MyBase.Add(oParam)
    End Sub

End Class
