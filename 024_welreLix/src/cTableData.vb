' Holds a named set of records (cRegister) plus a schema record whose positional fields describe
' the columns. The schema drives GetCols and CloneFieldsSchema, while AddRegister, ClearData and
' RecordCount manage the record collection.
Imports elvavelRalraDor
Public Class cTableData
    Private sStatus As String = ""
    Private lFilter As String
    Private lstrNewLine As String
    Private bErrorFound As Boolean = False
    Public Name As String
    Public TypeRegister As String
    Public oRegSchema As cRegister = New cRegister
    Public colRegisters As Collection = New Collection
    Public oParent As Object
    Public oTblDet As cTableData
#Region "PROPIEDADES PUBLICAS"
    Public ReadOnly Property ErrorFound() As Boolean
        Get
            ErrorFound = bErrorFound
        End Get
    End Property
    Public ReadOnly Property Status() As String
        Get
            Status = sStatus
        End Get
    End Property

    Public ReadOnly Property RecordCount() As Integer
        Get
            RecordCount = colRegisters.Count()
        End Get
    End Property


    Public Property Filter_Renamed() As String
        Get
            Filter_Renamed = lFilter
        End Get
        Set(ByVal Value As String)
            lFilter = Value
        End Set
    End Property

    Public Property strNewLine() As String
        Get
            strNewLine = lstrNewLine
        End Get
        Set(ByVal Value As String)
            lstrNewLine = Value
        End Set
    End Property
#End Region
#Region "METODOS PUBLICOS"

    ''' <summary>
    ''' Clones each positional schema field in order and adds it, keyed by field Name, to the given
    ''' collection or to a new one. An existing collection is appended to, and a repeated name
    ''' raises an error.
    ''' </summary>
    Friend Function CloneFieldsSchema(ByRef oColl As Collection) As Collection
        Dim iNumField As Short
        Dim oColNew As Collection

        If oColl Is Nothing Then
            oColNew = New Collection
        Else
            oColNew = oColl
        End If

        Dim oCampo As cField
        Dim oCampoNew As cField
        For iNumField = 1 To oRegSchema.colPosFields.Count
            oCampo = oRegSchema.colPosFields.Item(iNumField)
            oCampoNew = oCampo.Clone
            oColNew.Add(oCampoNew, oCampoNew.Name)
        Next

        CloneFieldsSchema = oColNew
    End Function

    Public Function Load(Optional ByVal strFilter As String = "") As Short
        Load = 0
    End Function

    ''' <summary>
    ''' Lists the non-virtual schema field names in position order, separated by ", ". For example,
    ''' fields ID, NAME and a virtual TOTAL give "ID, NAME".
    ''' </summary>
    Public Function GetCols() As String
        Dim iFieldPos As Short
        Dim oCampo As cField
        Dim sCols As String

        sCols = ""
        For iFieldPos = 1 To oRegSchema.colPosFields.Count
            oCampo = oRegSchema.colPosFields.Item(iFieldPos)
            If Not oCampo.IsVirtual Then
                sCols = sCols & IIf(Not Trim(sCols) = "", ", ", "") & oCampo.Name
            End If
        Next

        GetCols = sCols
    End Function

    ''' <summary>
    ''' The loop count is taken once at the start, and each pass removes the current last item, so
    ''' every record is removed.
    ''' </summary>
    Public Sub ClearData()
        Dim i As Short
        For i = 1 To colRegisters.Count()
            colRegisters.Remove(colRegisters.Count)
        Next
    End Sub

    ''' <summary>
    ''' A Nothing argument is replaced with a new record and handed back through ByRef. BuildFields
    ''' runs before the record is stored, and the record is added without a key.
    ''' </summary>
    Public Function AddRegister(ByRef oRegister As cRegister) As cRegister
        If oRegister Is Nothing Then
            oRegister = New cRegister
        End If

        oRegister.BuildFields()
        colRegisters.Add(oRegister)
        AddRegister = oRegister
    End Function
#End Region
#Region "METODOS PRIVADOS"
#End Region


    Sub New()
        MyBase.New()
    End Sub
End Class
