' Holds one fixed-format field value together with its name, length, type, justification and
' virtual flag, behind ISchemaField. SetValue is the entry point: it settles the length and type
' from its arguments or from the stored properties, then formats the text through the valsaVik
' helpers before storing it for Value. Clone builds a copy by reformatting the current value.
Option Explicit On
Imports welreLix.valsaVik.Enumeraciones
Public Class cField
    Implements welreLix.ISchemaField


    Public ReadOnly Property Value() As String Implements welreLix.ISchemaField.Value
        Get

            Return lValue
        End Get
    End Property
    Public Property Name() As String Implements welreLix.ISchemaField.Name
        Get
            Return lName
        End Get
        Set(ByVal Value As String)
            lName = Value
        End Set
    End Property

    Public ReadOnly Property TblName() As String Implements ISchemaField.TblName
        Get

            ' A name containing "[" is treated as bracketed and loses its first and last
            ' characters, so "[Clientes]" gives "Clientes".
            If InStr(1, lName, "[") Then
                Return Mid(lName, 2, Len(lName) - 2)
            Else
                Return lName
            End If

        End Get
    End Property

    Public Function SetValue(ByVal strValue As String, Optional ByVal iType As eTypes = eTypes.eUndef, Optional ByVal iLen As Short = 0, Optional ByVal JustLeft As Boolean = True, Optional ByVal iTypeForce As Short = -1) As Short Implements welreLix.ISchemaField.SetValue
        Dim iRet As Short
        ' A length of 0 means the stored FieldLen is used; any other length is stored for later
        ' calls.
        If iLen = 0 Then
            iLen = Me.FieldLen
        Else
            Me.FieldLen = iLen
        End If
        ' A forced type (anything but -1) applies only to this call and is not stored. Otherwise
        ' eUndef means the stored FieldType is used, and any other type is stored.
        If iTypeForce = -1 Then
            If iType = eTypes.eUndef Then
                iType = Me.FieldType
            Else
                Me.FieldType = iType
            End If
        Else
            iType = CType(iTypeForce, eTypes)
        End If

        ' The justification of each call is stored, and Clone and cRegister.SetFieldValue read it
        ' back later.
        lJustLeft = JustLeft
        Select Case iType
            Case eTypes.eNumeric
                lValue = valsaVik.valsaVik.SetFormatNumber(strValue, CType(iLen, Integer), lJustLeft, False)
            Case eTypes.eDouble
                lValue = valsaVik.valsaVik.SetFormatNumber(strValue, CType(iLen, Integer), lJustLeft, True)
            Case eTypes.eString
                lValue = valsaVik.valsaVik.SetFormatString(strValue, CType(iLen, Integer), lJustLeft)
            Case eTypes.eDate
                lValue = valsaVik.valsaVik.SetFormatDate(strValue)
            Case eTypes.eBoolean
                Dim bVal As Boolean
                ' Only "true" in any letter case or "1" count as true; every other text, including
                ' an empty one, formats as false.
                If UCase(strValue) = "TRUE" Or strValue = "1" Then
                    bVal = True
                End If
                lValue = valsaVik.valsaVik.SetFormatFlag(bVal)
            Case Else
                ' Any type not listed above keeps the text as given.
                lValue = strValue
        End Select
    End Function

    Friend Function Clone() As welreLix.ISchemaField Implements welreLix.ISchemaField.Clone
        Dim oField As New cField
        ' Type and length are copied before SetValue so the copied value is reformatted with them.
        ' JustLeft is copied afterwards because SetValue, with its default argument, would reset
        ' it to True.
        With oField
            .Name = Me.Name
            .FieldType = Me.FieldType
            .FieldLen = Me.FieldLen
            .SetValue(Me.Value)
            .JustLeft = Me.JustLeft
            .IsVirtual = Me.IsVirtual
        End With
        Return oField
    End Function

    Private lName As String

    Public Property FieldLen() As Short Implements welreLix.ISchemaField.FieldLen
        Get
            Return lFieldLen
        End Get
        Set(ByVal Value As Short)
            lFieldLen = Value
        End Set
    End Property
    Private lFieldLen As Short

    Public Property FieldType() As eTypes Implements welreLix.ISchemaField.FieldType
        Get
            Return lFieldType
        End Get
        Set(ByVal Value As eTypes)
            lFieldType = Value
        End Set
    End Property
    Private lFieldType As eTypes
    Private lValue As String
    Public Property JustLeft() As Boolean Implements welreLix.ISchemaField.JustLeft
        Get
            Return lJustLeft
        End Get
        Set(ByVal Value As Boolean)
            lJustLeft = Value
        End Set
    End Property
    Private lJustLeft As Boolean


    ''' <summary>
    ''' Indica que el campo puede no existir en la Tabla
    ''' </summary>
    Public Property IsVirtual() As Boolean Implements welreLix.ISchemaField.IsVirtual
        Get
            Return lIsVirtual
        End Get
        Set(ByVal Value As Boolean)
            lIsVirtual = Value
        End Set
    End Property
    Private lIsVirtual As Boolean
End Class
