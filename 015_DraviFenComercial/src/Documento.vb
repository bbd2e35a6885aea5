' Builds SQL text for document payment rows (GEN_DOCUMENTOP) and document value rows
' (GEN_DOCUMENTOV) from property values, and runs it through the DraviFen.AccesoDatos SQL helper.
' It also adds a detail read and save to TDocumentoDetalle. The payment and value classes are
' filled through their constructor and properties. Their Create then turns the fields into an
' INSERT by substituting $Name$ placeholders inside quoted literals, escaping text with EscapeSql,
' and hands it to the Write of a caller-owned SQL object. TDocumentoDetalle.Read opens its own
' connection from the stored connection string and time-out, while Save and both Create methods
' work on an SQL object the caller has already opened.
Imports System.Data.SqlClient
Imports DraviFen.AccesoDatos
''' <summary>
''' Contains the "Documento" entity definition
''' </summary>
''' <remarks></remarks>
''' <summary>
''' Contains the "DocumentoDetalle" entity definition
''' </summary>
''' <remarks></remarks>
Partial Public Class TDocumentoDetalle

    ''' <summary>
    ''' Read uses the connection string and time-out to build and open its own SQL helper; Save
    ''' ignores them and works on the helper the caller passes in.
    ''' </summary>
    Private gStrConexion As String
    ''' <summary>
    ''' Read sets this from the reader's HasRows, so a caller can learn whether the query matched
    ''' anything without advancing the returned reader.
    ''' </summary>
    Private gRecordFound As Boolean
    Private gTimeOut As Integer

    ''' <summary>
    ''' Returns a reader over the query from GetSqlSelectProductoSerie. The connection is opened
    ''' here and left open for that reader, so the caller must consume and close the reader. The
    ''' status returned by oSql.Read is assigned to Result and not examined.
    ''' </summary>
    Public Function Read() As System.Data.SqlClient.SqlDataReader

        Dim dr As SqlDataReader = Nothing
        Dim Result As SQL.Results
        Dim oSql As SQL = Nothing
        Dim SQLQuery As String

        oSql = New SQL(gTimeOut)
        oSql.ConnectionOpen(gStrConexion)

        SQLQuery = Me.GetSqlSelectProductoSerie

        Result = oSql.Read(SQLQuery, dr)

        ' Relies on oSql.Read having assigned dr through its ByRef argument; the flag reflects
        ' whether the reader's current result set has rows.
        gRecordFound = dr.HasRows
        Return dr


    End Function

    ''' <summary>
    ''' Runs the text from GetSqlUpdate on the caller's already opened SQL helper, so this write can
    ''' share that helper's connection with other writes. It returns the SQL.Results status
    ''' converted to Long, and discards the identity value Write fills in.
    ''' </summary>
    Public Function Save(ByVal oSql As SQL) As Long

        Dim Result As SQL.Results
        Dim QueryInsert As String
        Dim lIdentidad As Long
        Try

            QueryInsert = Me.GetSqlUpdate

            Result = oSql.Write(QueryInsert, lIdentidad)

            Return Result
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Analisis1 to Analisis30 take 1 to 30, then Linea is 31 and Secuencia is 32. Inserting a
    ''' member in the middle would shift every later value for any code that relies on the numbers.
    ''' </summary>
    Public Enum Cols
        Analisis1 = 1
        Analisis2 = 2
        Analisis3 = 3
        Analisis4 = 4
        Analisis5 = 5
        Analisis6 = 6
        Analisis7 = 7
        Analisis8 = 8
        Analisis9 = 9
        Analisis10 = 10
        Analisis11 = 11
        Analisis12 = 12
        Analisis13 = 13
        Analisis14 = 14
        Analisis15 = 15
        Analisis16 = 16
        Analisis17 = 17
        Analisis18 = 18
        Analisis19 = 19
        Analisis20 = 20
        Analisis21 = 21
        Analisis22 = 22
        Analisis23 = 23
        Analisis24 = 24
        Analisis25 = 25
        Analisis26 = 26
        Analisis27 = 27
        Analisis28 = 28
        Analisis29 = 29
        Analisis30 = 30
        Linea = 31
        Secuencia = 32
    End Enum

End Class

''' <summary>
''' Holds one payment line of a document and writes it as a GEN_DOCUMENTOP row. Most amounts, codes
''' and references are kept as text and copied into the INSERT as the caller gave them.
''' </summary>
Public Class TDocumentoPago
    Private gEmpresa As String
    Private gStrConexion As String
    Private gTimeOut As Integer
    Private gLinea As Long
    Private gSecuencia As Long
    Private gTipoDocto As String
    Private gCorrelativo As Long
    Private gProducto As String
    Private gCantidad As Double
    Private gCodigoPago As String
    Private gTipoPago As String
    Private gFechaVcto As Date
    ''' <summary>
    ''' Amount fields are strings and reach the INSERT unchanged apart from quote doubling, so their
    ''' number format is whatever the caller supplied.
    ''' </summary>
    Private gMonto As String
    Private gMontoIngreso As String
    Private gTipoDoctoPago As String
    Private gNroDoctoPago As String
    Private gCuenta As String
    Private gMontoBimoneda As String
    Private gAjusteBimoneda As String
    Private gEntidad As String
    Private gNumAutoriza As String
    Private gCuentaPago As String
    Private gFechaVctoTarjeta As String
    Private gPropietarioTarjeta As String
    Private gFechaVctoDocto As Date
    Private gRutComprador As String
    Private gRutGirador As String
    Private gMonedaPago As String
    Private gMontoPago As String
    Private gParidadPago As String
    Private gValorGenerico As String
    Private gLineaTipo As Double

    ''' <summary>
    ''' Obtiene el Id de la Empresa
    ''' 
    ''' </summary>
    ''' <value>Empresa</value>
    ''' <returns>Retorna el Nro de Empresa</returns>
    ''' <remarks></remarks>
    Public Property Empresa() As String
        Get
            Return gEmpresa
        End Get
        Set(ByVal Value As String)
            gEmpresa = Value
        End Set
    End Property
    ''' <summary>
    ''' Obtiene el Tipo de Documento
    ''' </summary>
    ''' <value>TipoDocto</value>
    ''' <returns>Tipo de Documento</returns>
    ''' <remarks></remarks>
    Public Property TipoDocto() As String
        Get
            Return gTipoDocto
        End Get
        Set(ByVal Value As String)
            gTipoDocto = Value
        End Set
    End Property

    ''' <summary>
    ''' Obtiene el Nro de Documento
    ''' </summary>
    ''' <value>Correlativo</value>
    ''' <returns>Numero de Documento</returns>
    ''' <remarks></remarks>
    Public Property Correlativo() As Long
        Get
            Return gCorrelativo
        End Get
        Set(ByVal Value As Long)
            gCorrelativo = Value
        End Set
    End Property

    ''' <summary>
    ''' Obtiene Nro de Linea
    ''' </summary>
    ''' <value>Numero de Linea</value>
    ''' <returns>Numero de la Linea</returns>
    ''' <remarks></remarks>
    Public Property Linea() As Double
        Get
            ' Linea is exposed as Double but stored as Long. CLng rounds half to even, so 2.5
            ' stores 2, 3.5 stores 4 and 2.6 stores 3; a value outside the Long range raises
            ' OverflowException.
            Return gLinea
        End Get
        Set(ByVal Value As Double)
            gLinea = CLng(Value)
        End Set
    End Property

    Public Property TipoPago() As String
        Get
            Return gTipoPago
        End Get
        Set(ByVal Value As String)
            gTipoPago = Value
        End Set
    End Property

    ''' <summary>
    ''' FechaVcto is a String property over a Date field. The getter formats the date with the
    ''' current culture, and the setter parses with CDate, which throws InvalidCastException on text
    ''' that is not a date.
    ''' </summary>
    Public Property FechaVcto() As String
        Get
            Return gFechaVcto
        End Get
        Set(ByVal Value As String)
            gFechaVcto = CDate(Value)
        End Set
    End Property

    Public Property Monto() As String
        Get
            Return gMonto
        End Get
        Set(ByVal Value As String)
            gMonto = Value
        End Set
    End Property

    Public Property MontoIngreso() As String
        Get
            Return gMontoIngreso
        End Get
        Set(ByVal Value As String)
            gMontoIngreso = Value
        End Set
    End Property

    Public Property CodigoPago() As String
        Get
            Return gCodigoPago
        End Get
        Set(ByVal Value As String)
            gCodigoPago = Value
        End Set
    End Property

    Public Property TipoDoctoPago() As String
        Get
            Return gTipoDoctoPago
        End Get
        Set(ByVal Value As String)
            gTipoDoctoPago = Value
        End Set
    End Property

    Public Property NroDoctoPago() As String
        Get
            Return gNroDoctoPago
        End Get
        Set(ByVal Value As String)
            gNroDoctoPago = Value
        End Set
    End Property

    Public Property Cuenta() As String
        Get
            Return gCuenta
        End Get
        Set(ByVal Value As String)
            gCuenta = Value
        End Set
    End Property

    Public Property MontoBimoneda() As String
        Get
            Return gMontoBimoneda
        End Get
        Set(ByVal Value As String)
            gMontoBimoneda = Value
        End Set
    End Property

    Public Property AjusteBimoneda() As String
        Get
            Return gAjusteBimoneda
        End Get
        Set(ByVal Value As String)
            gAjusteBimoneda = Value
        End Set
    End Property

    Public Property Entidad() As String
        Get
            Return gEntidad
        End Get
        Set(ByVal Value As String)
            gEntidad = Value
        End Set
    End Property

    Public Property NumAutoriza() As String
        Get
            Return gNumAutoriza
        End Get
        Set(ByVal Value As String)
            gNumAutoriza = Value
        End Set
    End Property

    Public Property CuentaPago() As String
        Get
            Return gCuentaPago
        End Get
        Set(ByVal Value As String)
            gCuentaPago = Value
        End Set
    End Property

    ''' <summary>
    ''' FechaVctoTarjeta is a Date property over a String field. Setting it stores the date as
    ''' culture-formatted text, and that text is what GetSqlInsert trims into the expiry value;
    ''' reading it converts the text back to a Date.
    ''' </summary>
    Public Property FechaVctoTarjeta() As Date
        Get
            Return gFechaVctoTarjeta
        End Get
        Set(ByVal Value As Date)
            gFechaVctoTarjeta = Value
        End Set
    End Property

    Public Property PropietarioTarjeta() As String
        Get
            Return gPropietarioTarjeta
        End Get
        Set(ByVal Value As String)
            gPropietarioTarjeta = Value
        End Set
    End Property

    Public Property FechaVctoDocto() As Date
        Get
            Return gFechaVctoDocto
        End Get
        Set(ByVal Value As Date)
            gFechaVctoDocto = Value
        End Set
    End Property

    Public Property RutComprador() As String
        Get
            Return gRutComprador
        End Get
        Set(ByVal Value As String)
            gRutComprador = Value
        End Set
    End Property

    Public Property RutGirador() As String
        Get
            Return gRutGirador
        End Get
        Set(ByVal Value As String)
            gRutGirador = Value
        End Set
    End Property

    Public Property MonedaPago() As String
        Get
            Return gMonedaPago
        End Get
        Set(ByVal Value As String)
            gMonedaPago = Value
        End Set
    End Property

    Public Property MontoPago() As String
        Get
            Return gMontoPago
        End Get
        Set(ByVal Value As String)
            gMontoPago = Value
        End Set
    End Property

    Public Property ParidadPago() As String
        Get
            Return gParidadPago
        End Get
        Set(ByVal Value As String)
            gParidadPago = Value
        End Set
    End Property

    ''' <summary>
    ''' ValorGenerico is a Double property over a String field. The number is kept as its
    ''' culture-formatted text and converted back when read.
    ''' </summary>
    Public Property ValorGenerico() As Double
        Get
            Return gValorGenerico
        End Get
        Set(ByVal Value As Double)
            gValorGenerico = Value
        End Set
    End Property

    Public Property LineaTipo() As Double
        Get
            Return gLineaTipo
        End Get
        Set(ByVal Value As Double)
            gLineaTipo = Value
        End Set
    End Property

    ''' <summary>
    ''' PK de DOCUMENTOP
    ''' </summary>
    Private gidDoctoPag As Long
    ''' <summary>
    ''' idDoctoPag is not part of GetSqlInsert, so Create neither writes this value nor fills it
    ''' from the identity Write reports.
    ''' </summary>
    Public Property idDoctoPag() As Long
        Get
            Return gidDoctoPag
        End Get
        Set(ByVal Value As Long)
            gidDoctoPag = Value
        End Set
    End Property


    ''' <summary>
    ''' Fk de la tabla DOCUMENTO
    ''' </summary>
    Private gidDocto As Long
    Public Property idDocto() As Long
        Get
            Return gidDocto
        End Get
        Set(ByVal Value As Long)
            gidDocto = Value
        End Set
    End Property

    ''' <summary>
    ''' Stores the company, document type and document number that every inserted row carries, plus
    ''' a connection string and time-out. Linea and the payment fields must be set through
    ''' properties before Create.
    ''' </summary>
    Public Sub New(ByVal Empresa As String, ByVal StrConexion As String, ByVal TipoDocto As String, _
                 ByVal Correlativo As Long, ByVal QueryTimeOut As Integer)
        gEmpresa = Empresa
        gStrConexion = StrConexion
        gTipoDocto = TipoDocto
        gCorrelativo = Correlativo
        gTimeOut = QueryTimeOut
    End Sub
    ''' <summary>
    ''' Executes the INSERT on the caller's SQL helper, which must already hold an open connection;
    ''' nothing is opened or closed here. Returns the SQL.Results status as Long and discards the
    ''' identity value.
    ''' </summary>
    Public Function Create(ByVal oSql As SQL) As Long

        Dim Result As SQL.Results
        Dim SQLInsert As String
        Dim lIdentidad As Long

        Try
            SQLInsert = Me.GetSqlInsert

            Result = oSql.Write(SQLInsert, lIdentidad)

            Return Result
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Fills the template by plain string replacement. Every placeholder sits inside single quotes,
    ''' so numbers and dates are sent as quoted text for the database to convert to the column
    ''' types. Each token ends with $, so $Monto$ does not match inside $MontoIngreso$, nor $Cuenta$
    ''' inside $CuentaPago$.
    ''' </summary>
    Public Function GetSqlInsert() As String

        Dim Query As String

        Query = "Insert Into GEN_DOCUMENTOP " & _
                                          "(Empresa,TipoDocto,Correlativo,Linea,CodigoPago,TipoPago,FechaVcto," & _
                                          "Monto,MontoIngreso,TipoDoctoPago,NroDoctoPago ,Cuenta,MontoBimoneda,AjusteBimoneda,Entidad,NumAutoriza," & _
                                          "CuentaPago,FechaVctoTarjeta,PropietarioTarjeta,FechaVctoDocto,RutComprador,RutGirador, MonedaPago," & _
                                          "MontoPago,ParidadPago,ValorGenerico,LineaTipo)" & _
                                          "values ( '$Empresa$','$TipoDocto$','$Correlativo$','$Linea$','$CodigoPago$','$TipoPago$','$FechaVcto$'," & _
                                          "'$Monto$','$MontoIngreso$','$TipoDoctoPago$','$NroDoctoPago$', '$Cuenta$','$MontoBimoneda$','$AjusteBimoneda$','$Entidad$','$NumAutoriza$'," & _
                                          "'$CuentaPago$','$FechaVctoTarjeta$','$PropietarioTarjeta$','$FechaVctoDocto$', '$RutComprador$','$RutGirador$','$MonedaPago$'," & _
                                          "'$MontoPago$','$ParidadPago$','$ValorGenerico$','$LineaTipo$')"

        ' Text fields go through EscapeSql so an embedded quote cannot end the literal: it's
        ' becomes it''s. For a Nothing field, EscapeSql returns Nothing, and String.Replace with a
        ' null new value removes the token, leaving ''.
        Query = Query.Replace("$Empresa$", EscapeSql(gEmpresa))
        Query = Query.Replace("$TipoDocto$", EscapeSql(gTipoDocto))
        ' Long, Double and Date values are converted to text implicitly and are not escaped. That
        ' text follows the current culture, so a Double such as 1.5 may appear as 1,5.
        Query = Query.Replace("$Correlativo$", gCorrelativo)
        Query = Query.Replace("$Linea$", gLinea)
        Query = Query.Replace("$CodigoPago$", EscapeSql(gCodigoPago))
        Query = Query.Replace("$Entidad$", EscapeSql(gEntidad))
        Query = Query.Replace("$TipoPago$", EscapeSql(gTipoPago))
        ' The date becomes its culture-formatted text. A date with no time part is written as the
        ' date alone.
        Query = Query.Replace("$FechaVcto$", gFechaVcto)
        Query = Query.Replace("$Monto$", EscapeSql(gMonto))
        Query = Query.Replace("$MontoIngreso$", EscapeSql(gMontoIngreso))
        Query = Query.Replace("$TipoDoctoPago$", EscapeSql(gTipoDoctoPago))
        Query = Query.Replace("$NroDoctoPago$", EscapeSql(gNroDoctoPago))
        Query = Query.Replace("$Cuenta$", EscapeSql(gCuenta))
        Query = Query.Replace("$MontoBimoneda$", EscapeSql(gMontoBimoneda))
        Query = Query.Replace("$AjusteBimoneda$", EscapeSql(gAjusteBimoneda))
        Query = Query.Replace("$NumAutoriza$", EscapeSql(gNumAutoriza))
        Query = Query.Replace("$CuentaPago$", EscapeSql(gCuentaPago))
        ' Strips slashes and hyphens, then keeps the last six characters: a stored 01-03-2027
        ' becomes 01032027 and then 032027. If the stored text carries a time part, the six
        ' characters come from the end of that time instead.
        Query = Query.Replace("$FechaVctoTarjeta$", EscapeSql(Right(Replace(Replace(gFechaVctoTarjeta, "/", ""), "-", ""), 6)))
        Query = Query.Replace("$PropietarioTarjeta$", EscapeSql(gPropietarioTarjeta))
        Query = Query.Replace("$FechaVctoDocto$", gFechaVctoDocto)
        Query = Query.Replace("$RutComprador$", EscapeSql(gRutComprador))
        Query = Query.Replace("$RutGirador$", EscapeSql(gRutGirador))
        Query = Query.Replace("$MonedaPago$", EscapeSql(gMonedaPago))
        Query = Query.Replace("$MontoPago$", EscapeSql(gMontoPago))
        Query = Query.Replace("$ParidadPago$", EscapeSql(gParidadPago))
        Query = Query.Replace("$ValorGenerico$", EscapeSql(gValorGenerico))
        ' LineaTipo is a Double and goes in through the same culture-dependent implicit conversion
        ' as Linea and Correlativo.
        Query = Query.Replace("$LineaTipo$", gLineaTipo)


        Return Query


    End Function

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal. Nothing passes
    ''' through as Nothing, which the caller's Replace then turns into an empty literal.
    ''' </summary>
    Private Shared Function EscapeSql(ByVal Value As String) As String
        If Value Is Nothing Then Return Nothing
        Return Value.Replace("'", "''")
    End Function

End Class

''' <summary>
''' Holds one named value line of a document (amount, adjustment, text, percentage) and writes it as
''' a GEN_DOCUMENTOV row, using the same placeholder scheme as TDocumentoPago.
''' </summary>
Public Class TDocumentoValores
    Private gStrConexion As String
    Private gEmpresa As String
    Private gTipoDocto As String
    Private gCorrelativo As Long
    Private gTimeOut As Integer
    Private gNombre As String
    Private gOrden As Double
    Private gFactor As Long
    Private gMonto As String
    Private gMontoIngreso As String
    Private gAjuste As String
    Private gAjusteIngreso As String
    Private gTexto As String
    Private gPorcentaje As Double
    Private gMontoBimoneda As String
    Private gAjusteBimoneda As String

    ''' <summary>
    ''' PK de DOCUMENTOV
    ''' </summary>
    Private gidDoctoVal As Long
    Public Property idDoctoVal() As Long
        Get
            Return gidDoctoVal
        End Get
        Set(ByVal Value As Long)
            gidDoctoVal = Value
        End Set
    End Property

    ''' <summary>
    ''' Fk de la tabla DOCUMENTO
    ''' </summary>
    Private gidDocto As Long
    Public Property idDocto() As Long
        Get
            Return gidDocto
        End Get
        Set(ByVal Value As Long)
            gidDocto = Value
        End Set
    End Property
    ''' <summary>
    ''' Stores the company, document type and document number written into the inserted row, plus a
    ''' connection string and time-out. The value fields are set afterwards through properties.
    ''' </summary>
    Public Sub New(ByVal Empresa As String, ByVal StrConexion As String, ByVal TipoDocto As String, _
                 ByVal Correlativo As Long, ByVal QueryTimeOut As Integer)
        gEmpresa = Empresa
        gStrConexion = StrConexion
        gTipoDocto = TipoDocto
        gCorrelativo = Correlativo
        gTimeOut = QueryTimeOut
    End Sub

    Public Property Empresa() As String
        Get
            Return gEmpresa
        End Get
        Set(ByVal Value As String)
            gEmpresa = Value
        End Set
    End Property
    ''' <summary>
    ''' Obtiene el Tipo de Documento
    ''' </summary>
    ''' <value>TipoDocto</value>
    ''' <returns>Tipo de Documento</returns>
    ''' <remarks></remarks>
    Public Property TipoDocto() As String
        Get
            Return gTipoDocto
        End Get
        Set(ByVal Value As String)
            gTipoDocto = Value
        End Set
    End Property

    ''' <summary>
    ''' Obtiene el Nro de Documento
    ''' </summary>
    ''' <value>Correlativo</value>
    ''' <returns>Numero de Documento</returns>
    ''' <remarks></remarks>
    Public Property Correlativo() As Long
        Get
            Return gCorrelativo
        End Get
        Set(ByVal Value As Long)
            gCorrelativo = Value
        End Set
    End Property
    Public Property Orden() As Double
        Get
            Return gOrden
        End Get
        Set(ByVal Value As Double)
            gOrden = Value
        End Set
    End Property
    Public Property Nombre() As String
        Get
            Return gNombre
        End Get
        Set(ByVal Value As String)
            gNombre = Value
        End Set
    End Property
    ''' <summary>
    ''' Factor is a Double property over a Long field. CLng rounds half to even, so 1.5 stores 2 and
    ''' 2.5 also stores 2; the getter returns the whole number.
    ''' </summary>
    Public Property Factor() As Double
        Get
            Return gFactor
        End Get
        Set(ByVal Value As Double)
            gFactor = CLng(Value)
        End Set
    End Property
    Public Property Monto() As String
        Get
            Return gMonto
        End Get
        Set(ByVal Value As String)
            gMonto = Value
        End Set
    End Property
    Public Property MontoIngreso() As String
        Get
            Return gMontoIngreso
        End Get
        Set(ByVal Value As String)
            gMontoIngreso = Value
        End Set
    End Property
    Public Property Ajuste() As String
        Get
            Return gAjuste
        End Get
        Set(ByVal Value As String)
            gAjuste = Value
        End Set
    End Property
    Public Property AjusteIngreso() As String
        Get
            Return gAjusteIngreso
        End Get
        Set(ByVal Value As String)
            gAjusteIngreso = Value
        End Set
    End Property
    Public Property Texto() As String
        Get
            Return gTexto
        End Get
        Set(ByVal Value As String)
            gTexto = Value
        End Set
    End Property

    ''' <summary>
    ''' Porcentaje is a String property over a Double field. CDbl parses with the current culture
    ''' and throws InvalidCastException on non-numeric text. The getter returns the number's
    ''' culture-formatted text, so a value set as 12.50 reads back as 12.5 where the period is the
    ''' decimal separator.
    ''' </summary>
    Public Property Porcentaje() As String
        Get
            Return gPorcentaje
        End Get
        Set(ByVal Value As String)
            gPorcentaje = CDbl(Value)
        End Set
    End Property

    Public Property MontoBimoneda() As String
        Get
            Return gMontoBimoneda
        End Get
        Set(ByVal Value As String)
            gMontoBimoneda = Value
        End Set
    End Property

    Public Property AjusteBimoneda() As String
        Get
            Return gAjusteBimoneda
        End Get
        Set(ByVal Value As String)
            gAjusteBimoneda = Value
        End Set
    End Property

    ''' <summary>
    ''' Executes the INSERT on the caller's already open SQL helper and returns the SQL.Results
    ''' status as Long; the identity value Write reports is discarded.
    ''' </summary>
    Public Function Create(ByVal oSql As SQL) As Long

        Dim Result As SQL.Results
        Dim SQLInsert As String
        Dim lIdentidad As Long

        Try
            SQLInsert = Me.GetSqlInsert

            Result = oSql.Write(SQLInsert, lIdentidad)

            Return Result
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Orden, Factor and Porcentaje are numbers converted implicitly with the current culture and
    ''' are not escaped; every other field goes through EscapeSql. All values still land inside
    ''' single-quoted literals.
    ''' </summary>
    Public Function GetSqlInsert() As String

        Dim Query As String

        Query = "Insert Into GEN_DOCUMENTOV " & _
                                          "(Empresa,TipoDocto,Correlativo,Nombre,Orden,Factor,Monto,MontoIngreso,Ajuste,AjusteIngreso,Texto," & _
                                          " Porcentaje,MontoBimoneda,AjusteBimoneda)" & _
                                          "values ( '$Empresa$','$TipoDocto$','$Correlativo$','$Nombre$','$Orden$','$Factor$','$Monto$','$MontoIngreso$'," & _
                                          "'$Ajuste$','$AjusteIngreso$','$Texto$', '$Porcentaje$','$MontoBimoneda$','$AjusteBimoneda$')"
        Query = Query.Replace("$Empresa$", EscapeSql(gEmpresa))
        Query = Query.Replace("$TipoDocto$", EscapeSql(gTipoDocto))
        Query = Query.Replace("$Correlativo$", gCorrelativo)
        Query = Query.Replace("$Nombre$", EscapeSql(gNombre))
        Query = Query.Replace("$Orden$", gOrden)
        Query = Query.Replace("$Factor$", gFactor)
        Query = Query.Replace("$Monto$", EscapeSql(gMonto))
        Query = Query.Replace("$MontoIngreso$", EscapeSql(gMontoIngreso))
        Query = Query.Replace("$Ajuste$", EscapeSql(gAjuste))
        Query = Query.Replace("$AjusteIngreso$", EscapeSql(gAjusteIngreso))
        Query = Query.Replace("$Texto$", EscapeSql(gTexto))
        ' Porcentaje uses the stored Double, not the string getter, so the text here is CDbl's
        ' result re-formatted rather than what the caller passed in.
        Query = Query.Replace("$Porcentaje$", gPorcentaje)
        Query = Query.Replace("$MontoBimoneda$", EscapeSql(gMontoBimoneda))
        Query = Query.Replace("$AjusteBimoneda$", EscapeSql(gAjusteBimoneda))
        Return Query
    End Function

    ''' <summary>
    ''' Same logic as TDocumentoPago's helper. Each class has its own private copy, so a change to
    ''' quoting must be made in both.
    ''' </summary>
    Private Shared Function EscapeSql(ByVal Value As String) As String
        If Value Is Nothing Then Return Nothing
        Return Value.Replace("'", "''")
    End Function

End Class
