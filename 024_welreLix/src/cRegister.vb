' Models one record as an ordered collection of cField objects, keyed by field name and tied to a
' parent cTable. Fields are added with AddField and then written and read by name through
' SetFieldValue and GetFieldValue. Those two report failures through ErrorFound and Status instead
' of throwing, and ThisToString joins all values into one line of text.
Option Explicit On
Imports welreLix.valsaVik.Enumeraciones
Public Class cRegister

    Private loParent As cTable
    Private lcolPosFields As New Collection
    Public Property oParent() As cTable
        Get
            Return loParent
        End Get
        Set(ByVal Value As cTable)
            loParent = Value
        End Set
    End Property

    ''' <summary>
    ''' Removes items from the end until the collection is empty.
    ''' </summary>
    Public Sub ClearPosFields()
        Dim iCon As Integer = 1
        Do While colPosFields.Count > 0
            colPosFields.Remove(colPosFields.Count)
            iCon += 1
        Loop
    End Sub

    Public ReadOnly Property colPosFields() As Collection
        Get
            Return lcolPosFields

        End Get
    End Property

    Private bErrorFound As Boolean = True
    Private sStatus As String = ""
    Public ReadOnly Property ErrorFound() As Boolean
        Get
            Return bErrorFound
        End Get
    End Property

    Public ReadOnly Property Status() As String
        Get
            Return Me.sStatus
        End Get
    End Property


    ''' <summary>
    ''' The field is keyed by its name in the Collection, so adding a second field with the same
    ''' name throws.
    ''' </summary>
    Public Function AddField(ByVal strName As String, ByVal iType As eTypes, ByVal iLen As Short, Optional ByVal iNumDecimals As Integer = 0, Optional ByVal strValue As String = "", Optional ByVal JustLeft As Boolean = True, Optional ByRef bIsVirtual As Boolean = False) As cField
        Dim oField As ISchemaField
        oField = New cField
        oField.Name = strName
        oField.IsVirtual = bIsVirtual
        oField.SetValue(strValue, iType, iLen, JustLeft)
        lcolPosFields.Add(oField, oField.Name)
        Return CType(oField, cField)
    End Function

    ''' <summary>
    ''' Throws with the status message when no parent table is set; with one set, it only empties
    ''' the field collection and returns True.
    ''' </summary>
    Public Function BuildFields() As Boolean
        Dim bRet As Boolean = True
        If oParent Is Nothing Then
            sStatus = "No se ha asignado este registro a una tabla"
            Throw New System.Exception(sStatus)
        End If
        ClearPosFields()

        Return bRet
    End Function

    ''' <summary>
    ''' The copy shares the parent table but starts with no fields.
    ''' </summary>
    Public Function Clone() As cRegister
        'Primero creamos un registro en blanco
        Dim oRegisterDest As New cRegister

        oRegisterDest.oParent = loParent

        Return oRegisterDest
    End Function

    Public Function SetFieldValue(ByVal strFieldName As String, ByVal Value As Object, Optional ByVal iType As Short = 0, Optional ByRef ForceRightJust As Boolean = False, Optional ByVal iTypeForce As Short = -1) As Boolean
        Dim bRet As Boolean = True
        bErrorFound = False
        sStatus = ""
        Try
            ' With no fields it leaves without touching any value, returning False while
            ' ErrorFound stays False.
            If colPosFields.Count = 0 Then Exit Function
            Dim oField As cField
            oField = colPosFields.Item(strFieldName)
            Dim bJustLeft As Boolean
            ' Right justification forced here is stored on the field by SetValue, so later calls
            ' without ForceRightJust keep it.
            If ForceRightJust Then
                bJustLeft = False
            Else
                bJustLeft = oField.JustLeft
            End If
            ' The length is left at 0, so the field's stored length is used. An unknown field name
            ' throws inside the Try and is reported through Status.
            oField.SetValue(Value, iType, , bJustLeft, iTypeForce)
        Catch ex As Exception
            bRet = False
            bErrorFound = True
            sStatus = ex.Message
        End Try

        Return bRet
    End Function
    Public Function GetFieldValue(ByVal strFieldName As String) As String
        Dim Value As String = ""
        bErrorFound = False
        sStatus = ""
        Try
            ' An empty collection or an unknown name yields an empty string; only the unknown name
            ' sets ErrorFound.
            If colPosFields.Count = 0 Then Return Value
            Dim oField As cField = Nothing
            oField = colPosFields.Item(strFieldName)
            Value = oField.Value
        Catch ex As Exception
            Value = ""
            bErrorFound = True
            sStatus = ex.Message
        End Try
        Return Value
    End Function

    Public Function ThisToString() As String
        Dim i As Short
        Dim sTmp As String = ""
        Dim iNumOfFields As Short = CType(colPosFields.Count, Short)
        Dim oField As cField
        ' Values are concatenated in insertion order.
        For i = 1 To iNumOfFields
            oField = CType(colPosFields.Item(i), cField)
            sTmp += oField.Value
        Next
        ' Non-blank text gets a leading line break unless it starts with "01" or "02". For
        ' example, "03ABC" becomes CrLf & "03ABC", while "01ABC" is returned as is.
        If Trim(sTmp) <> "" And Left(sTmp, 2) <> "01" And Left(sTmp, 2) <> "02" Then sTmp = vbCrLf & sTmp
        Return sTmp
    End Function
End Class
