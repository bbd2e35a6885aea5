' Models one table of a catalog. It keeps the table's fields in a collection keyed by name, the
' tables it names as parents, and destination and template settings used when building SQL.
' Callers fill it with SetProps, AddCampo and AddTablaPadre, and must call SetParent and
' SetSqlTemplate before the methods that read those objects. A table defined as an alias of
' another copies that table's fields and parents through SetCamposOrigenAlias and
' SetTablasPadreOrigenAlias. Relation checks such as GetTablasRel, EsTablaPadre and FoundAllCampos
' feed GetLogicExpr, which joins equality terms for fields shared with related tables into one
' condition string.
Imports elvavelUtils

Public Class cTable
    ''' <summary>
    ''' Fields keyed by their Nombre. VB Collection keys compare without regard to case, so adding
    ''' two fields whose names differ only in case raises an error.
    ''' </summary>
    Private _ocollCampos As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection
    Private _oParent As Object = Nothing
    ''' <summary>
    ''' Parent tables keyed by table Nombre. EsTablaPadre and ExisteEn test membership by that key.
    ''' </summary>
    Private _oCollTablasPadre As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection
    Private _NombreTablaDestino As String = ""
    Private _CorrelativoDest As String = ""
    Private _oSqlTemplate As Object = Nothing
    Private _oListTablasDestino As ArrayList = New ArrayList
    ''' <summary>
    ''' Holds only the value passed to the most recent AddCampo call, because every call overwrites
    ''' it, even with an empty string.
    ''' </summary>
    Private _sCampoDiscAutoenlace As String = ""
    Private _TablaOrigenAlias As String = ""
    Private _Area As String = ""

    Public Nombre As String = ""
    Public sAlias As String = ""
#Region "PROPIEDADES PUBLICAS"
    ''' <summary>
    ''' Gives the alias when one is set, else the table name. For example, Nombre "CLIENTES" with
    ''' sAlias "C" gives "C", and an empty alias gives "CLIENTES".
    ''' </summary>
    Public ReadOnly Property NombreCualificador() As String
        Get
            NombreCualificador = IIf(sAlias.Length = 0, Nombre, sAlias)
        End Get
    End Property
    Public ReadOnly Property NombreTablaDestino() As String
        Get
            NombreTablaDestino = _NombreTablaDestino
        End Get
    End Property

    Public ReadOnly Property CorrelativoDest() As String
        Get
            CorrelativoDest = _CorrelativoDest
        End Get
    End Property

    Public ReadOnly Property oSqlTemplate() As Object
        Get
            oSqlTemplate = _oSqlTemplate
        End Get
    End Property
    Public ReadOnly Property CampoDiscAutoenlace() As String
        Get
            CampoDiscAutoenlace = _sCampoDiscAutoenlace
        End Get
    End Property

    Public ReadOnly Property TablaOrigenAlias() As String
        Get
            TablaOrigenAlias = _TablaOrigenAlias
        End Get
    End Property

    ''' <summary>
    ''' Drops everything up to and including the first colon, so "X:CLIENTES" gives "CLIENTES". A
    ''' name without a colon is returned unchanged.
    ''' </summary>
    Public ReadOnly Property NombreFisico() As String
        Get
            Dim iPos As Integer
            iPos = Nombre.IndexOf(":")
            If iPos >= 0 Then
                NombreFisico = Nombre.Substring(iPos + 1)
            Else
                NombreFisico = Nombre
            End If
        End Get
    End Property
    Public ReadOnly Property Area() As String
        Get
            Area = _Area
        End Get
    End Property
#End Region
#Region "METODOS PUBLICOS"
    ''' <summary>
    ''' Returns the live collection, so callers that add or remove items change this table.
    ''' </summary>
    Public Function GetCollCampos() As Microsoft.VisualBasic.Collection
        GetCollCampos = _ocollCampos
    End Function
    Public Function GetCollTablasPadre() As Microsoft.VisualBasic.Collection
        GetCollTablasPadre = _oCollTablasPadre
    End Function
    Public Function SetSqlTemplate(ByVal oSqlTemplateCalcDestino As Object) As Boolean
        Dim bGet As Boolean = True
        _oSqlTemplate = oSqlTemplateCalcDestino
        SetSqlTemplate = bGet
    End Function


    ''' <summary>
    ''' Skips a name that is already present; ArrayList.IndexOf uses Equals, so the match is
    ''' case-sensitive.
    ''' </summary>
    Public Function AddListTablaDestino(ByVal sNombre As String) As Boolean
        Dim bGet As Boolean = True
        If _oListTablasDestino.IndexOf(sNombre) < 0 Then
            _oListTablasDestino.Add(sNombre)
        End If
        AddListTablaDestino = bGet
    End Function
    Public Function GetListTablasDestino() As ArrayList
        Dim alResp As ArrayList = Nothing
        alResp = _oListTablasDestino
        GetListTablasDestino = alResp
    End Function

    ''' <summary>
    ''' Appends the local-key fields without clearing the list first, so repeated calls with the
    ''' same list pile up duplicates. A Nothing list is created and handed back through ByRef.
    ''' </summary>
    Public Function GetLlaveLocal(ByRef aLlaveLocal As ArrayList) As Boolean
        Dim bGet As Boolean = True
        Dim oCampo As cCampo

        If aLlaveLocal Is Nothing Then
            aLlaveLocal = New ArrayList
        End If
        For Each oCampo In _ocollCampos
            If oCampo.EnLlaveLocal Then

                aLlaveLocal.Add(oCampo)

            End If
        Next

        GetLlaveLocal = bGet
    End Function
    ''' <summary>
    ''' Unlike GetLlaveLocal, clears the list before filling it, so the result holds only this
    ''' table's foreign-key fields.
    ''' </summary>
    Public Function GetLlaveForanea(ByRef aLlaveForanea As ArrayList) As Boolean
        Dim bGet As Boolean = True
        Dim oCampo As cCampo

        If aLlaveForanea Is Nothing Then
            aLlaveForanea = New ArrayList
        End If

        If aLlaveForanea.Count > 0 Then
            aLlaveForanea.Clear()
        End If

        For Each oCampo In _ocollCampos
            If oCampo.EnLlaveForanea Then

                aLlaveForanea.Add(oCampo)

            End If
        Next

        GetLlaveForanea = bGet
    End Function

    ''' <summary>
    ''' For an alias table, adds every field of the origin table named by TablaOrigenAlias. The same
    ''' field objects are added here, and AddCampo's SetParent call points each one at this table.
    ''' Returns True at once when there is no origin alias.
    ''' </summary>
    Public Function SetCamposOrigenAlias(ByVal colTablas As Microsoft.VisualBasic.Collection) As Boolean
        Dim oColl As Microsoft.VisualBasic.Collection
        Dim oTabla As cTable
        Dim bGet As Boolean = True
        Dim oCampo As cCampo

        If _TablaOrigenAlias.Length = 0 Then
            Return bGet
        End If

        ' With no catalog given, the table list comes from the template, so SetSqlTemplate must
        ' have been called first.
        If colTablas Is Nothing Then
            oSqlTemplate.GetCollTablasCatalogo(colTablas)
        End If

        ' Raises an error if the origin table is not in the collection. A field name that already
        ' exists here also raises an error when added.
        oTabla = colTablas(TablaOrigenAlias)
        oColl = oTabla.GetCollCampos()
        For Each oCampo In oColl
            AddCampo(oCampo, "", False, "", False, "", "", False, False, 0, "", 0)
        Next

        SetCamposOrigenAlias = bGet
    End Function

    ''' <summary>
    ''' Follows the same steps as SetCamposOrigenAlias but copies the origin table's parents.
    ''' AddTablaPadre raises an error if a parent name is already registered.
    ''' </summary>
    Public Function SetTablasPadreOrigenAlias(ByVal colTablas As Microsoft.VisualBasic.Collection) As Boolean
        Dim oColl As Microsoft.VisualBasic.Collection
        Dim oTabla As cTable
        Dim bGet As Boolean = True
        Dim oTablaPadre As cTable

        If _TablaOrigenAlias.Length = 0 Then
            Return bGet
        End If

        If colTablas Is Nothing Then
            oSqlTemplate.GetCollTablasCatalogo(colTablas)
        End If

        oTabla = colTablas(TablaOrigenAlias)
        oColl = oTabla.GetCollTablasPadre()
        For Each oTablaPadre In oColl
            AddTablaPadre(oTablaPadre)
        Next

        SetTablasPadreOrigenAlias = bGet
    End Function

    ''' <summary>
    ''' Collects the tables in the given collection that list this table among their parents. It
    ''' appends to the list without clearing it.
    ''' </summary>
    Public Function GetListTablasPadresDe(ByVal oColTablas As Microsoft.VisualBasic.Collection, ByRef ListaTablasAdic As ArrayList, Optional ByVal bSelf As Boolean = False) As Boolean
        Dim oTabla As cTable
        Dim bGet As Boolean = True

        If ListaTablasAdic Is Nothing Then
            ListaTablasAdic = New ArrayList
        End If

        For Each oTabla In oColTablas
            ' And binds tighter than Or, so this reads EsTablaPadre(Me) Or (bSelf And same name).
            ' With bSelf True, this table is also included when it appears in the collection.
            If oTabla.EsTablaPadre(Me) Or bSelf And Nombre = oTabla.Nombre Then
                ListaTablasAdic.Add(oTabla)
            End If
        Next

        GetListTablasPadresDe = bGet
    End Function

    ''' <summary>
    ''' Appends every field that is in the local or the foreign key, once each even when it is in
    ''' both. The collection is not cleared.
    ''' </summary>
    Public Function GetCollLlave(ByRef colLlave As Microsoft.VisualBasic.Collection) As Boolean
        Dim oCampo As cCampo
        Dim bGet As Boolean = True

        If colLlave Is Nothing Then
            colLlave = New Microsoft.VisualBasic.Collection
        End If

        For Each oCampo In _ocollCampos
            If oCampo.EnLlaveForanea Or oCampo.EnLlaveLocal Then
                colLlave.Add(oCampo)
            End If
        Next

        GetCollLlave = bGet
    End Function

    ''' <summary>
    ''' Appends the fields flagged EsAdicional to the given collection, or to a new one.
    ''' </summary>
    Public Function GetCollCampoAdicionales(ByRef oColl As Microsoft.VisualBasic.Collection) As Boolean
        Dim oCampo As cCampo
        Dim bGet As Boolean = True

        If oColl Is Nothing Then
            oColl = New Microsoft.VisualBasic.Collection
        End If

        For Each oCampo In _ocollCampos
            If oCampo.EsAdicional Then
                oColl.Add(oCampo)
            End If
        Next

        GetCollCampoAdicionales = bGet
    End Function

    Public Sub SetTablaDestino(ByVal sTablaDestino As String)
        _NombreTablaDestino = sTablaDestino
    End Sub

    ''' <summary>
    ''' Rebuilds the list with those tables in the parent object's CollTablas that this table lists
    ''' as parents, skipping this table itself. SetParent must have been called first.
    ''' </summary>
    Public Function GetTablasRel(ByRef aTablas As ArrayList, ByVal aCampos As ArrayList, Optional ByVal oCollRestric As Microsoft.VisualBasic.Collection = Nothing) As Boolean
        Dim bAdd As Boolean
        Dim oColTablas As Microsoft.VisualBasic.Collection
        Dim oTabla As cTable
        Dim bGet As Boolean = True
        Dim sTablaOrigen As String

        If aTablas Is Nothing Then
            aTablas = New ArrayList
        Else
            aTablas.Clear()
        End If

        oColTablas = _oParent.CollTablas
        sTablaOrigen = ""
        For Each oTabla In oColTablas
            bAdd = True
            sTablaOrigen = TablaOrigenAlias
            ' A restriction collection lets a table through when either that table or this table's
            ' origin alias is a key in it. For example, a restriction holding "PEDIDOS" with
            ' origin alias "PEDIDOS" lets every parent through.
            If Not oCollRestric Is Nothing Then
                bAdd = ExisteEn(oTabla, oCollRestric) Or ExisteEn(sTablaOrigen, oCollRestric)
            End If
            If EsTablaPadre(oTabla) And bAdd And Not Nombre = oTabla.Nombre Then
                aTablas.Add(oTabla)
            End If
        Next

        GetTablasRel = bGet
    End Function

    ''' <summary>
    ''' True when a table with the same Nombre is registered as a parent. The match is by key, not
    ''' by object identity.
    ''' </summary>
    Public Function EsTablaPadre(ByVal oTabla As cTable) As Boolean
        Dim bGet As Boolean = ExisteEn(oTabla, _oCollTablasPadre)
        EsTablaPadre = bGet
    End Function

    ''' <summary>
    ''' Tests membership by indexing the collection and catching the error raised for a missing key.
    ''' A Nothing or empty name gives False, and a Nothing collection also lands in the catch and
    ''' gives False.
    ''' </summary>
    Public Function ExisteEn(ByVal sTabla As String, ByVal oColl As Microsoft.VisualBasic.Collection) As Boolean
        Dim bGet As Boolean = True
        Dim oTabla As cTable

        If sTabla Is Nothing Then
            Return False
        End If
        If sTabla.Length = 0 Then
            Return False
        End If

        Try
            oTabla = oColl(sTabla)
        Catch ex As Exception
            bGet = False
        End Try

        ExisteEn = bGet
    End Function

    Public Function ExisteEn(ByVal oTabla As cTable, ByVal oColl As Microsoft.VisualBasic.Collection) As Boolean
        Dim bGet As Boolean = True

        If oTabla Is Nothing Then
            Return False
        End If

        Try
            Dim oTablaColl As cTable = oColl(oTabla.Nombre)
        Catch ex As Exception
            bGet = False
        End Try

        ExisteEn = bGet
    End Function

    ''' <summary>
    ''' Keyed by Nombre, so registering a second table with the same name raises an error.
    ''' </summary>
    Public Function AddTablaPadre(ByVal oTable As cTable) As Boolean
        Dim bGet As Boolean = True
        _oCollTablasPadre.Add(oTable, oTable.Nombre)
        AddTablaPadre = bGet
    End Function

    Public Function RemoveTablaPadre(ByVal oTable As cTable) As Boolean
        Dim bGet As Boolean = True
        If _oCollTablasPadre.Contains(oTable.Nombre) Then
            _oCollTablasPadre.Remove(oTable.Nombre)
        End If
        RemoveTablaPadre = bGet
    End Function

    ''' <summary>
    ''' Removes from the last index down so the 1-based indexes stay valid while the collection
    ''' shrinks.
    ''' </summary>
    Public Function ClearTablaPadre() As Boolean
        Dim bGet As Boolean = True
        With _oCollTablasPadre
            Do While .Count > 0
                .Remove(.Count)
            Loop
        End With
        ClearTablaPadre = bGet
    End Function

    ''' <summary>
    ''' Builds a condition of "left=right" terms joined by the connector; two matches with "And"
    ''' give "a=b And c=d". Each field is indexed once with this table's sAlias and once with the
    ''' related table's qualifier name. A term is written when the related table has a field of that
    ''' name, the two results differ, and the alias-indexed result is not in the exception
    ''' collection.
    ''' </summary>
    Public Function GetLogicExpr(ByRef aTablas As ArrayList, ByVal aCampos As ArrayList, Optional ByVal sConector As String = "And", Optional ByVal oTblOrigenAlias As cTable = Nothing, Optional ByVal oCollCamposExcept As Microsoft.VisualBasic.Collection = Nothing) As String
        Dim bNoEnLlaveLocal As Boolean
        Dim oCampo As cCampo
        Dim bAdd As Boolean
        Dim oTabla As cTable
        Dim sExpr As String = ""
        Dim sLogic As String = ""
        Dim sNombreCualif As String
        Dim aLlaveLocal As ArrayList

        For Each oTabla In aTablas
            For Each oCampo In aCampos
                bAdd = True
                sNombreCualif = oTabla.NombreCualificador
                If FindCampoNombreCualif(oCampo(sAlias), oCollCamposExcept) Then
                    bAdd = False
                End If
                If bAdd And (oTabla.GetCampo(oCampo.Nombre) And Not oCampo(sAlias) = oCampo(sNombreCualif)) Then
                    sLogic = sLogic & IIf(sLogic.Length = 0, "", " " & sConector & " ") & oCampo(sAlias) & "=" & oCampo(sNombreCualif)
                End If
            Next
        Next

        ' Handles the origin-alias table separately. Here the field must exist in this table
        ' instead, and fields in this table's local key (names compared without regard to case)
        ' are left out.
        If Not oTblOrigenAlias Is Nothing Then
            aLlaveLocal = New ArrayList
            GetLlaveLocal(aLlaveLocal)
            oTabla = oTblOrigenAlias
            For Each oCampo In aCampos
                sNombreCualif = oTabla.NombreCualificador
                bAdd = True
                If FindCampoNombreCualif(oCampo(sAlias), oCollCamposExcept) Then
                    bAdd = False
                End If
                bNoEnLlaveLocal = True
                If aLlaveLocal.Count > 0 Then
                    For Each oCampoLlave As cCampo In aLlaveLocal
                        If String.Compare(oCampoLlave.Nombre, oCampo.Nombre, True) = 0 Then
                            bNoEnLlaveLocal = False
                        End If
                    Next
                End If
                If bAdd And (GetCampo(oCampo.Nombre) And Not oCampo(sAlias) = oCampo(sNombreCualif) And bNoEnLlaveLocal) Then
                    sLogic = sLogic & IIf(sLogic.Length = 0, "", " " & sConector & " ") & oCampo(sAlias) & "=" & oCampo(sNombreCualif)
                End If
            Next
        End If

        sExpr = sLogic
        GetLogicExpr = sExpr
    End Function

    ''' <summary>
    ''' Tries the name as a key first. On a missing key it scans the collection, comparing each
    ''' field indexed with this table's sAlias. A Nothing collection gives False.
    ''' </summary>
    Public Function FindCampoNombreCualif(ByVal sNombreAliasCualif As String, ByVal oCollCampos As Microsoft.VisualBasic.Collection) As Boolean
        Dim oCampo As cCampo
        Dim bFound As Boolean = False

        Try
            oCampo = oCollCampos(sNombreAliasCualif)
            bFound = True
        Catch ex As Exception
            bFound = False
            If Not oCollCampos Is Nothing Then
                For Each oCampo In oCollCampos
                    If oCampo(sAlias) = sNombreAliasCualif Then
                        bFound = True
                        Exit For
                    End If
                Next
            End If
        End Try

        FindCampoNombreCualif = bFound
    End Function

    ''' <summary>
    ''' True only when every given field is found here and pairs compatibly. If both fields are in
    ''' the local key, it fails. If this table's field is not a local key, it must be a foreign key
    ''' and the given field must be in either key. An empty list gives True.
    ''' </summary>
    Public Function FoundAllCampos(ByVal aCampos As ArrayList) As Boolean
        Dim oCampoTabla As cCampo = Nothing
        Dim bFound As Boolean
        Dim oCampo As cCampo
        Dim bGet As Boolean = True

        For Each oCampo In aCampos
            bFound = GetCampo(oCampo.Nombre, oCampoTabla, False, "")
            If oCampoTabla Is Nothing Then
                Return False
            End If
            If oCampoTabla.EnLlaveLocal And oCampo.EnLlaveLocal Then
                Return False
            End If
            If Not oCampoTabla.EnLlaveLocal Then
                If Not bFound Or Not (oCampoTabla.EnLlaveForanea And (oCampo.EnLlaveForanea Or oCampo.EnLlaveLocal)) Then
                    Return False
                End If
            End If
        Next

        FoundAllCampos = bGet
    End Function

    Public Sub SetParent(ByVal oParent As Object)
        _oParent = oParent
    End Sub

    ''' <summary>
    ''' Alias, destination table and correlativo change only for non-empty values. Origin alias and
    ''' area are always replaced, so a call without them clears both.
    ''' </summary>
    Public Function SetProps(ByVal sNombre As String, Optional ByVal sAliasTabla As String = "", Optional ByVal sTablaDest As String = "", Optional ByVal sCorrelativoDest As String = "", Optional ByVal sTablaOrigenAlias As String = "", Optional ByVal strArea As String = "") As Boolean
        Dim bGet As Boolean = True

        Nombre = sNombre
        If sAliasTabla.Length > 0 Then
            sAlias = sAliasTabla
        End If
        If sTablaDest.Length > 0 Then
            _NombreTablaDestino = sTablaDest
        End If
        If sCorrelativoDest.Length > 0 Then
            _CorrelativoDest = sCorrelativoDest
        End If
        _TablaOrigenAlias = sTablaOrigenAlias
        _Area = strArea

        SetProps = bGet
    End Function

    ''' <summary>
    ''' Always creates a new field, because it passes Nothing to the cCampo overload.
    ''' </summary>
    Public Function AddCampo(ByVal sNombre As String, Optional ByVal EnLlave As Boolean = False, Optional ByVal sNombreTipo As String = "", Optional ByVal EnLlaveLocal As Boolean = False, Optional ByVal sDefTipo As String = "", Optional ByVal sCampoDiscAutoenlace As String = "", Optional ByVal blnIsVirtual As Boolean = False, Optional ByVal blnEsAdicional As Boolean = False, Optional ByVal iLargo As Integer = 0, Optional ByVal strEval As String = "", Optional ByVal iIdInterno As Integer = 0) As Boolean
        Dim oCampo As cCampo = Nothing
        Dim bGet As Boolean = True

        AddCampo(oCampo, sNombre, EnLlave, sNombreTipo, EnLlaveLocal, sDefTipo, sCampoDiscAutoenlace, blnIsVirtual, blnEsAdicional, iLargo, strEval, iIdInterno)

        AddCampo = bGet
    End Function

    Public Function AddCampo(ByVal oCampo As cCampo, Optional ByVal sNombre As String = "", Optional ByVal EnLlave As Boolean = False, Optional ByVal sNombreTipo As String = "", Optional ByVal EnLlaveLocal As Boolean = False, Optional ByVal sDefTipo As String = "", Optional ByVal sCampoDiscAutoenlace As String = "", Optional ByVal blnIsVirtual As Boolean = False, Optional ByVal blnEsAdicional As Boolean = False, Optional ByVal iLargo As Integer = 0, Optional ByVal strEval As String = "", Optional ByVal iIdInterno As Integer = 0) As Boolean
        Dim bGet As Boolean = True

        If oCampo Is Nothing Then
            oCampo = New cCampo
        End If

        With oCampo
            ' With no name given, as in SetCamposOrigenAlias, the field keeps its own properties
            ' and only its type definition and parent are set.
            If sNombre.Length > 0 Then
                .SetProps(sNombre, EnLlave, sNombreTipo, EnLlaveLocal, Nothing, blnEsAdicional, blnIsVirtual, iLargo, strEval, iIdInterno)
            End If
            .SetDefTipo(sDefTipo)
            .SetParent(Me)
        End With

        _sCampoDiscAutoenlace = sCampoDiscAutoenlace
        ' Keyed by the field's Nombre. A duplicate name raises an error and the field is not
        ' added.
        _ocollCampos.Add(oCampo, oCampo.Nombre)

        AddCampo = bGet
    End Function

    ''' <summary>
    ''' Clears the out parameter first, so a missing name returns False with Nothing rather than an
    ''' older value.
    ''' </summary>
    Public Function GetCampo(ByVal sNombre As String, ByRef oCampo As cCampo, Optional ByVal blnIsVirtual As Boolean = False, Optional ByVal sTablaRel As String = "") As Boolean
        Dim bGet As Boolean = True

        oCampo = Nothing
        Try
            oCampo = _ocollCampos(sNombre)
        Catch ex As Exception
            bGet = False
        End Try

        GetCampo = bGet
    End Function

    ''' <summary>
    ''' Only checks that the field exists; the found field is discarded.
    ''' </summary>
    Public Function GetCampo(ByVal sNombre As String) As Boolean
        Dim oCampo As cCampo = Nothing
        Dim bGet As Boolean = False

        bGet = GetCampo(sNombre, oCampo, False, "")

        GetCampo = bGet
    End Function

    ''' <summary>
    ''' Removes from the last index down, as in ClearTablaPadre.
    ''' </summary>
    Public Function ClearCampos() As Boolean
        Dim bGet As Boolean

        With _ocollCampos
            Do While .Count > 0
                .Remove(.Count)
            Loop
        End With

        ClearCampos = bGet
    End Function
#End Region
End Class
