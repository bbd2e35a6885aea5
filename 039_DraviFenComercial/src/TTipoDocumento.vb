' Reads the settings of one document type for one company from the TipoDocumento table and hands
' out new document numbers for that type. A caller builds an instance with company code,
' connection string, type code and query timeout, then calls Load to fill the private fields that
' the properties expose. NewNumero first runs FindCorrelativo, which raises the type's counter in
' the database until it reaches a value not yet used in the documento table. It then runs
' FindNumero, which turns that counter into gNumero using the series and number lengths that Load
' read. LoadTipos and TiposList list every type code of the company, and the two indexed
' properties map slot numbers onto the per-slot string fields.
Imports DraviFen.AccesoDatos.SQL
Imports DraviFen.AccesoDatos.FuncionesSQL
Imports DraviFen.AccesoDatos
Public Class TTipoDocumento

    ''' <summary>
    ''' Sixty members whose values 1 to 60 match the numeric suffix of the gEAnalisisE fields and of
    ''' the AnalisisE columns read by Load. No member of this class takes this enum as a parameter.
    ''' AnalisisEenabled reaches slots 31 to 60 through integer cases instead.
    ''' </summary>
    Enum EnabledAnalisisE As Integer
        EAnalisisE1 = 1
        EAnalisisE2 = 2
        EAnalisisE3 = 3
        EAnalisisE4 = 4
        EAnalisisE5 = 5
        EAnalisisE6 = 6
        EAnalisisE7 = 7
        EAnalisisE8 = 8
        EAnalisisE9 = 9
        EAnalisisE10 = 10
        EAnalisisE11 = 11
        EAnalisisE12 = 12
        EAnalisisE13 = 13
        EAnalisisE14 = 14
        EAnalisisE15 = 15
        EAnalisisE16 = 16
        EAnalisisE17 = 17
        EAnalisisE18 = 18
        EAnalisisE19 = 19
        EAnalisisE20 = 20
        EAnalisisE21 = 21
        EAnalisisE22 = 22
        EAnalisisE23 = 23
        EAnalisisE24 = 24
        EAnalisisE25 = 25
        EAnalisisE26 = 26
        EAnalisisE27 = 27
        EAnalisisE28 = 28
        EAnalisisE29 = 29
        EAnalisisE30 = 30
        EAnalisisE31 = 31
        EAnalisisE32 = 32
        EAnalisisE33 = 33
        EAnalisisE34 = 34
        EAnalisisE35 = 35
        EAnalisisE36 = 36
        EAnalisisE37 = 37
        EAnalisisE38 = 38
        EAnalisisE39 = 39
        EAnalisisE40 = 40
        EAnalisisE41 = 41
        EAnalisisE42 = 42
        EAnalisisE43 = 43
        EAnalisisE44 = 44
        EAnalisisE45 = 45
        EAnalisisE46 = 46
        EAnalisisE47 = 47
        EAnalisisE48 = 48
        EAnalisisE49 = 49
        EAnalisisE50 = 50
        EAnalisisE51 = 51
        EAnalisisE52 = 52
        EAnalisisE53 = 53
        EAnalisisE54 = 54
        EAnalisisE55 = 55
        EAnalisisE56 = 56
        EAnalisisE57 = 57
        EAnalisisE58 = 58
        EAnalisisE59 = 59
        EAnalisisE60 = 60
    End Enum

    ''' <summary>
    ''' Slot numbers 1 to 30 used as the index type of the TextValue and AnalisisEenabled
    ''' properties. Each value picks the field with the same suffix, so AsigAnalisis7 (value 7)
    ''' returns gAsigAnalisis7 from TextValue and gEAnalisisE7 from AnalisisEenabled.
    ''' </summary>
    Enum eAnalisisEnlazados As Integer
        AsigAnalisis1 = 1
        AsigAnalisis2 = 2
        AsigAnalisis3 = 3
        AsigAnalisis4 = 4
        AsigAnalisis5 = 5
        AsigAnalisis6 = 6
        AsigAnalisis7 = 7
        AsigAnalisis8 = 8
        AsigAnalisis9 = 9
        AsigAnalisis10 = 10
        AsigAnalisis11 = 11
        AsigAnalisis12 = 12
        AsigAnalisis13 = 13
        AsigAnalisis14 = 14
        AsigAnalisis15 = 15
        AsigAnalisis16 = 16
        AsigAnalisis17 = 17
        AsigAnalisis18 = 18
        AsigAnalisis19 = 19
        AsigAnalisis20 = 20
        AsigAnalisis21 = 21
        AsigAnalisis22 = 22
        AsigAnalisis23 = 23
        AsigAnalisis24 = 24
        AsigAnalisis25 = 25
        AsigAnalisis26 = 26
        AsigAnalisis27 = 27
        AsigAnalisis28 = 28
        AsigAnalisis29 = 29
        AsigAnalisis30 = 30
    End Enum


    ''' <summary>
    ''' Company code substituted into the WHERE clause of every statement this class builds.
    ''' Apostrophes are doubled before substitution, so a code such as A'B is written as A''B inside
    ''' the quoted literal.
    ''' </summary>
    Private gEmpresa               As String
    ''' <summary>
    ''' Counter value picked by FindCorrelativo. Zero doubles as the loop sentinel there, meaning
    ''' "no usable value yet", and FindNumero formats whatever value is here, including zero if
    ''' FindCorrelativo never ran.
    ''' </summary>
    Private gCorrelativo           As Long
    ''' <summary>
    ''' The four factors, the two lengths and the series are filled only by Load. Each is assigned
    ''' from a Sql2Vb call, so the result is converted to the field's declared type on assignment.
    ''' </summary>
    Private gFactorInventario      As Integer
    Private gFactorInvProyectado   As Integer
    Private gFactorMonto           As Integer
    Private gFactorMontoProyectado As Integer
    ''' <summary>
    ''' Width of the series prefix, made of that many X characters, that FindNumero and FormatNumero
    ''' put in front of the number. Zero means no prefix. Left caps the prefix at the 20 characters
    ''' of its source string.
    ''' </summary>
    Private gLargoSerie            As Integer
    ''' <summary>
    ''' Width to which the numeric part is zero-padded or cut from the left. Zero turns padding off,
    ''' so the counter is appended at its natural width.
    ''' </summary>
    Private gLargoNumero           As Integer
    ''' <summary>
    ''' Formatted document number, written by both FindNumero and FormatNumero, so Numero reflects
    ''' whichever of them ran last.
    ''' </summary>
    Private gNumero                As String
    Private gSerieDocto            As String
    Private gTipoDocto             As String
    Private gTipoDoctoAsociado     As String
    ''' <summary>
    ''' Read from the AsignaNumero column by Load and returned unchanged by the read-only
    ''' AsignaNumero property.
    ''' </summary>
    Private gAsignaNumero          As String
    ''' <summary>
    ''' Thirty slot values loaded from the Asiganalisis1 to Asiganalisis30 columns. They can be read
    ''' through their own properties or through the default TextValue indexer, and their setters
    ''' change only the in-memory copy.
    ''' </summary>
    Private gAsigAnalisis1         As String
    Private gAsigAnalisis2         As String
    Private gAsigAnalisis3         As String
    Private gAsigAnalisis4         As String
    Private gAsigAnalisis5         As String
    Private gAsigAnalisis6         As String
    Private gAsigAnalisis7         As String
    Private gAsigAnalisis8         As String
    Private gAsigAnalisis9         As String
    Private gAsigAnalisis10        As String
    Private gAsigAnalisis11        As String
    Private gAsigAnalisis12        As String
    Private gAsigAnalisis13        As String
    Private gAsigAnalisis14        As String
    Private gAsigAnalisis15        As String
    Private gAsigAnalisis16        As String
    Private gAsigAnalisis17        As String
    Private gAsigAnalisis18        As String
    Private gAsigAnalisis19        As String
    Private gAsigAnalisis20        As String
    Private gAsigAnalisis21        As String
    Private gAsigAnalisis22        As String
    Private gAsigAnalisis23        As String
    Private gAsigAnalisis24        As String
    Private gAsigAnalisis25        As String
    Private gAsigAnalisis26        As String
    Private gAsigAnalisis27        As String
    Private gAsigAnalisis28        As String
    Private gAsigAnalisis29        As String
    Private gAsigAnalisis30        As String
    ''' <summary>
    ''' Sixty slot values loaded from the AnalisisE1 to AnalisisE60 columns. The field and property
    ''' names carry an extra E before the column name. They are reachable by their own properties or
    ''' by the AnalisisEenabled indexer.
    ''' </summary>
    Private gEAnalisisE1 As String
    Private gEAnalisisE2 As String
    Private gEAnalisisE3 As String
    Private gEAnalisisE4 As String
    Private gEAnalisisE5 As String
    Private gEAnalisisE6 As String
    Private gEAnalisisE7 As String
    Private gEAnalisisE8 As String
    Private gEAnalisisE9 As String
    Private gEAnalisisE10 As String
    Private gEAnalisisE11 As String
    Private gEAnalisisE12 As String
    Private gEAnalisisE13 As String
    Private gEAnalisisE14 As String
    Private gEAnalisisE15 As String
    Private gEAnalisisE16 As String
    Private gEAnalisisE17 As String
    Private gEAnalisisE18 As String
    Private gEAnalisisE19 As String
    Private gEAnalisisE20 As String
    Private gEAnalisisE21 As String
    Private gEAnalisisE22 As String
    Private gEAnalisisE23 As String
    Private gEAnalisisE24 As String
    Private gEAnalisisE25 As String
    Private gEAnalisisE26 As String
    Private gEAnalisisE27 As String
    Private gEAnalisisE28 As String
    Private gEAnalisisE29 As String
    Private gEAnalisisE30 As String
    Private gEAnalisisE31 As String
    Private gEAnalisisE32 As String
    Private gEAnalisisE33 As String
    Private gEAnalisisE34 As String
    Private gEAnalisisE35 As String
    Private gEAnalisisE36 As String
    Private gEAnalisisE37 As String
    Private gEAnalisisE38 As String
    Private gEAnalisisE39 As String
    Private gEAnalisisE40 As String
    Private gEAnalisisE41 As String
    Private gEAnalisisE42 As String
    Private gEAnalisisE43 As String
    Private gEAnalisisE44 As String
    Private gEAnalisisE45 As String
    Private gEAnalisisE46 As String
    Private gEAnalisisE47 As String
    Private gEAnalisisE48 As String
    Private gEAnalisisE49 As String
    Private gEAnalisisE50 As String
    Private gEAnalisisE51 As String
    Private gEAnalisisE52 As String
    Private gEAnalisisE53 As String
    Private gEAnalisisE54 As String
    Private gEAnalisisE55 As String
    Private gEAnalisisE56 As String
    Private gEAnalisisE57 As String
    Private gEAnalisisE58 As String
    Private gEAnalisisE59 As String
    Private gEAnalisisE60 As String
    ''' <summary>
    ''' Connection string opened and closed inside each database method, so no connection outlives a
    ''' single call. The timeout-only constructor leaves this field, the company and the type code
    ''' unset.
    ''' </summary>
    Private gStrConexion           As String
    ''' <summary>
    ''' Collection filled by LoadTipos, keyed by type code and read by TiposList. It stays Nothing
    ''' until LoadTipos has run on this instance.
    ''' </summary>
    Private oTipos                 As Collection
    ''' <summary>
    ''' Query timeout given to every SQL object this class creates and passed on to each child
    ''' instance built by LoadTipos.
    ''' </summary>
    Private gTimeOut               As Integer

    ''' <summary>
    ''' These read-only properties have no As clause, so they return Object. They hold the values
    ''' Load copied from the table, and before Load they return the field defaults: zero for numbers
    ''' and Nothing for strings.
    ''' </summary>
    ReadOnly Property LargoSerie()
        Get
            LargoSerie = gLargoSerie
        End Get
    End Property

    ReadOnly Property LargoNumero()
        Get
            LargoNumero = gLargoNumero
        End Get
    End Property

    ReadOnly Property SerieDocto()
        Get
            SerieDocto = gSerieDocto
        End Get
    End Property

    ''' <summary>
    ''' Zero until FindCorrelativo (directly or through NewNumero) has found a counter value absent
    ''' from the documento table.
    ''' </summary>
    ReadOnly Property Correlativo()
        Get
            Correlativo = gCorrelativo
        End Get
    End Property

    ReadOnly Property FactorInventario()
        Get
            FactorInventario = gFactorInventario
        End Get
    End Property

    ReadOnly Property FactorInvProyectado()
        Get
            FactorInvProyectado = gFactorInvProyectado
        End Get
    End Property

    ReadOnly Property FactorMonto()
        Get
            FactorMonto = gFactorMonto
        End Get
    End Property

    ReadOnly Property FactorMontoProyectado()
        Get
            FactorMontoProyectado = gFactorMontoProyectado
        End Get
    End Property

    ''' <summary>
    ''' Nothing until FindNumero or FormatNumero assigns it. After NewNumero it holds the formatted
    ''' form of Correlativo.
    ''' </summary>
    ReadOnly Property Numero()
        Get
            Numero = gNumero
        End Get
    End Property

    ''' <summary>
    ''' Type code given to the four-argument constructor. It also serves as the key of the child's
    ''' entry in oTipos.
    ''' </summary>
    ReadOnly Property TipoDocto()
        Get
            TipoDocto = gTipoDocto
        End Get
    End Property

    ReadOnly Property TipoDoctoAsociado()
        Get
            TipoDoctoAsociado = gTipoDoctoAsociado
        End Get
    End Property

    ReadOnly Property AsignaNumero()
        Get
            AsignaNumero = gAsignaNumero
        End Get
    End Property

    ''' <summary>
    ''' Declared without an access modifier, which in a class makes the property Public like its
    ''' siblings. Like every slot setter here, it changes only the field and writes nothing back to
    ''' the database.
    ''' </summary>
    Property Asiganalisis1() As String
        Get
            Asiganalisis1 = gAsigAnalisis1
        End Get
        Set(ByVal valor As String)
            gAsigAnalisis1 = valor
        End Set
    End Property

    Public Property Asiganalisis2() As String
        Get
            Asiganalisis2 = gAsigAnalisis2
        End Get
        Set(ByVal valor As String)
            gAsigAnalisis2 = valor
        End Set
    End Property

    Public Property Asiganalisis3() As String
        Get
            Asiganalisis3 = gAsigAnalisis3
        End Get
        Set(ByVal valor As String)
            gAsigAnalisis3 = valor
        End Set
    End Property

    Public Property Asiganalisis4() As String
        Get
            Asiganalisis4 = gAsigAnalisis4
        End Get
        Set(ByVal valor As String)
            gAsigAnalisis4 = valor
        End Set
    End Property

    Public Property Asiganalisis5() As String
        Get
            Asiganalisis5 = gAsigAnalisis5
        End Get
        Set(ByVal valor As String)
            gAsigAnalisis5 = valor
        End Set
    End Property

    Public Property Asiganalisis6() As String
        Get
            Asiganalisis6 = gAsigAnalisis6
        End Get
        Set(ByVal valor As String)
            gAsigAnalisis6 = valor
        End Set
    End Property

    Public Property Asiganalisis7() As String
        Get
            Asiganalisis7 = gAsigAnalisis7
        End Get
        Set(ByVal valor As String)
            gAsigAnalisis7 = valor
        End Set
    End Property

    Public Property Asiganalisis8() As String
        Get
            Asiganalisis8 = gAsigAnalisis8
        End Get
        Set(ByVal valor As String)
            gAsigAnalisis8 = valor
        End Set
    End Property

    Public Property Asiganalisis9() As String
        Get
            Asiganalisis9 = gAsigAnalisis9
        End Get
        Set(ByVal valor As String)
            gAsigAnalisis9 = valor
        End Set
    End Property

    Public Property Asiganalisis10() As String
        Get
            Asiganalisis10 = gAsigAnalisis10
        End Get
        Set(ByVal valor As String)
            gAsigAnalisis10 = valor
        End Set
    End Property

    Public Property Asiganalisis11() As String
        Get
            Asiganalisis11 = gAsigAnalisis11
        End Get
        Set(ByVal valor As String)
            gAsigAnalisis11 = valor
        End Set
    End Property

    Public Property Asiganalisis12() As String
        Get
            Asiganalisis12 = gAsigAnalisis12
        End Get
        Set(ByVal valor As String)
            gAsigAnalisis12 = valor
        End Set
    End Property

    Public Property Asiganalisis13() As String
        Get
            Asiganalisis13 = gAsigAnalisis13
        End Get
        Set(ByVal valor As String)
            gAsigAnalisis13 = valor
        End Set
    End Property

    Public Property Asiganalisis14() As String
        Get
            Asiganalisis14 = gAsigAnalisis14
        End Get
        Set(ByVal valor As String)
            gAsigAnalisis14 = valor
        End Set
    End Property

    Public Property Asiganalisis15() As String
        Get
            Asiganalisis15 = gAsigAnalisis15
        End Get
        Set(ByVal valor As String)
            gAsigAnalisis15 = valor
        End Set
    End Property

    Public Property Asiganalisis16() As String
        Get
            Asiganalisis16 = gAsigAnalisis16
        End Get
        Set(ByVal valor As String)
            gAsigAnalisis16 = valor
        End Set
    End Property

    Public Property Asiganalisis17() As String
        Get
            Asiganalisis17 = gAsigAnalisis17
        End Get
        Set(ByVal valor As String)
            gAsigAnalisis17 = valor
        End Set
    End Property

    Public Property Asiganalisis18() As String
        Get
            Asiganalisis18 = gAsigAnalisis18
        End Get
        Set(ByVal valor As String)
            gAsigAnalisis18 = valor
        End Set
    End Property

    Public Property Asiganalisis19() As String
        Get
            Asiganalisis19 = gAsigAnalisis19
        End Get
        Set(ByVal valor As String)
            gAsigAnalisis19 = valor
        End Set
    End Property

    Public Property Asiganalisis20() As String
        Get
            Asiganalisis20 = gAsigAnalisis20
        End Get
        Set(ByVal valor As String)
            gAsigAnalisis20 = valor
        End Set
    End Property

    Public Property Asiganalisis21() As String
        Get
            Asiganalisis21 = gAsigAnalisis21
        End Get
        Set(ByVal valor As String)
            gAsigAnalisis21 = valor
        End Set
    End Property

    Public Property Asiganalisis22() As String
        Get
            Asiganalisis22 = gAsigAnalisis22
        End Get
        Set(ByVal valor As String)
            gAsigAnalisis22 = valor
        End Set
    End Property

    Public Property Asiganalisis23() As String
        Get
            Asiganalisis23 = gAsigAnalisis23
        End Get
        Set(ByVal valor As String)
            gAsigAnalisis23 = valor
        End Set
    End Property

    Public Property Asiganalisis24() As String
        Get
            Asiganalisis24 = gAsigAnalisis24
        End Get
        Set(ByVal valor As String)
            gAsigAnalisis24 = valor
        End Set
    End Property

    Public Property Asiganalisis25() As String
        Get
            Asiganalisis25 = gAsigAnalisis25
        End Get
        Set(ByVal valor As String)
            gAsigAnalisis25 = valor
        End Set
    End Property

    Public Property Asiganalisis26() As String
        Get
            Asiganalisis26 = gAsigAnalisis26
        End Get
        Set(ByVal valor As String)
            gAsigAnalisis26 = valor
        End Set
    End Property

    Public Property Asiganalisis27() As String
        Get
            Asiganalisis27 = gAsigAnalisis27
        End Get
        Set(ByVal valor As String)
            gAsigAnalisis27 = valor
        End Set
    End Property

    Public Property Asiganalisis28() As String
        Get
            Asiganalisis28 = gAsigAnalisis28
        End Get
        Set(ByVal valor As String)
            gAsigAnalisis28 = valor
        End Set
    End Property

    Public Property Asiganalisis29() As String
        Get
            Asiganalisis29 = gAsigAnalisis29
        End Get
        Set(ByVal valor As String)
            gAsigAnalisis29 = valor
        End Set
    End Property

    ''' <summary>
    ''' Highest slot the eAnalisisEnlazados values name, and so the last field TextValue can return.
    ''' </summary>
    Public Property Asiganalisis30() As String
        Get
            Asiganalisis30 = gAsigAnalisis30
        End Get
        Set(ByVal valor As String)
            gAsigAnalisis30 = valor
        End Set
    End Property

    ''' <summary>
    ''' Getter and setter for the first field filled from the AnalisisE1 column. AnalisisEenabled
    ''' with slot 1 returns the same field.
    ''' </summary>
    Public Property EAnalisisE1() As String
        Get
            EAnalisisE1 = gEAnalisisE1
        End Get
        Set(ByVal valor As String)
            gEAnalisisE1 = valor
        End Set
    End Property

    Public Property EAnalisisE2() As String
        Get
            EAnalisisE2 = gEAnalisisE2
        End Get
        Set(ByVal valor As String)
            gEAnalisisE2 = valor
        End Set
    End Property

    Public Property EAnalisisE3() As String
        Get
            EAnalisisE3 = gEAnalisisE3
        End Get
        Set(ByVal valor As String)
            gEAnalisisE3 = valor
        End Set
    End Property

    Public Property EAnalisisE4() As String
        Get
            EAnalisisE4 = gEAnalisisE4
        End Get
        Set(ByVal valor As String)
            gEAnalisisE4 = valor
        End Set
    End Property

    Public Property EAnalisisE5() As String
        Get
            EAnalisisE5 = gEAnalisisE5
        End Get
        Set(ByVal valor As String)
            gEAnalisisE5 = valor
        End Set
    End Property

    Public Property EAnalisisE6() As String
        Get
            EAnalisisE6 = gEAnalisisE6
        End Get
        Set(ByVal valor As String)
            gEAnalisisE6 = valor
        End Set
    End Property

    Public Property EAnalisisE7() As String
        Get
            EAnalisisE7 = gEAnalisisE7
        End Get
        Set(ByVal valor As String)
            gEAnalisisE7 = valor
        End Set
    End Property

    Public Property EAnalisisE8() As String
        Get
            EAnalisisE8 = gEAnalisisE8
        End Get
        Set(ByVal valor As String)
            gEAnalisisE8 = valor
        End Set
    End Property

    Public Property EAnalisisE9() As String
        Get
            EAnalisisE9 = gEAnalisisE9
        End Get
        Set(ByVal valor As String)
            gEAnalisisE9 = valor
        End Set
    End Property

    Public Property EAnalisisE10() As String
        Get
            EAnalisisE10 = gEAnalisisE10
        End Get
        Set(ByVal valor As String)
            gEAnalisisE10 = valor
        End Set
    End Property

    Public Property EAnalisisE11() As String
        Get
            EAnalisisE11 = gEAnalisisE11
        End Get
        Set(ByVal valor As String)
            gEAnalisisE11 = valor
        End Set
    End Property

    Public Property EAnalisisE12() As String
        Get
            EAnalisisE12 = gEAnalisisE12
        End Get
        Set(ByVal valor As String)
            gEAnalisisE12 = valor
        End Set
    End Property

    Public Property EAnalisisE13() As String
        Get
            EAnalisisE13 = gEAnalisisE13
        End Get
        Set(ByVal valor As String)
            gEAnalisisE13 = valor
        End Set
    End Property

    Public Property EAnalisisE14() As String
        Get
            EAnalisisE14 = gEAnalisisE14
        End Get
        Set(ByVal valor As String)
            gEAnalisisE14 = valor
        End Set
    End Property

    Public Property EAnalisisE15() As String
        Get
            EAnalisisE15 = gEAnalisisE15
        End Get
        Set(ByVal valor As String)
            gEAnalisisE15 = valor
        End Set
    End Property

    Public Property EAnalisisE16() As String
        Get
            EAnalisisE16 = gEAnalisisE16
        End Get
        Set(ByVal valor As String)
            gEAnalisisE16 = valor
        End Set
    End Property

    Public Property EAnalisisE17() As String
        Get
            EAnalisisE17 = gEAnalisisE17
        End Get
        Set(ByVal valor As String)
            gEAnalisisE17 = valor
        End Set
    End Property

    Public Property EAnalisisE18() As String
        Get
            EAnalisisE18 = gEAnalisisE18
        End Get
        Set(ByVal valor As String)
            gEAnalisisE18 = valor
        End Set
    End Property

    Public Property EAnalisisE19() As String
        Get
            EAnalisisE19 = gEAnalisisE19
        End Get
        Set(ByVal valor As String)
            gEAnalisisE19 = valor
        End Set
    End Property

    Public Property EAnalisisE20() As String
        Get
            EAnalisisE20 = gEAnalisisE20
        End Get
        Set(ByVal valor As String)
            gEAnalisisE20 = valor
        End Set
    End Property

    Public Property EAnalisisE21() As String
        Get
            EAnalisisE21 = gEAnalisisE21
        End Get
        Set(ByVal valor As String)
            gEAnalisisE21 = valor
        End Set
    End Property

    Public Property EAnalisisE22() As String
        Get
            EAnalisisE22 = gEAnalisisE22
        End Get
        Set(ByVal valor As String)
            gEAnalisisE22 = valor
        End Set
    End Property

    Public Property EAnalisisE23() As String
        Get
            EAnalisisE23 = gEAnalisisE23
        End Get
        Set(ByVal valor As String)
            gEAnalisisE23 = valor
        End Set
    End Property

    Public Property EAnalisisE24() As String
        Get
            EAnalisisE24 = gEAnalisisE24
        End Get
        Set(ByVal valor As String)
            gEAnalisisE24 = valor
        End Set
    End Property

    Public Property EAnalisisE25() As String
        Get
            EAnalisisE25 = gEAnalisisE25
        End Get
        Set(ByVal valor As String)
            gEAnalisisE25 = valor
        End Set
    End Property

    Public Property EAnalisisE26() As String
        Get
            EAnalisisE26 = gEAnalisisE26
        End Get
        Set(ByVal valor As String)
            gEAnalisisE26 = valor
        End Set
    End Property

    Public Property EAnalisisE27() As String
        Get
            EAnalisisE27 = gEAnalisisE27
        End Get
        Set(ByVal valor As String)
            gEAnalisisE27 = valor
        End Set
    End Property

    Public Property EAnalisisE28() As String
        Get
            EAnalisisE28 = gEAnalisisE28
        End Get
        Set(ByVal valor As String)
            gEAnalisisE28 = valor
        End Set
    End Property

    Public Property EAnalisisE29() As String
        Get
            EAnalisisE29 = gEAnalisisE29
        End Get
        Set(ByVal valor As String)
            gEAnalisisE29 = valor
        End Set
    End Property

    Public Property EAnalisisE30() As String
        Get
            EAnalisisE30 = gEAnalisisE30
        End Get
        Set(ByVal valor As String)
            gEAnalisisE30 = valor
        End Set
    End Property

    ''' <summary>
    ''' From slot 31 upward, AnalisisEenabled can reach these fields only through an
    ''' eAnalisisEnlazados value converted from an integer, because that enum names only 1 to 30.
    ''' </summary>
    Public Property EAnalisisE31() As String
        Get
            EAnalisisE31 = gEAnalisisE31
        End Get
        Set(ByVal valor As String)
            gEAnalisisE31 = valor
        End Set
    End Property

    Public Property EAnalisisE32() As String
        Get
            EAnalisisE32 = gEAnalisisE32
        End Get
        Set(ByVal valor As String)
            gEAnalisisE32 = valor
        End Set
    End Property

    Public Property EAnalisisE33() As String
        Get
            EAnalisisE33 = gEAnalisisE33
        End Get
        Set(ByVal valor As String)
            gEAnalisisE33 = valor
        End Set
    End Property

    Public Property EAnalisisE34() As String
        Get
            EAnalisisE34 = gEAnalisisE34
        End Get
        Set(ByVal valor As String)
            gEAnalisisE34 = valor
        End Set
    End Property

    Public Property EAnalisisE35() As String
        Get
            EAnalisisE35 = gEAnalisisE35
        End Get
        Set(ByVal valor As String)
            gEAnalisisE35 = valor
        End Set
    End Property

    Public Property EAnalisisE36() As String
        Get
            EAnalisisE36 = gEAnalisisE36
        End Get
        Set(ByVal valor As String)
            gEAnalisisE36 = valor
        End Set
    End Property

    Public Property EAnalisisE37() As String
        Get
            EAnalisisE37 = gEAnalisisE37
        End Get
        Set(ByVal valor As String)
            gEAnalisisE37 = valor
        End Set
    End Property

    Public Property EAnalisisE38() As String
        Get
            EAnalisisE38 = gEAnalisisE38
        End Get
        Set(ByVal valor As String)
            gEAnalisisE38 = valor
        End Set
    End Property

    Public Property EAnalisisE39() As String
        Get
            EAnalisisE39 = gEAnalisisE39
        End Get
        Set(ByVal valor As String)
            gEAnalisisE39 = valor
        End Set
    End Property

    Public Property EAnalisisE40() As String
        Get
            EAnalisisE40 = gEAnalisisE40
        End Get
        Set(ByVal valor As String)
            gEAnalisisE40 = valor
        End Set
    End Property

    Public Property EAnalisisE41() As String
        Get
            EAnalisisE41 = gEAnalisisE41
        End Get
        Set(ByVal valor As String)
            gEAnalisisE41 = valor
        End Set
    End Property

    Public Property EAnalisisE42() As String
        Get
            EAnalisisE42 = gEAnalisisE42
        End Get
        Set(ByVal valor As String)
            gEAnalisisE42 = valor
        End Set
    End Property

    Public Property EAnalisisE43() As String
        Get
            EAnalisisE43 = gEAnalisisE43
        End Get
        Set(ByVal valor As String)
            gEAnalisisE43 = valor
        End Set
    End Property

    Public Property EAnalisisE44() As String
        Get
            EAnalisisE44 = gEAnalisisE44
        End Get
        Set(ByVal valor As String)
            gEAnalisisE44 = valor
        End Set
    End Property

    Public Property EAnalisisE45() As String
        Get
            EAnalisisE45 = gEAnalisisE45
        End Get
        Set(ByVal valor As String)
            gEAnalisisE45 = valor
        End Set
    End Property

    Public Property EAnalisisE46() As String
        Get
            EAnalisisE46 = gEAnalisisE46
        End Get
        Set(ByVal valor As String)
            gEAnalisisE46 = valor
        End Set
    End Property

    Public Property EAnalisisE47() As String
        Get
            EAnalisisE47 = gEAnalisisE47
        End Get
        Set(ByVal valor As String)
            gEAnalisisE47 = valor
        End Set
    End Property

    Public Property EAnalisisE48() As String
        Get
            EAnalisisE48 = gEAnalisisE48
        End Get
        Set(ByVal valor As String)
            gEAnalisisE48 = valor
        End Set
    End Property

    Public Property EAnalisisE49() As String
        Get
            EAnalisisE49 = gEAnalisisE49
        End Get
        Set(ByVal valor As String)
            gEAnalisisE49 = valor
        End Set
    End Property

    Public Property EAnalisisE50() As String
        Get
            EAnalisisE50 = gEAnalisisE50
        End Get
        Set(ByVal valor As String)
            gEAnalisisE50 = valor
        End Set
    End Property

    Public Property EAnalisisE51() As String
        Get
            EAnalisisE51 = gEAnalisisE51
        End Get
        Set(ByVal valor As String)
            gEAnalisisE51 = valor
        End Set
    End Property

    Public Property EAnalisisE52() As String
        Get
            EAnalisisE52 = gEAnalisisE52
        End Get
        Set(ByVal valor As String)
            gEAnalisisE52 = valor
        End Set
    End Property

    Public Property EAnalisisE53() As String
        Get
            EAnalisisE53 = gEAnalisisE53
        End Get
        Set(ByVal valor As String)
            gEAnalisisE53 = valor
        End Set
    End Property

    Public Property EAnalisisE54() As String
        Get
            EAnalisisE54 = gEAnalisisE54
        End Get
        Set(ByVal valor As String)
            gEAnalisisE54 = valor
        End Set
    End Property

    Public Property EAnalisisE55() As String
        Get
            EAnalisisE55 = gEAnalisisE55
        End Get
        Set(ByVal valor As String)
            gEAnalisisE55 = valor
        End Set
    End Property

    Public Property EAnalisisE56() As String
        Get
            EAnalisisE56 = gEAnalisisE56
        End Get
        Set(ByVal valor As String)
            gEAnalisisE56 = valor
        End Set
    End Property

    Public Property EAnalisisE57() As String
        Get
            EAnalisisE57 = gEAnalisisE57
        End Get
        Set(ByVal valor As String)
            gEAnalisisE57 = valor
        End Set
    End Property

    Public Property EAnalisisE58() As String
        Get
            EAnalisisE58 = gEAnalisisE58
        End Get
        Set(ByVal valor As String)
            gEAnalisisE58 = valor
        End Set
    End Property

    Public Property EAnalisisE59() As String
        Get
            EAnalisisE59 = gEAnalisisE59
        End Get
        Set(ByVal valor As String)
            gEAnalisisE59 = valor
        End Set
    End Property

    ''' <summary>
    ''' Last of the sixty fields that Load fills from the AnalisisE60 column.
    ''' </summary>
    Public Property EAnalisisE60() As String
        Get
            EAnalisisE60 = gEAnalisisE60
        End Get
        Set(ByVal valor As String)
            gEAnalisisE60 = valor
        End Set
    End Property


    ''' <summary>
    ''' Sets only the timeout. Company, connection string and type code stay Nothing, and no method
    ''' of this class assigns them afterwards.
    ''' </summary>
    Public Sub New(ByVal QueryTimeOut As Integer)
        gTimeOut = QueryTimeOut
    End Sub

    ''' <summary>
    ''' Gives company and connection but no type code. That is enough for LoadTipos, whose query
    ''' filters on company alone. Load and FindCorrelativo also filter on the type code.
    ''' </summary>
    Public Sub New(ByVal Empresa As String, ByVal StrConexion As String, ByVal QueryTimeOut As Integer)
        gEmpresa = Empresa
        gStrConexion = StrConexion
        gTimeOut = QueryTimeOut
    End Sub

    ''' <summary>
    ''' Full constructor, used by callers that want one type and by LoadTipos for each child. It
    ''' does not query the database; field values appear only after Load is called.
    ''' </summary>
    Public Sub New(ByVal Empresa As String, ByVal StrConexion As String, ByVal TipoDocto As String, ByVal QueryTimeOut As Integer)
        gEmpresa = Empresa
        gStrConexion = StrConexion
        gTipoDocto = TipoDocto
        gTimeOut = QueryTimeOut
    End Sub

    ''' <summary>
    ''' Has nothing to release, because each database method creates its own SQL object and closes
    ''' its connection before returning.
    ''' </summary>
    Public Sub Dispose()

    End Sub

    ''' <summary>
    ''' Builds the query that lists the company's type codes, with the company code escaped by
    ''' doubling apostrophes. LoadTipos is the only caller.
    ''' </summary>
    Private Function GetSqlTipos() As String
        Try
            Dim sSql As String

            sSql = "select tipodocto from tipodocumento where empresa='$EMPRESA$'"
            sSql = sSql.Replace("$EMPRESA$", Replace(gEmpresa, "'", "''"))
            GetSqlTipos = sSql
        Catch e As Exception
            Throw e
        End Try
    End Function

    ''' <summary>
    ''' Copies the row for gEmpresa and gTipoDocto into the fields and returns 1 once the connection
    ''' is closed. When Read does not report Ok, or no row matches, the fields keep their previous
    ''' values and the method still returns 1. On an exception it closes the connection and
    ''' rethrows.
    ''' </summary>
    Public Function Load() As Long
        Dim sSql As String
        Dim oReader As System.Data.SqlClient.SqlDataReader = Nothing
        Dim oSql As SQL = Nothing
        Dim iResult As SQL.Results

        Try
            oSql = New SQL(gTimeOut)

            ' The backslash after the first line is a marker that becomes a CR/LF pair below.
            ' $EMPRESA$ and $TIPODOCTO$ are placeholders filled in before the query runs.
            sSql = " Select LargoSerie,LargoNumero,SerieDocto,tipodoctoasociado,factorinventario,factorinvproyectado, \" & _
                   " factormonto, factormontoproyectado,AsignaNumero,Asiganalisis1,Asiganalisis2,Asiganalisis3,Asiganalisis4,Asiganalisis5," & _
                   " Asiganalisis6,Asiganalisis7,Asiganalisis8,Asiganalisis9,Asiganalisis10,Asiganalisis11,Asiganalisis12," & _
                   " Asiganalisis13,Asiganalisis14,Asiganalisis15,Asiganalisis16,Asiganalisis17,Asiganalisis18," & _
                   " Asiganalisis19,Asiganalisis20,Asiganalisis21,Asiganalisis22,Asiganalisis23,Asiganalisis24,Asiganalisis25," & _
                   "  Asiganalisis26,Asiganalisis27,Asiganalisis28,Asiganalisis29,Asiganalisis30," & _
                   "AnalisisE1,AnalisisE2,AnalisisE3, AnalisisE4,AnalisisE5,AnalisisE6,AnalisisE7,AnalisisE8,AnalisisE9,AnalisisE10,AnalisisE11,AnalisisE12,AnalisisE13,AnalisisE14," & _
                   " AnalisisE15,AnalisisE16,AnalisisE17,AnalisisE18,AnalisisE19,AnalisisE20," & _
                   " AnalisisE21,AnalisisE22,AnalisisE23,AnalisisE24,AnalisisE25,AnalisisE26,AnalisisE27,AnalisisE28,AnalisisE29,AnalisisE30," & _
                   "  AnalisisE31,AnalisisE32,AnalisisE33,AnalisisE34,AnalisisE35,AnalisisE36,AnalisisE37,AnalisisE38,AnalisisE39,AnalisisE40," & _
                   "  AnalisisE41,AnalisisE42,AnalisisE43,AnalisisE44,AnalisisE45,AnalisisE46,AnalisisE47,AnalisisE48,AnalisisE49,AnalisisE50," & _
                   "  AnalisisE51,AnalisisE52,AnalisisE53,AnalisisE54,AnalisisE55,AnalisisE56,AnalisisE57,AnalisisE58,AnalisisE59,AnalisisE60" & _
                   "  from TipoDocumento  Where Empresa='$EMPRESA$' and TipoDocto='$TIPODOCTO$'"

            ' Both values are escaped by doubling apostrophes before substitution, so a quote
            ' inside them stays part of the string literal.
            sSql = sSql.Replace("$EMPRESA$", Replace(gEmpresa, "'", "''"))
            sSql = sSql.Replace("$TIPODOCTO$", Replace(gTipoDocto, "'", "''"))
            ' Runs after the value substitution, so any backslash inside the company or type code
            ' also becomes a line break.
            sSql = sSql.Replace("\", vbCrLf)

            oSql.ConnectionOpen(gStrConexion)
            ' Read hands back a result code and fills oReader by reference. Only SQL.Results.Ok
            ' leads to copying the row.
            iResult = oSql.Read(sSql, oReader)
            If iResult = SQL.Results.Ok Then
                ' Only the first row is copied; company plus type code is expected to select at
                ' most one.
                If oReader.Read Then
                    ' Columns are found by name, so the order of the SELECT list does not matter.
                    ' The SqlDataReader name lookup also falls back to a case-insensitive match,
                    ' which lets lower-case names such as largoserie find LargoSerie.
                    gFactorInventario = Sql2Vb(oReader.Item("FactorInventario"), Sql2VbTypes.String)
                    gFactorInvProyectado = Sql2Vb(oReader.Item("FactorInvProyectado"), Sql2VbTypes.String)
                    gFactorMonto = Sql2Vb(oReader.Item("FactorMonto"), Sql2VbTypes.String)
                    gFactorMontoProyectado = Sql2Vb(oReader.Item("FactorMontoProyectado"), Sql2VbTypes.String)
                    ' Both lengths land in Integer fields whatever Sql2Vb type is requested, so
                    ' the stored values must convert to whole numbers or the assignment raises an
                    ' exception.
                    gLargoSerie = Sql2Vb(oReader.Item("largoserie"), Sql2VbTypes.String)
                    gLargoNumero = Sql2Vb(oReader.Item("largonumero"), Sql2VbTypes.Long)
                    gSerieDocto = Sql2Vb(oReader.Item("seriedocto"), Sql2VbTypes.String)
                    gTipoDoctoAsociado = Sql2Vb(oReader.Item("tipodoctoasociado"), Sql2VbTypes.String)

                    ' Kept as text and only exposed through AsignaNumero; no method here branches
                    ' on it.
                    gAsignaNumero = Sql2Vb(oReader.Item("AsignaNumero"), Sql2VbTypes.String)
                    'Analisis enlazados
                    gAsigAnalisis1 = Sql2Vb(oReader.Item("Asiganalisis1"), Sql2VbTypes.String)
                    gAsigAnalisis2 = Sql2Vb(oReader.Item("Asiganalisis2"), Sql2VbTypes.String)
                    gAsigAnalisis3 = Sql2Vb(oReader.Item("Asiganalisis3"), Sql2VbTypes.String)
                    gAsigAnalisis4 = Sql2Vb(oReader.Item("Asiganalisis4"), Sql2VbTypes.String)
                    gAsigAnalisis5 = Sql2Vb(oReader.Item("Asiganalisis5"), Sql2VbTypes.String)
                    gAsigAnalisis6 = Sql2Vb(oReader.Item("Asiganalisis6"), Sql2VbTypes.String)
                    gAsigAnalisis7 = Sql2Vb(oReader.Item("Asiganalisis7"), Sql2VbTypes.String)
                    gAsigAnalisis8 = Sql2Vb(oReader.Item("Asiganalisis8"), Sql2VbTypes.String)
                    gAsigAnalisis9 = Sql2Vb(oReader.Item("Asiganalisis9"), Sql2VbTypes.String)
                    gAsigAnalisis10 = Sql2Vb(oReader.Item("Asiganalisis10"), Sql2VbTypes.String)
                    gAsigAnalisis11 = Sql2Vb(oReader.Item("Asiganalisis11"), Sql2VbTypes.String)
                    gAsigAnalisis12 = Sql2Vb(oReader.Item("Asiganalisis12"), Sql2VbTypes.String)
                    gAsigAnalisis13 = Sql2Vb(oReader.Item("Asiganalisis13"), Sql2VbTypes.String)
                    gAsigAnalisis14 = Sql2Vb(oReader.Item("Asiganalisis14"), Sql2VbTypes.String)
                    gAsigAnalisis15 = Sql2Vb(oReader.Item("Asiganalisis15"), Sql2VbTypes.String)
                    gAsigAnalisis16 = Sql2Vb(oReader.Item("Asiganalisis16"), Sql2VbTypes.String)
                    gAsigAnalisis17 = Sql2Vb(oReader.Item("Asiganalisis17"), Sql2VbTypes.String)
                    gAsigAnalisis18 = Sql2Vb(oReader.Item("Asiganalisis18"), Sql2VbTypes.String)
                    gAsigAnalisis19 = Sql2Vb(oReader.Item("Asiganalisis19"), Sql2VbTypes.String)
                    gAsigAnalisis20 = Sql2Vb(oReader.Item("Asiganalisis20"), Sql2VbTypes.String)
                    gAsigAnalisis21 = Sql2Vb(oReader.Item("Asiganalisis21"), Sql2VbTypes.String)
                    gAsigAnalisis22 = Sql2Vb(oReader.Item("Asiganalisis22"), Sql2VbTypes.String)
                    gAsigAnalisis23 = Sql2Vb(oReader.Item("Asiganalisis23"), Sql2VbTypes.String)
                    gAsigAnalisis24 = Sql2Vb(oReader.Item("Asiganalisis24"), Sql2VbTypes.String)
                    gAsigAnalisis25 = Sql2Vb(oReader.Item("Asiganalisis25"), Sql2VbTypes.String)
                    gAsigAnalisis26 = Sql2Vb(oReader.Item("Asiganalisis26"), Sql2VbTypes.String)
                    gAsigAnalisis27 = Sql2Vb(oReader.Item("Asiganalisis27"), Sql2VbTypes.String)
                    gAsigAnalisis28 = Sql2Vb(oReader.Item("Asiganalisis28"), Sql2VbTypes.String)
                    gAsigAnalisis29 = Sql2Vb(oReader.Item("Asiganalisis29"), Sql2VbTypes.String)
                    gAsigAnalisis30 = Sql2Vb(oReader.Item("Asiganalisis30"), Sql2VbTypes.String)

                    ' Each AnalisisE column goes to the gEAnalisisE field with the same number, 1
                    ' through 60.
                    gEAnalisisE1 = Sql2Vb(oReader.Item("AnalisisE1"), Sql2VbTypes.String)
                    gEAnalisisE2 = Sql2Vb(oReader.Item("AnalisisE2"), Sql2VbTypes.String)
                    gEAnalisisE3 = Sql2Vb(oReader.Item("AnalisisE3"), Sql2VbTypes.String)
                    gEAnalisisE4 = Sql2Vb(oReader.Item("AnalisisE4"), Sql2VbTypes.String)
                    gEAnalisisE5 = Sql2Vb(oReader.Item("AnalisisE5"), Sql2VbTypes.String)
                    gEAnalisisE6 = Sql2Vb(oReader.Item("AnalisisE6"), Sql2VbTypes.String)
                    gEAnalisisE7 = Sql2Vb(oReader.Item("AnalisisE7"), Sql2VbTypes.String)
                    gEAnalisisE8 = Sql2Vb(oReader.Item("AnalisisE8"), Sql2VbTypes.String)
                    gEAnalisisE9 = Sql2Vb(oReader.Item("AnalisisE9"), Sql2VbTypes.String)
                    gEAnalisisE10 = Sql2Vb(oReader.Item("AnalisisE10"), Sql2VbTypes.String)
                    gEAnalisisE11 = Sql2Vb(oReader.Item("AnalisisE11"), Sql2VbTypes.String)
                    gEAnalisisE12 = Sql2Vb(oReader.Item("AnalisisE12"), Sql2VbTypes.String)
                    gEAnalisisE13 = Sql2Vb(oReader.Item("AnalisisE13"), Sql2VbTypes.String)
                    gEAnalisisE14 = Sql2Vb(oReader.Item("AnalisisE14"), Sql2VbTypes.String)
                    gEAnalisisE15 = Sql2Vb(oReader.Item("AnalisisE15"), Sql2VbTypes.String)
                    gEAnalisisE16 = Sql2Vb(oReader.Item("AnalisisE16"), Sql2VbTypes.String)
                    gEAnalisisE17 = Sql2Vb(oReader.Item("AnalisisE17"), Sql2VbTypes.String)
                    gEAnalisisE18 = Sql2Vb(oReader.Item("AnalisisE18"), Sql2VbTypes.String)
                    gEAnalisisE19 = Sql2Vb(oReader.Item("AnalisisE19"), Sql2VbTypes.String)
                    gEAnalisisE20 = Sql2Vb(oReader.Item("AnalisisE20"), Sql2VbTypes.String)
                    gEAnalisisE21 = Sql2Vb(oReader.Item("AnalisisE21"), Sql2VbTypes.String)
                    gEAnalisisE22 = Sql2Vb(oReader.Item("AnalisisE22"), Sql2VbTypes.String)
                    gEAnalisisE23 = Sql2Vb(oReader.Item("AnalisisE23"), Sql2VbTypes.String)
                    gEAnalisisE24 = Sql2Vb(oReader.Item("AnalisisE24"), Sql2VbTypes.String)
                    gEAnalisisE25 = Sql2Vb(oReader.Item("AnalisisE25"), Sql2VbTypes.String)
                    gEAnalisisE26 = Sql2Vb(oReader.Item("AnalisisE26"), Sql2VbTypes.String)
                    gEAnalisisE27 = Sql2Vb(oReader.Item("AnalisisE27"), Sql2VbTypes.String)
                    gEAnalisisE28 = Sql2Vb(oReader.Item("AnalisisE28"), Sql2VbTypes.String)
                    gEAnalisisE29 = Sql2Vb(oReader.Item("AnalisisE29"), Sql2VbTypes.String)
                    gEAnalisisE30 = Sql2Vb(oReader.Item("AnalisisE30"), Sql2VbTypes.String)
                    gEAnalisisE31 = Sql2Vb(oReader.Item("AnalisisE31"), Sql2VbTypes.String)
                    gEAnalisisE32 = Sql2Vb(oReader.Item("AnalisisE32"), Sql2VbTypes.String)
                    gEAnalisisE33 = Sql2Vb(oReader.Item("AnalisisE33"), Sql2VbTypes.String)
                    gEAnalisisE34 = Sql2Vb(oReader.Item("AnalisisE34"), Sql2VbTypes.String)
                    gEAnalisisE35 = Sql2Vb(oReader.Item("AnalisisE35"), Sql2VbTypes.String)
                    gEAnalisisE36 = Sql2Vb(oReader.Item("AnalisisE36"), Sql2VbTypes.String)
                    gEAnalisisE37 = Sql2Vb(oReader.Item("AnalisisE37"), Sql2VbTypes.String)
                    gEAnalisisE38 = Sql2Vb(oReader.Item("AnalisisE38"), Sql2VbTypes.String)
                    gEAnalisisE39 = Sql2Vb(oReader.Item("AnalisisE39"), Sql2VbTypes.String)
                    gEAnalisisE40 = Sql2Vb(oReader.Item("AnalisisE40"), Sql2VbTypes.String)
                    gEAnalisisE41 = Sql2Vb(oReader.Item("AnalisisE41"), Sql2VbTypes.String)
                    gEAnalisisE42 = Sql2Vb(oReader.Item("AnalisisE42"), Sql2VbTypes.String)
                    gEAnalisisE43 = Sql2Vb(oReader.Item("AnalisisE43"), Sql2VbTypes.String)
                    gEAnalisisE44 = Sql2Vb(oReader.Item("AnalisisE44"), Sql2VbTypes.String)
                    gEAnalisisE45 = Sql2Vb(oReader.Item("AnalisisE45"), Sql2VbTypes.String)
                    gEAnalisisE46 = Sql2Vb(oReader.Item("AnalisisE46"), Sql2VbTypes.String)
                    gEAnalisisE47 = Sql2Vb(oReader.Item("AnalisisE47"), Sql2VbTypes.String)
                    gEAnalisisE48 = Sql2Vb(oReader.Item("AnalisisE48"), Sql2VbTypes.String)
                    gEAnalisisE49 = Sql2Vb(oReader.Item("AnalisisE49"), Sql2VbTypes.String)
                    gEAnalisisE50 = Sql2Vb(oReader.Item("AnalisisE50"), Sql2VbTypes.String)
                    gEAnalisisE51 = Sql2Vb(oReader.Item("AnalisisE51"), Sql2VbTypes.String)
                    gEAnalisisE52 = Sql2Vb(oReader.Item("AnalisisE52"), Sql2VbTypes.String)
                    gEAnalisisE53 = Sql2Vb(oReader.Item("AnalisisE53"), Sql2VbTypes.String)
                    gEAnalisisE54 = Sql2Vb(oReader.Item("AnalisisE54"), Sql2VbTypes.String)
                    gEAnalisisE55 = Sql2Vb(oReader.Item("AnalisisE55"), Sql2VbTypes.String)
                    gEAnalisisE56 = Sql2Vb(oReader.Item("AnalisisE56"), Sql2VbTypes.String)
                    gEAnalisisE57 = Sql2Vb(oReader.Item("AnalisisE57"), Sql2VbTypes.String)
                    gEAnalisisE58 = Sql2Vb(oReader.Item("AnalisisE58"), Sql2VbTypes.String)
                    gEAnalisisE59 = Sql2Vb(oReader.Item("AnalisisE59"), Sql2VbTypes.String)
                    gEAnalisisE60 = Sql2Vb(oReader.Item("AnalisisE60"), Sql2VbTypes.String)

                    oReader.Close()
                End If
            End If
            ' The connection is closed on the success path before the constant 1 is returned.
            oSql.ConnectionClose()
            Return 1
        Catch e As Exception
            ' oSql is created first inside Try, so this close runs on an object that exists unless
            ' the SQL constructor itself threw.
            oSql.ConnectionClose()
            Throw e
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds oTipos with one unloaded child instance per type code of the company and returns
    ''' the result code of the query as a number. Each call starts a new Collection, so earlier
    ''' entries are dropped. The children share this instance's company, connection string and
    ''' timeout.
    ''' </summary>
    Public Function LoadTipos() As Long
        Dim sSql As String
        Dim oReader As System.Data.SqlClient.SqlDataReader = Nothing
        Dim oSql As SQL = Nothing
        Dim oTipo As TTipoDocumento
        Dim iResult As SQL.Results

        Try
            oSql = New SQL(gTimeOut)

            ' A fresh collection each call makes TiposList reflect only the most recent listing.
            oTipos = New Collection
            sSql = GetSqlTipos()

            oSql.ConnectionOpen(gStrConexion)
            iResult = oSql.Read(sSql, oReader)
            ' Reads every row the query returned, building one child per row.
            Do While oReader.Read
                ' The TipoDocto column value is converted to String for the constructor. The child
                ' gets only identity data; its settings remain unset until its own Load runs.
                oTipo = New TTipoDocumento(gEmpresa, gStrConexion, oReader.Item("TipoDocto"), gTimeOut)
                ' Uses the type code as key, so oTipos("code") finds a child directly, while
                ' TiposList walks the same collection by position 1 to Count. Collection.Add
                ' raises an exception if two rows carry the same code.
                oTipos.Add(oTipo, oTipo.TipoDocto)
            Loop
            oReader.Close()
            oSql.ConnectionClose()
            ' The value returned is the numeric form of the SQL.Results code from Read, not a row
            ' count.
            LoadTipos = iResult
        Catch e As Exception
            oSql.ConnectionClose()
            Throw e
        End Try
    End Function

    ''' <summary>
    ''' Produces a new document number in two steps: FindCorrelativo picks the counter and
    ''' FindNumero formats it into gNumero. Load must run first so the lengths are known. Otherwise
    ''' both are zero, and a counter of 42 becomes the plain text 42.
    ''' </summary>
    Public Function NewNumero() As Long
        Dim iResutl     As SQL.Results

        Try
            iResutl = FindCorrelativo()
            ' FindNumero runs only when FindCorrelativo's return equals SQL.Results.Ok. When it
            ' does not, no assignment happens and the function returns the Long default, 0.
            If iResutl = SQL.Results.Ok Then
                iResutl = FindNumero()
                NewNumero = iResutl
            End If
        Catch e As Exception
            Throw e
        End Try
    End Function

    ''' <summary>
    ''' Takes the next free counter for the type. Inside a transaction it adds 1 to
    ''' correlativoactual, reads it back and commits, then checks whether documento already holds
    ''' that value. Example: counter at 41, becomes 42; if documento has 42, the loop repeats and
    ''' the counter becomes 43, and if 43 is free, gCorrelativo is 43 and the method returns 1. It
    ''' returns 0 when the type row is missing.
    ''' </summary>
    Public Function FindCorrelativo() As Long
        Dim sSql                As String
        Dim x                   As Long
        Dim iResutl             As SQL.Results
        Dim sSqlCorrelativo     As String

        Dim oReader As System.Data.SqlClient.SqlDataReader = Nothing
        Dim oSql As SQL = Nothing
        Dim sSqlExisteNumero As String
        Dim sSqlExiste As String

        Try
            oSql = New SQL(gTimeOut)

            ' Increment statement. The backslash before "where" becomes a line break, so the
            ' clause stays separated from the SET part.
            sSql = "update tipodocumento set correlativoactual=correlativoactual+1 \where empresa='$EMPRESA$' and tipodocto='$TIPODOCTO$'"
            sSql = sSql.Replace("$EMPRESA$", Replace(gEmpresa, "'", "''"))
            sSql = sSql.Replace("$TIPODOCTO$", Replace(gTipoDocto, "'", "''"))
            sSql = sSql.Replace("\", vbCrLf)

            ' Reads the counter back after the increment. Both statements run in the same
            ' transaction, so the read sees the value the update just wrote.
            sSqlCorrelativo = "select correlativoactual from tipodocumento \where empresa='$EMPRESA$' and tipodocto='$TIPODOCTO$'"
            sSqlCorrelativo = sSqlCorrelativo.Replace("$EMPRESA$", Replace(gEmpresa, "'", "''"))
            sSqlCorrelativo = sSqlCorrelativo.Replace("$TIPODOCTO$", Replace(gTipoDocto, "'", "''"))
            sSqlCorrelativo = sSqlCorrelativo.Replace("\", vbCrLf)

            ' $CORRELATIVO$ is deliberately left unfilled here. Each loop pass copies this
            ' template into sSqlExiste with the current candidate, so the template stays reusable.
            sSqlExisteNumero = "select correlativo from documento where empresa='$EMPRESA$' \and tipodocto='$TIPODOCTO$' and correlativo=$CORRELATIVO$"
            sSqlExisteNumero = sSqlExisteNumero.Replace("$EMPRESA$", Replace(gEmpresa, "'", "''"))
            sSqlExisteNumero = sSqlExisteNumero.Replace("$TIPODOCTO$", Replace(gTipoDocto, "'", "''"))
            sSqlExisteNumero = sSqlExisteNumero.Replace("\", vbCrLf)

            ' Zero is the sentinel that keeps the loop running. A counter that reads back as 0
            ' therefore triggers one more increment instead of being accepted.
            gCorrelativo = 0

            oSql.ConnectionOpen(gStrConexion)
            ' Repeats until a counter value is found with no matching documento row. Every pass
            ' raises the database counter by one, so rejected values are skipped permanently.
            Do While gCorrelativo = 0
                ' A new transaction each pass groups the increment with the read of its result.
                oSql.BeginTransaction()
                iResutl = oSql.Write(sSql, x)
                iResutl = oSql.Read(sSqlCorrelativo, oReader)
                If oReader.Read Then
                    ' The first column of the row is converted to Long on assignment.
                    gCorrelativo = oReader.Item(0)
                Else
                    ' No tipodocumento row for this company and type: the reader is closed, the
                    ' transaction is undone and the connection closed. The method returns 0, so
                    ' NewNumero skips formatting.
                    oReader.Close()
                    oSql.Rollback()
                    oSql.ConnectionClose()
                    Return 0
                End If
                oReader.Close()
                ' Committing before the existence check keeps the increment even when the value is
                ' then rejected. The check itself runs outside any transaction.
                oSql.Commit()

                ' The Long is converted to text and inserted without quotes, so the comparison in
                ' SQL is numeric.
                sSqlExiste = sSqlExisteNumero.Replace("$CORRELATIVO$", gCorrelativo)
                iResutl = oSql.Read(sSqlExiste, oReader)
                ' Any row means the number is already taken, and resetting to 0 sends the loop
                ' round again.
                If oReader.Read Then
                    gCorrelativo = 0
                End If
                oReader.Close()
            Loop
            oSql.ConnectionClose()
            FindCorrelativo = 1
        Catch e As Exception
            ' Undoes any open transaction and closes the connection before the exception is
            ' rethrown to the caller.
            oSql.Rollback()
            oSql.ConnectionClose()
            Throw e
        End Try
    End Function

    ''' <summary>
    ''' Formats gCorrelativo into gNumero and returns 1. With series length 0 and number length 6,
    ''' the counter 42 becomes "000042". With number length 0 and series length 2, it becomes
    ''' "XX42". With both at 2 and 6, it becomes "XX000042". With both at 0, it stays "42".
    ''' </summary>
    Public Function FindNumero() As Long
        Dim suTemp As String

        Try
            ' Default result: X prefix of gLargoSerie characters followed by the counter at its
            ' natural width. It is used as-is when gLargoNumero is 0.
            suTemp = Left("XXXXXXXXXXXXXXXXXXXX", gLargoSerie) & gCorrelativo
            If gLargoSerie = 0 And gLargoNumero > 0 Then
                ' gLargoSerie is 0 here, so suTemp holds just the counter. Right keeps the last
                ' gLargoNumero characters after 20 zeros have been prepended, which pads short
                ' values and cuts long ones from the left: 1234567 with width 6 gives "234567".
                suTemp = Right("00000000000000000000" & suTemp, gLargoNumero)
                gNumero = suTemp
            End If
            If gLargoNumero = 0 Then
                gNumero = suTemp
            End If
            ' Pads only the counter to gLargoNumero and then adds the prefix, so the total width
            ' is gLargoSerie + gLargoNumero: 2 + 6 gives 8 characters.
            If gLargoSerie > 0 And gLargoNumero > 0 Then
                suTemp = Right("00000000000000000000" & gCorrelativo, gLargoNumero)
                suTemp = Left("XXXXXXXXXXXXXXXXXXXX", gLargoSerie) & suTemp
                gNumero = suTemp
            End If
            FindNumero = 1

        Catch e As Exception
            Throw e
        End Try
    End Function

    ''' <summary>
    ''' Applies the FindNumero layout to a number supplied by the caller instead of gCorrelativo. It
    ''' writes the result both into gNumero and back into the ByRef argument, so "7" with series 0
    ''' and number length 4 becomes "0007" in both places. The caller's variable is overwritten.
    ''' </summary>
    Public Function FormatNumero(ByRef numero As String) As Long
        Dim suTemp As String

        Try
            suTemp = Left("XXXXXXXXXXXXXXXXXXXX", gLargoSerie) & numero
            ' Same cases as FindNumero: padding alone when there is no series, prefix alone when
            ' there is no width, and both when both lengths are positive.
            If gLargoSerie = 0 And gLargoNumero > 0 Then
                suTemp = Right("00000000000000000000" & suTemp, gLargoNumero)
                gNumero = suTemp
            End If
            If gLargoNumero = 0 Then
                gNumero = suTemp
            End If
            If gLargoSerie > 0 And gLargoNumero > 0 Then
                suTemp = Right("00000000000000000000" & numero, gLargoNumero)
                suTemp = Left("XXXXXXXXXXXXXXXXXXXX", gLargoSerie) & suTemp
                gNumero = suTemp
            End If
            ' Copies gNumero back to the caller. When no branch above has assigned it, this is the
            ' number from an earlier call.
            numero = gNumero
            FormatNumero = 1

        Catch e As Exception
            Throw e
        End Try
    End Function

    ''' <summary>
    ''' Flattens oTipos into an array of type codes starting at index 1; index 0 stays Nothing.
    ''' LoadTipos must have run first so oTipos exists. There is no As clause, so the result is
    ''' returned as Object.
    ''' </summary>
    Public Function TiposList()
        Dim x           As Long
        Dim Tipos()     As String

        ' Starts with slots 0 and 1. The check below grows the array before the first write.
        ReDim Tipos(1)

        For x = 1 To oTipos.Count
            ' Grows the array in blocks of 50 when the index reaches the upper bound. With three
            ' types, x = 1 meets bound 1, so the bound becomes 51 and entries 1 to 3 are filled.
            If x >= UBound(Tipos) Then
                ReDim Preserve Tipos(UBound(Tipos) + 50)
            End If
            ' Late-bound call, since Collection items are Object. Position x follows the order in
            ' which LoadTipos added the types.
            Tipos(x) = oTipos.Item(x).TipoDocto
        Next x
        ' After the loop x is Count + 1, so this trims the array to bound Count. Three types give
        ' elements 0 to 3. An empty collection gives a single Nothing element at index 0.
        ReDim Preserve Tipos(x - 1)

        Return Tipos
    End Function

    ''' <summary>
    ''' Default indexer, so instance(eAnalisisEnlazados.AsigAnalisis3) returns gAsigAnalisis3. A
    ''' value outside 1 to 30 matches no case and returns Nothing, the default of a String property.
    ''' </summary>
    Default ReadOnly Property TextValue(ByVal Column As eAnalisisEnlazados) As String
        Get
            Select Case Column
                Case eAnalisisEnlazados.AsigAnalisis1 : TextValue = gAsigAnalisis1
                Case eAnalisisEnlazados.AsigAnalisis2 : TextValue = gAsigAnalisis2
                Case eAnalisisEnlazados.AsigAnalisis3 : TextValue = gAsigAnalisis3
                Case eAnalisisEnlazados.AsigAnalisis4 : TextValue = gAsigAnalisis4
                Case eAnalisisEnlazados.AsigAnalisis5 : TextValue = gAsigAnalisis5
                Case eAnalisisEnlazados.AsigAnalisis6 : TextValue = gAsigAnalisis6
                Case eAnalisisEnlazados.AsigAnalisis7 : TextValue = gAsigAnalisis7
                Case eAnalisisEnlazados.AsigAnalisis8 : TextValue = gAsigAnalisis8
                Case eAnalisisEnlazados.AsigAnalisis9 : TextValue = gAsigAnalisis9
                Case eAnalisisEnlazados.AsigAnalisis10 : TextValue = gAsigAnalisis10
                Case eAnalisisEnlazados.AsigAnalisis11 : TextValue = gAsigAnalisis11
                Case eAnalisisEnlazados.AsigAnalisis12 : TextValue = gAsigAnalisis12
                Case eAnalisisEnlazados.AsigAnalisis13 : TextValue = gAsigAnalisis13
                Case eAnalisisEnlazados.AsigAnalisis14 : TextValue = gAsigAnalisis14
                Case eAnalisisEnlazados.AsigAnalisis15 : TextValue = gAsigAnalisis15
                Case eAnalisisEnlazados.AsigAnalisis16 : TextValue = gAsigAnalisis16
                Case eAnalisisEnlazados.AsigAnalisis17 : TextValue = gAsigAnalisis17
                Case eAnalisisEnlazados.AsigAnalisis18 : TextValue = gAsigAnalisis18
                Case eAnalisisEnlazados.AsigAnalisis19 : TextValue = gAsigAnalisis19
                Case eAnalisisEnlazados.AsigAnalisis20 : TextValue = gAsigAnalisis20
                Case eAnalisisEnlazados.AsigAnalisis21 : TextValue = gAsigAnalisis21
                Case eAnalisisEnlazados.AsigAnalisis22 : TextValue = gAsigAnalisis22
                Case eAnalisisEnlazados.AsigAnalisis23 : TextValue = gAsigAnalisis23
                Case eAnalisisEnlazados.AsigAnalisis24 : TextValue = gAsigAnalisis24
                Case eAnalisisEnlazados.AsigAnalisis25 : TextValue = gAsigAnalisis25
                Case eAnalisisEnlazados.AsigAnalisis26 : TextValue = gAsigAnalisis26
                Case eAnalisisEnlazados.AsigAnalisis27 : TextValue = gAsigAnalisis27
                Case eAnalisisEnlazados.AsigAnalisis28 : TextValue = gAsigAnalisis28
                Case eAnalisisEnlazados.AsigAnalisis29 : TextValue = gAsigAnalisis29
                Case eAnalisisEnlazados.AsigAnalisis30 : TextValue = gAsigAnalisis30
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Returns the gEAnalisisE field for a slot from 1 to 60. Slots 1 to 30 use the named enum
    ''' members. Slots 31 to 60 need an enum value converted from an integer, such as CType(45,
    ''' eAnalisisEnlazados) for gEAnalisisE45. Values outside 1 to 60 return Nothing.
    ''' </summary>
    Public ReadOnly Property AnalisisEenabled(ByVal Column As eAnalisisEnlazados) As String
        Get
            Select Case Column
                Case eAnalisisEnlazados.AsigAnalisis1 : AnalisisEenabled = gEAnalisisE1
                Case eAnalisisEnlazados.AsigAnalisis2 : AnalisisEenabled = gEAnalisisE2
                Case eAnalisisEnlazados.AsigAnalisis3 : AnalisisEenabled = gEAnalisisE3
                Case eAnalisisEnlazados.AsigAnalisis4 : AnalisisEenabled = gEAnalisisE4
                Case eAnalisisEnlazados.AsigAnalisis5 : AnalisisEenabled = gEAnalisisE5
                Case eAnalisisEnlazados.AsigAnalisis6 : AnalisisEenabled = gEAnalisisE6
                Case eAnalisisEnlazados.AsigAnalisis7 : AnalisisEenabled = gEAnalisisE7
                Case eAnalisisEnlazados.AsigAnalisis8 : AnalisisEenabled = gEAnalisisE8
                Case eAnalisisEnlazados.AsigAnalisis9 : AnalisisEenabled = gEAnalisisE9
                Case eAnalisisEnlazados.AsigAnalisis10 : AnalisisEenabled = gEAnalisisE10
                Case eAnalisisEnlazados.AsigAnalisis11 : AnalisisEenabled = gEAnalisisE11
                Case eAnalisisEnlazados.AsigAnalisis12 : AnalisisEenabled = gEAnalisisE12
                Case eAnalisisEnlazados.AsigAnalisis13 : AnalisisEenabled = gEAnalisisE13
                Case eAnalisisEnlazados.AsigAnalisis14 : AnalisisEenabled = gEAnalisisE14
                Case eAnalisisEnlazados.AsigAnalisis15 : AnalisisEenabled = gEAnalisisE15
                Case eAnalisisEnlazados.AsigAnalisis16 : AnalisisEenabled = gEAnalisisE16
                Case eAnalisisEnlazados.AsigAnalisis17 : AnalisisEenabled = gEAnalisisE17
                Case eAnalisisEnlazados.AsigAnalisis18 : AnalisisEenabled = gEAnalisisE18
                Case eAnalisisEnlazados.AsigAnalisis19 : AnalisisEenabled = gEAnalisisE19
                Case eAnalisisEnlazados.AsigAnalisis20 : AnalisisEenabled = gEAnalisisE20
                Case eAnalisisEnlazados.AsigAnalisis21 : AnalisisEenabled = gEAnalisisE21
                Case eAnalisisEnlazados.AsigAnalisis22 : AnalisisEenabled = gEAnalisisE22
                Case eAnalisisEnlazados.AsigAnalisis23 : AnalisisEenabled = gEAnalisisE23
                Case eAnalisisEnlazados.AsigAnalisis24 : AnalisisEenabled = gEAnalisisE24
                Case eAnalisisEnlazados.AsigAnalisis25 : AnalisisEenabled = gEAnalisisE25
                Case eAnalisisEnlazados.AsigAnalisis26 : AnalisisEenabled = gEAnalisisE26
                Case eAnalisisEnlazados.AsigAnalisis27 : AnalisisEenabled = gEAnalisisE27
                Case eAnalisisEnlazados.AsigAnalisis28 : AnalisisEenabled = gEAnalisisE28
                Case eAnalisisEnlazados.AsigAnalisis29 : AnalisisEenabled = gEAnalisisE29
                Case eAnalisisEnlazados.AsigAnalisis30 : AnalisisEenabled = gEAnalisisE30
                ' The integer literal is compared with the enum's underlying Integer value, which
                ' is how slots beyond the named members are reached.
                Case 31 : AnalisisEenabled = gEAnalisisE31
                Case 32 : AnalisisEenabled = gEAnalisisE32
                Case 33 : AnalisisEenabled = gEAnalisisE33
                Case 34 : AnalisisEenabled = gEAnalisisE34
                Case 35 : AnalisisEenabled = gEAnalisisE35
                Case 36 : AnalisisEenabled = gEAnalisisE36
                Case 37 : AnalisisEenabled = gEAnalisisE37
                Case 38 : AnalisisEenabled = gEAnalisisE38
                Case 39 : AnalisisEenabled = gEAnalisisE39
                Case 40 : AnalisisEenabled = gEAnalisisE40
                Case 41 : AnalisisEenabled = gEAnalisisE41
                Case 42 : AnalisisEenabled = gEAnalisisE42
                Case 43 : AnalisisEenabled = gEAnalisisE43
                Case 44 : AnalisisEenabled = gEAnalisisE44
                Case 45 : AnalisisEenabled = gEAnalisisE45
                Case 46 : AnalisisEenabled = gEAnalisisE46
                Case 47 : AnalisisEenabled = gEAnalisisE47
                Case 48 : AnalisisEenabled = gEAnalisisE48
                Case 49 : AnalisisEenabled = gEAnalisisE49
                Case 50 : AnalisisEenabled = gEAnalisisE50
                Case 51 : AnalisisEenabled = gEAnalisisE51
                Case 52 : AnalisisEenabled = gEAnalisisE52
                Case 53 : AnalisisEenabled = gEAnalisisE53
                Case 54 : AnalisisEenabled = gEAnalisisE54
                Case 55 : AnalisisEenabled = gEAnalisisE55
                Case 56 : AnalisisEenabled = gEAnalisisE56
                Case 57 : AnalisisEenabled = gEAnalisisE57
                Case 58 : AnalisisEenabled = gEAnalisisE58
                Case 59 : AnalisisEenabled = gEAnalisisE59
                Case 60 : AnalisisEenabled = gEAnalisisE60
            End Select
        End Get
    End Property

End Class
