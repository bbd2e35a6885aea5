' Holds one row of the gen_tabcod table, keyed by empresa, tipo and codigo, with a description,
' six text fields and five numeric values. Load fills the fields from an open SqlDataReader and
' snapshots the editable ones, so RecordModified can later tell whether a caller changed anything.
' Create, Save and Delete each build a complete SQL statement with GetSqlInsert, GetSqlUpdate or
' GetSqlDelete, inlining every value as text, and pass it to the supplied SQL object's Write
' method. The key fields come only from the four-argument constructor or from Load, since no
' public setter exists for empresa or tipo.
Imports DraviFen.AccesoDatos
Imports System.Data.SqlClient
Imports System.Globalization

Public Class TGenTabCodD

    Private gStrConexion As String
    ''' <summary>
    ''' gEmpresa, gTipo and gCodigo together form the row key used in the delete and update WHERE
    ''' clauses and in the insert.
    ''' </summary>
    Private gEmpresa As String
    Private gTipo As String
    Private gCodigo As String
    Private gDescripcion As String
    Private gTexto As String
    Private gTexto1 As String
    Private gTexto2 As String
    Private gTexto3 As String
    Private gTexto4 As String
    Private gTexto5 As String
    Private gValor1 As Double
    Private gValor2 As Double
    Private gValor3 As Double
    Private gValor4 As Double
    Private gValor5 As Double

    'Save fields
    Private gSave_Descripcion As String
    Private gSave_Texto As String
    Private gSave_Texto1 As String
    Private gSave_Texto2 As String
    Private gSave_Texto3 As String
    Private gSave_Texto4 As String
    Private gSave_Texto5 As String
    Private gSave_Valor1 As Double
    Private gSave_Valor2 As Double
    Private gSave_Valor3 As Double
    Private gSave_Valor4 As Double
    Private gSave_Valor5 As Double
    ''' <summary>
    ''' Becomes True only inside Load; a freshly constructed object reports False.
    ''' </summary>
    Private gRecordFound As Boolean

    ''' <summary>
    ''' Selector for the default TextValue indexer; members start at 1 and follow the column order
    ''' of the insert statement, except that nemotecnico has no member.
    ''' </summary>
    Public Enum Cols
        Empresa = 1
        Tipo = 2
        Codigo = 3
        Descripcion = 4
        Texto = 5
        Texto1 = 6
        Texto2 = 7
        Texto3 = 8
        Texto4 = 9
        Texto5 = 10
        Valor1 = 11
        Valor2 = 12
        Valor3 = 13
        Valor4 = 14
        Valor5 = 15
    End Enum

    ''' <summary>
    ''' Reads a field as text by Cols member, with the Valor columns converted from Double to String
    ''' on return. Empresa, Tipo and any unlisted value fall to Case Else, which returns 0 converted
    ''' to the string "0", not the key value.
    ''' </summary>
    Default Public ReadOnly Property TextValue(ByVal Columna As Cols) As String
        Get
            Select Case Columna
                Case Cols.Codigo : Return gCodigo
                Case Cols.Descripcion : Return gDescripcion
                Case Cols.Texto : Return gTexto
                Case Cols.Texto1 : Return gTexto1
                Case Cols.Texto2 : Return gTexto2
                Case Cols.Texto3 : Return gTexto3
                Case Cols.Texto4 : Return gTexto4
                Case Cols.Texto5 : Return gTexto5
                Case Cols.Valor1 : Return gValor1
                Case Cols.Valor2 : Return gValor2
                Case Cols.Valor3 : Return gValor3
                Case Cols.Valor4 : Return gValor4
                Case Cols.Valor5 : Return gValor5
                Case Else : Return 0
            End Select
        End Get
    End Property

    Public Property Codigo() As String
        Get
            Return gCodigo
        End Get
        Set(ByVal Value As String)
            gCodigo = Value
        End Set
    End Property

    Public Property Descripcion() As String
        Get
            Return gDescripcion
        End Get
        Set(ByVal Value As String)
            gDescripcion = Value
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

    Public Property Texto1() As String
        Get
            Return gTexto1
        End Get
        Set(ByVal Value As String)
            gTexto1 = Value
        End Set
    End Property

    Public Property Texto2() As String
        Get
            Return gTexto2
        End Get
        Set(ByVal Value As String)
            gTexto2 = Value
        End Set
    End Property

    Public Property Texto3() As String
        Get
            Return gTexto3
        End Get
        Set(ByVal Value As String)
            gTexto3 = Value
        End Set
    End Property

    Public Property Texto4() As String
        Get
            Return gTexto4
        End Get
        Set(ByVal Value As String)
            gTexto4 = Value
        End Set
    End Property

    Public Property Texto5() As String
        Get
            Return gTexto5
        End Get
        Set(ByVal Value As String)
            gTexto5 = Value
        End Set
    End Property

    Public Property Valor1() As Double
        Get
            Return gValor1
        End Get
        Set(ByVal Value As Double)
            gValor1 = Value
        End Set
    End Property

    Public Property Valor2() As Double
        Get
            Return gValor2
        End Get
        Set(ByVal Value As Double)
            gValor2 = Value
        End Set
    End Property

    Public Property Valor3() As Double
        Get
            Return gValor3
        End Get
        Set(ByVal Value As Double)
            gValor3 = Value
        End Set
    End Property

    Public Property Valor4() As Double
        Get
            Return gValor4
        End Get
        Set(ByVal Value As Double)
            gValor4 = Value
        End Set
    End Property

    Public Property Valor5() As Double
        Get
            Return gValor5
        End Get
        Set(ByVal Value As Double)
            gValor5 = Value
        End Set
    End Property

    Public ReadOnly Property RecordFound() As Boolean
        Get
            Return (gRecordFound)
        End Get
    End Property

    ''' <summary>
    ''' Leaves every string field Nothing and every number 0.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Sets the key and clears all data fields to "" and 0, so a row inserted without further
    ''' assignments writes empty texts and zeros.
    ''' </summary>
    Public Sub New(ByVal Empresa As String, ByVal StrConexion As String, ByVal Tipo As String, ByVal Codigo As String)
        gEmpresa = Empresa
        gStrConexion = StrConexion
        gTipo = Tipo
        gCodigo = Codigo
        gDescripcion = ""
        gTexto = ""
        gTexto1 = ""
        gTexto2 = ""
        gTexto3 = ""
        gTexto4 = ""
        gTexto5 = ""
        gValor1 = 0
        gValor2 = 0
        gValor3 = 0
        gValor4 = 0
        gValor5 = 0
    End Sub

    ''' <summary>
    ''' Runs the insert built from the current fields through oSql.Write and returns its SQL.Results
    ''' value as Int64; lRow is handed to Write, but its value is not read here.
    ''' </summary>
    Public Function Create(ByVal oSql As SQL) As Int64
        Try
            Dim lResult As SQL.Results
            Dim lRow As Int64
            Dim lsql As String

            lsql = GetSqlInsert()
            lResult = oSql.Write(lsql, lRow)
            Return lResult


        Catch ex As Exception
            ' Any failure from building or writing the statement reaches the caller.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Removes the row matching the key fields as they stand now; if Codigo was changed after Load,
    ''' the delete targets the new code.
    ''' </summary>
    Public Function Delete(ByVal oSql As SQL) As Int64
        Try
            Dim lResult As SQL.Results
            Dim lRow As Int64
            Dim lsql As String

            lsql = GetSqlDelete()
            lResult = oSql.Write(lsql, lRow)
            Return lResult


        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Private Shared Function SqlText(ByVal Value As String) As String
        ' Nothing is returned unchanged, and String.Replace treats a Nothing replacement as
        ' removal, so a Nothing field leaves an empty literal '' in the statement. Example: O'Neil
        ' becomes O''Neil and is written as 'O''Neil'.
        If Value Is Nothing Then Return Value
        ' Only quotes are escaped. Backslashes in values are kept as they are, because the
        ' line-break replacement runs on the template before values are substituted.
        Return Value.Replace("'", "''")
    End Function

    Public Function GetSqlDelete() As String
        Dim lsql As String

        ' Only the key columns are tested, so every row sharing this empresa, tipo and codigo is
        ' deleted.
        lsql = "delete from gen_tabcod where empresa='$EMPRESA$' and tipo='$TIPO$' and codigo='$CODIGO$'"

        lsql = lsql.Replace("$EMPRESA$", SqlText(gEmpresa))
        lsql = lsql.Replace("$TIPO$", SqlText(gTipo))
        lsql = lsql.Replace("$CODIGO$", SqlText(gCodigo))

        Return lsql
    End Function

    Public Function GetSqlInsert() As String
        Dim lsql As String
        ' Each backslash in the template marks a line break and is swapped for vbNewLine
        ' before any value is substituted. The closing $ on each token keeps $TEXTO$ from matching inside $TEXTO1$.
        lsql = "insert into Gen_TabCod (empresa,tipo,codigo,nemotecnico,descripcion,texto,texto1,texto2,texto3,\texto4,texto5,valor1,valor2,valor3,valor4,valor5) \values ('$EMPRESA$','$TIPO$','$CODIGO$','$NEMOTECNICO$','$DESCRIPCION$','$TEXTO$','$TEXTO1$',\'$TEXTO2$','$TEXTO3$','$TEXTO4$','$TEXTO5$',$VALOR1$,$VALOR2$,$VALOR3$,\$VALOR4$,$VALOR5$)"
        lsql = lsql.Replace("\", vbNewLine)

        lsql = lsql.Replace("$EMPRESA$", SqlText(gEmpresa))
        lsql = lsql.Replace("$TIPO$", SqlText(gTipo))
        lsql = lsql.Replace("$CODIGO$", SqlText(gCodigo))
        ' nemotecnico receives the same value as codigo; the class keeps no separate field for it.
        lsql = lsql.Replace("$NEMOTECNICO$", SqlText(gCodigo))
        ' Reads through the public properties, which return the same fields that GetSqlUpdate uses
        ' directly.
        lsql = lsql.Replace("$DESCRIPCION$", SqlText(Descripcion))
        lsql = lsql.Replace("$TEXTO$", SqlText(Texto))
        lsql = lsql.Replace("$TEXTO1$", SqlText(Texto1))
        lsql = lsql.Replace("$TEXTO2$", SqlText(Texto2))
        lsql = lsql.Replace("$TEXTO3$", SqlText(Texto3))
        lsql = lsql.Replace("$TEXTO4$", SqlText(Texto4))
        lsql = lsql.Replace("$TEXTO5$", SqlText(Texto5))
        ' Numeric tokens sit unquoted in the template. The Double is converted to text
        ' with the invariant culture as it is passed to Replace.
        lsql = lsql.Replace("$VALOR1$", Valor1.ToString(CultureInfo.InvariantCulture))
        ' Example: with Valor2 = 1234.5 the text is 1234.5 in every culture, whereas a culture
        ' with a comma decimal separator would give 1234,5, which in this unquoted position would
        ' read as two separate values.
        lsql = lsql.Replace("$VALOR2$", Valor2.ToString(CultureInfo.InvariantCulture))
        lsql = lsql.Replace("$VALOR3$", Valor3.ToString(CultureInfo.InvariantCulture))
        lsql = lsql.Replace("$VALOR4$", Valor4.ToString(CultureInfo.InvariantCulture))
        lsql = lsql.Replace("$VALOR5$", Valor5.ToString(CultureInfo.InvariantCulture))
        Return lsql

    End Function

    Public Function GetSqlUpdate() As String
        Dim lsql As String

        ' Only the description, text and numeric columns are set; the key fields appear only in
        ' the WHERE clause, and nemotecnico is not touched.
        lsql = "Update Gen_TabCod set descripcion='$DESCRIPCION$',Texto='$TEXTO$',Texto1='$TEXTO1$',\Texto2='$TEXTO2$',Texto3='$TEXTO3$',Texto4='$TEXTO4$',Texto5='$TEXTO5$',\valor1=$VALOR1$,valor2=$VALOR2$,valor3=$VALOR3$,valor4=$VALOR4$,valor5=$VALOR5$ \where empresa='$EMPRESA$' and tipo='$TIPO$' and codigo='$CODIGO$' "
        ' Same backslash-to-line-break convention as the insert template, applied before values
        ' are substituted.
        lsql = lsql.Replace("\", vbNewLine)

        lsql = lsql.Replace("$EMPRESA$", SqlText(gEmpresa))
        lsql = lsql.Replace("$TIPO$", SqlText(gTipo))
        lsql = lsql.Replace("$CODIGO$", SqlText(gCodigo))

        lsql = lsql.Replace("$DESCRIPCION$", SqlText(gDescripcion))
        lsql = lsql.Replace("$TEXTO$", SqlText(gTexto))
        lsql = lsql.Replace("$TEXTO1$", SqlText(gTexto1))
        lsql = lsql.Replace("$TEXTO2$", SqlText(gTexto2))
        lsql = lsql.Replace("$TEXTO3$", SqlText(gTexto3))
        lsql = lsql.Replace("$TEXTO4$", SqlText(gTexto4))
        lsql = lsql.Replace("$TEXTO5$", SqlText(gTexto5))
        lsql = lsql.Replace("$VALOR1$", gValor1.ToString(CultureInfo.InvariantCulture))
        lsql = lsql.Replace("$VALOR2$", gValor2.ToString(CultureInfo.InvariantCulture))
        lsql = lsql.Replace("$VALOR3$", gValor3.ToString(CultureInfo.InvariantCulture))
        lsql = lsql.Replace("$VALOR4$", gValor4.ToString(CultureInfo.InvariantCulture))
        lsql = lsql.Replace("$VALOR5$", gValor5.ToString(CultureInfo.InvariantCulture))
        Return lsql

    End Function

    ''' <summary>
    ''' Expects the reader to be positioned on a row already; a column name absent from the result
    ''' set makes the reader's indexer throw before any snapshot is taken.
    ''' </summary>
    Public Sub Load(ByVal oDataReader As SqlDataReader)
        gRecordFound = True

        gEmpresa = Sql2Vb(oDataReader("empresa"), vbString)
        gTipo = Sql2Vb(oDataReader("tipo"), vbString)
        gCodigo = Sql2Vb(oDataReader("codigo"), vbString)
        gDescripcion = Sql2Vb(oDataReader("descripcion"), vbString)
        gTexto = Sql2Vb(oDataReader("texto"), vbString)
        gTexto1 = Sql2Vb(oDataReader("texto1"), vbString)
        gTexto2 = Sql2Vb(oDataReader("texto2"), vbString)
        gTexto3 = Sql2Vb(oDataReader("texto3"), vbString)
        gTexto4 = Sql2Vb(oDataReader("texto4"), vbString)
        gTexto5 = Sql2Vb(oDataReader("texto5"), vbString)
        gValor1 = Sql2Vb(oDataReader("valor1"), vbDouble)
        gValor2 = Sql2Vb(oDataReader("valor2"), vbDouble)
        gValor3 = Sql2Vb(oDataReader("valor3"), vbDouble)
        gValor4 = Sql2Vb(oDataReader("valor4"), vbDouble)
        gValor5 = Sql2Vb(oDataReader("valor5"), vbDouble)

        ' The snapshot covers only the non-key fields, so changing Codigo alone does not make
        ' RecordModified return True.
        gSave_Descripcion = gDescripcion
        gSave_Texto = gTexto
        gSave_Texto1 = gTexto1
        gSave_Texto2 = gTexto2
        gSave_Texto3 = gTexto3
        gSave_Texto4 = gTexto4
        gSave_Texto5 = gTexto5
        gSave_Valor1 = gValor1
        gSave_Valor2 = gValor2
        gSave_Valor3 = gValor3
        gSave_Valor4 = gValor4
        gSave_Valor5 = gValor5

    End Sub

    ''' <summary>
    ''' Compares each editable field with its snapshot from Load. Without a prior Load the snapshots
    ''' are Nothing and 0, and since VB counts Nothing as equal to "", an unedited object from the
    ''' four-argument constructor reports False.
    ''' </summary>
    Public Function RecordModified() As Boolean
        If gDescripcion <> gSave_Descripcion Or _
            gTexto <> gSave_Texto Or _
            gTexto1 <> gSave_Texto1 Or _
            gTexto2 <> gSave_Texto2 Or _
            gTexto3 <> gSave_Texto3 Or _
            gTexto4 <> gSave_Texto4 Or _
            gTexto5 <> gSave_Texto5 Or _
            gValor1 <> gSave_Valor1 Or _
            gValor2 <> gSave_Valor2 Or _
            gValor3 <> gSave_Valor3 Or _
            gValor4 <> gSave_Valor4 Or _
            gValor5 <> gSave_Valor5 Then
            ' A single difference is enough; when none is found, control reaches End Function and
            ' the Boolean default False is returned.
            Return True
        Else

        End If


    End Function

    ''' <summary>
    ''' True only when all three key fields are empty; VB string comparison counts Nothing as "", so
    ''' an object from the parameterless constructor qualifies.
    ''' </summary>
    Public Function RecordNull() As Boolean
        Dim lResult As Boolean

        lResult = gEmpresa = "" And _
                    gTipo = "" And _
                    gCodigo = ""

        Return lResult
    End Function

    ''' <summary>
    ''' Writes the current values over the row identified by the key through GetSqlUpdate; the
    ''' snapshot is not refreshed, so RecordModified still compares against the values read by Load.
    ''' </summary>
    Public Function Save(ByVal oSql As SQL) As Int64
        Try
            Dim lResult As SQL.Results
            Dim lRow As Int64
            Dim lsql As String

            lsql = GetSqlUpdate()
            lResult = oSql.Write(lsql, lRow)
            Return lResult


        Catch ex As Exception
            Throw ex
        End Try
    End Function
End Class
