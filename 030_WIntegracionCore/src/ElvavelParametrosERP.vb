''' <summary>
''' One company configuration entry, a gen_tabcod row as elvavelDA_ParamConfigEmpresaERP (012)
''' fills it.
''' </summary>
Public Class ElvavelParametrosERP
    Implements IParametrosERP

    Public Property Codigo As String Implements IParametrosERP.Codigo
    Public Property Descripcion As String Implements IParametrosERP.Descripcion
    Public Property Nemotecnico As String Implements IParametrosERP.Nemotecnico
    Public Property Texto As String Implements IParametrosERP.Texto
    Public Property Texto1 As String Implements IParametrosERP.Texto1
    Public Property Texto2 As String Implements IParametrosERP.Texto2
    Public Property Texto3 As String Implements IParametrosERP.Texto3
    Public Property Texto4 As String Implements IParametrosERP.Texto4
    Public Property Texto5 As String Implements IParametrosERP.Texto5
    Public Property Valor1 As Double Implements IParametrosERP.Valor1
    Public Property Valor2 As Double Implements IParametrosERP.Valor2
    Public Property Valor3 As Double Implements IParametrosERP.Valor3
    Public Property Valor4 As Double Implements IParametrosERP.Valor4
    Public Property Valor5 As Double Implements IParametrosERP.Valor5
End Class

''' <summary>
''' A company's configuration (tipo 'config.empresa'): ConfigEmpresa holds its ElvavelParametrosERP
''' entries, keyed by Codigo once elvavelDA_ParamConfigEmpresaERP has loaded them.
''' </summary>
Public Class elvavelParamConfigEmpresa
    Implements IParamConfigEmpresaERP

    Public Property Empresa As String Implements IParamConfigEmpresaERP.Empresa
    Public Property ConfigEmpresa As Collection = New Collection Implements IParamConfigEmpresaERP.ConfigEmpresa
    Public Property ConexionGL As System.Data.SqlClient.SqlConnection Implements IParamConfigEmpresaERP.ConexionGL
End Class
