' Keeps three collections of cTable objects: a general registry looked up by key or alias, the
' source tables and the destination tables. AddTablaFuente registers a source table, reusing the
' registry entry when one matches the name. AddTablaDestino builds and keys a new destination
' table. The remaining helpers merge, test, clear and list cCampo collections, and ErrorFound and
' Status carry the result of Init.
Option Explicit On
Public Class cSchemaManager
'System Variables
'----------------------------------------------------------------------
Private _Empresa As String = ""
Private _Usuario As String = ""
Private _oCollTablas As New Collection
Private _oCollTablasFuente As New Collection
Private _oCollTablasDestino As New Collection
''' <summary>
''' Kept as text: Boolean assignments are stored as "True" or "False", and ErrorFound converts the
''' text back when read.
''' </summary>
Private _ErrorFound As String = "False"
Private _Status As String = ""
'----------------------------------------------------------------------
Public ReadOnly Property ErrorFound() As Boolean
Get
    Return CType(_ErrorFound, Boolean)
End Get

End Property

Public ReadOnly Property Status() As String
Get
    Return _Status
End Get

End Property
Public Function CollTablas() As Collection
    Return _oCollTablas
End Function
Public Function CollTablasFuente() As Collection
    Return _oCollTablasFuente
End Function
Public Function CollTablasDestino() As Collection
    Return _oCollTablasDestino
End Function
''' <summary>
''' Empties the registry, source and destination collections in that order, then returns True.
''' </summary>
Public Function ClearCollections()
    Dim bRet As Boolean = True
    ClearTablas()
    ClearTablasFuente()
    ClearTablasDestino()
    Return bRet
End Function
Public Function Init(ByVal sFileName As String, Optional ByVal sEmpresa As String = "", Optional ByVal sUsuario As String = "") As Boolean
    ' Only stores the company and user and resets the error state; any exception is kept in Status
    ' with its full text.
    Dim bRet As Boolean = True
    _ErrorFound = False
    _Status = ""
    Try
        _Empresa = sEmpresa
        _Usuario = sUsuario

    Catch ex As Exception
        _ErrorFound = True
        _Status = "Ha ocurrido un error al inicializar el Objeto de tipo cSchemaManager: " & ex.ToString
    End Try
Return bRet
End Function
Public Function GetTabla(ByVal sNombre As String, ByRef oTabla As cTable) As Boolean
    Dim bRet As Boolean = True
    oTabla = Nothing
    'Primer intento, verificar contra la colección de elementos cargado por id
    Try
        ' The key lookup throws when sNombre is not a key, and that only sets bRet to False.
        oTabla = _oCollTablas.Item(sNombre)
    Catch ex As Exception
        bRet = False
    Finally
        'Se supone que no debería recorrerse toda la colección
        Dim oTablaAux As cTable
        ' The alias scan runs in Finally after every key lookup, so an alias match wins over a key
        ' match and also rescues a failed one.
        For Each oTablaAux In _oCollTablas
            If oTablaAux.sAlias = sNombre Then
                bRet = True
                oTabla = oTablaAux
                Exit For
            End If
        Next
    End Try
    Return bRet
End Function
Public Function ClearTablas() As Boolean
    Dim bRet As Boolean = True
    Dim iCon As Integer
    With _oCollTablas
        iCon = .Count
        Do While iCon > 0
            .Remove(iCon)
            iCon = .Count
        Loop
    End With
    Return bRet
End Function
Public Function ClearTablasDestino() As Boolean
    Dim bRet As Boolean = True
    With _oCollTablasDestino
        Do While .Count > 0
            .Remove(.Count)
        Loop
    End With
    Return bRet
End Function

''' <summary>
''' Items are merged by Nombre: a name already in the destination, or repeated within the source,
''' keeps its first entry.
''' </summary>
Public Function AddCamposToCollection(ByVal oCollCampos As Collection, ByRef oCollDestCampos As Collection) As Boolean
Dim bRet As Boolean = True
Dim oCampo As cCampo
For Each oCampo In oCollCampos
    If Not ExiteItem(oCampo.Nombre, oCollDestCampos) Then
        oCollDestCampos.Add(oCampo, oCampo.Nombre)
    End If
Next
Return bRet
End Function
Public Function ExiteItem(ByVal sKey As String, ByVal oColl As Collection) As Boolean
    Dim iCont As Object = False
    Dim oItem As Object
    Try
        If oColl Is Nothing Then Return False
        If oColl.Count = 0 Then Return False

        ' Presence is tested by indexing the key and catching the exception that a missing key
        ' raises.
        oItem = oColl(sKey)
        iCont = True

    Catch ex As Exception
            iCont = False
    End Try
    Return CType(iCont, Boolean)
End Function
''' <summary>
''' Empties the collection in place, so the caller's reference still points to it afterwards.
''' </summary>
Public Function ClearColl(ByRef oColl As Collection) As Boolean
    Dim bRet As Boolean = True
    Dim tempColl As Collection
    If Not oColl Is Nothing Then
    tempColl = oColl
    With tempColl
        Do While .Count > 0
            .Remove(.Count)
        Loop
    End With
    tempColl = Nothing
    End If
    Return bRet
End Function
Public Function AddTablaFuente(ByVal sNombre As String, Optional ByVal sTablaDestino As String = "") As Boolean
    Dim bRet As Boolean = True
    Dim oTabla As New cTable
    ' Builds a bare cTable for the name and defers to the object overload; it returns True whether
    ' or not the table was added.
    oTabla.SetProps(sNombre, "", sTablaDestino, "", "", "")
    AddTablaFuente(oTabla, sNombre, sTablaDestino)
    Return bRet
End Function
Public Function AddTablaFuente(ByVal oTabla As cTable, Optional ByVal sNombre As String = "", Optional ByVal sTablaDestino As String = "") As Boolean
    Dim bRet As Boolean = True
    Dim bExiste As Boolean
    ' The duplicate check looks up sNombre among the source keys only.
    bExiste = GetTablaFuente(sNombre)
    If Not bExiste Then
        ' The table registered under this key or alias, if any, is the one
        ' that gets added.
        Dim oTablaReg As cTable = Nothing
        If GetTabla(sNombre, oTablaReg) Then oTabla = oTablaReg
        ' The destination name is set on whichever table is kept, and the entry is keyed by that
        ' table's Nombre rather than by sNombre.
        oTabla.SetTablaDestino(sTablaDestino)
        _oCollTablasFuente.Add(oTabla, oTabla.Nombre)
    End If
    Return bRet
End Function
Public Function AddTablaDestino(ByVal sNombre As String, ByVal sCorrelativoDest As String, ByVal strArea As String) As cTable
    Dim oTabla As New cTable
    oTabla.SetProps(sNombre, "", "", sCorrelativoDest, "", strArea)
    ' Keyed by Nombre, so a second destination with the same name throws from Collection.Add.
    _oCollTablasDestino.Add(oTabla, oTabla.Nombre)
    Return oTabla
End Function
Public Function GetTablaFuente(ByVal sNombre As String, ByRef oTabla As cTable) As Boolean
    Dim bRet As Boolean = True
    oTabla = Nothing
    Try
        ' The lookup is by key only; a missing key returns False and leaves oTabla as Nothing.
        oTabla = _oCollTablasFuente.Item(sNombre)

    Catch ex As Exception
        bRet = False
    End Try
    Return bRet
End Function
Public Function GetTablaFuente(ByVal sNombre As String) As Boolean
    Dim oTabla As cTable
    Return GetTablaFuente(sNombre, oTabla)
End Function
Public Function ClearTablasFuente() As Boolean
    With _oCollTablasFuente
        Do While .Count > 0
            .Remove(.Count)
        Loop

    End With

End Function
Public Function GetLstCampos(ByVal oCollCampos As Collection, Optional ByVal sPref As String = "") As String
    Dim sRet As String = ""
    Dim oCampo As cCampo
    If oCollCampos Is Nothing Then Return sRet
    Dim sTmp As String = ""
    For Each oCampo In oCollCampos
        'Las columnas virtuales se excluyen de la lista
        If Not oCampo.IsVirtual Then
            ' Names are joined with commas and each gets sPref: fields A, B (virtual) and C with
            ' prefix "t." give "t.A,t.C".
            sTmp = sTmp & IIf(sTmp.Length > 0, ",", "") & sPref & oCampo.Nombre
        End If
    Next
    sRet = sTmp
    Return sRet
End Function

End Class
