' Declares shared enumerations and the property contracts for documents, document types and
' security users, databases and companies. It holds no logic: implementing classes supply all
' behaviour.
Imports System.Data.SqlClient
Imports System.Data

Namespace Enumeraciones

  Public Enum eEstadoCivil
    Soltero = 0
    Casado = 1
    Separado = 2
  End Enum

  Public Enum eSexo
    Masculino = 0
    Femenino = 1
    ''' <summary>
    ''' NoDef is -1, outside the 0 and 1 codes, so code reading this as a 0/1 flag must handle it
    ''' separately.
    ''' </summary>
    NoDef = -1
  End Enum

  Public Enum enVigencia
    vAnulado = 0
    vVigente = 1
  End Enum

  ''' <summary>
  ''' Vigente is 0 here but vVigente is 1 in enVigencia, so a stored 1 means current for IDocumento
  ''' and not current for ITipoDocumento; casting between them by number inverts the meaning.
  ''' </summary>
  Public Enum enEstadoVigencia
    Vigente = 0
    NoVigente = 1
  End Enum

End Namespace


Namespace InterfacesComunes

  Public Interface IDocumento
    Property Empresa() As String
    Property CodTipoDocto() As String
    Property CodCliente() As String
    Property CodProveedor() As String
    Property Correlativo() As Long
    Property Numero() As String
    Property Fecha() As Date
    Property CodBodega() As String
    Property CodMoneda() As String
    Property Paridad() As Double
    Property Aprobacion() As String
    Property TipoCta() As String
    Property Periodo() As String
    Property Vigencia() As Enumeraciones.enVigencia
    Property CondPago() As Boolean
    Property Usuario() As String
    ''' <summary>
    ''' Every parameter is optional, so an omitted string arrives empty and an omitted number as 0.
    ''' </summary>
    Function GetDCLineasProducto(Optional ByVal sTipoDocto As String = "", _
                     Optional ByVal lCorrelativo As Long = 0, _
                     Optional ByVal sProducto As String = "", _
                     Optional ByVal SaldoMinimo As Long = 0, _
                     Optional ByVal sEmpresa As String = "") As DataSet
  End Interface

  Public Interface ITipoDocumento

    Property Empresa() As String
    Property TipoDocto() As String
    Property TipoCtaCte() As String
    Property Clase() As String
    Property Vigencia() As Enumeraciones.enEstadoVigencia

  End Interface

End Namespace

Namespace InterfacesSeguridad
  Public Interface IUsuarioSecurity
    Property Codigo() As String
    Property Nombre() As String
    Property Password() As String
    Property Descripcion() As String
    Property CodEmpresaSecurity() As String

  End Interface

  Public Interface IDBUsrSecurity
    Property Codigo() As String
    Property Password() As String
    Property Esquema() As String

  End Interface

  Public Interface IEmpresaSecurity
    Property Codigo() As String
    Property RazonSocial() As String
    Property Descripcion() As String

  End Interface
End Namespace
