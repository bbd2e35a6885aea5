Imports System.Reflection
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports welreLix.solreNex.UIAdapter

Namespace solreNex
    Partial Public Class UIAdapter

        Public Shared Function GetCompoundFilterControl(ByVal oType As Type, ByVal sTypeBaseName As String) As UserControl
            Return CType(Activator.CreateInstance(oType), UserControl)
        End Function

        ''' <summary>
        ''' The full name is built by convention, e.g. "App.Ui" and "Cliente" give
        ''' "App.Ui.FilterCliente".
        ''' </summary>
        Public Shared Function GetCompoundFilterControl(ByVal sNameSpaceUILib As String, ByVal sTypeBaseName As String) As UserControl
            Dim oType As Type
            Dim sTypeName As String = sNameSpaceUILib & ".Filter" & sTypeBaseName
            ' Without an assembly-qualified name, Type.GetType only looks in the calling assembly
            ' and mscorlib.
            oType = Type.GetType(sTypeName)
            Return CType(Activator.CreateInstance(oType), UserControl)
        End Function

        ''' <summary>
        ''' GetValuesMembers True copies each matched property into its control; False copies the
        ''' control back into the property.
        ''' </summary>
        Public Shared Sub MappedControls(ByRef oObj As Object, ByVal GetValuesMembers As Boolean, Optional ByRef colControls As Object = Nothing, Optional ByVal bOnlyKey As Boolean = False)
            'Carga o savea el objeto con los valores del formulario/Grid (GetValuesMembers)
            'o vuelca los valores del objeto en el formulario/Grid
            'El objeto oObj es de tipo "Registro" y sus miembros son públicos y coinciden en nombre y tipo con un campo de tabla.
            'La conexión entre el miembro y el control del formulario a través del Tag del control/grid-column: NombreObjeto.NombreMiembro
            'ej: Tag = "Cliente.CLICOD". El miembro CLICOD pertenece al tipo Cliente y se mapea con el control que referencia el código 
            'de cliente.
            'En el caso de controles DATA REPEATER (grid n filas) tenemso un objeto POCO Object (para manejar un grupo de objetos)
            'En este caso, el objeto arranca vacío (no lanza el query inicial para traer los valores) y se le asigna cada fila de grid
            'con valores en una llamada a AddItem(rowIndex) donde se anaizan las 'columnas del UDF y, por cada columna, se ejecuta las diferentes etpas
            'del MAP,SAVE,BUSSINES,ETC
            'El objeto que se empieza a crear al efectuar el AddItem, es leido (LOAD) desde el grid y se reasignan los valores que se agreguen
            'al UDF.
            'Si el OBJETO todavía no existe (NewItem())se crea una colección y se arma el item Recibido desde el grid en un ObjetoPOCO
            'Adicionalmente se agrega el objeto a la nueva colección colSavedItems.
            'Para que se eliminen los valores del item se pasa como parámetro el valor de la columna Botón para agregar nuevos ítems vacío "" 
            'colSavedItems.add( antiArr("")) permitiendo que se instancie nuevamente la interface.
            'Se envía como parámetro la colección de ObjetoPOCO cargadas del UDF del grid, para almacenar en colSavedItems para el posterior
            'guardado de las mismas en la BBDD.
            'Para la actualización de tablas asociadas a relaciones tipo ONE to ONE (uno a uno), valdrá solo el valor de los miembros cuyo
            'identificador de pertenencia es el tipo del POCO, para el caso de estar bajo la misma tabla del ONE, erroneamente se verificará el 
            'iD-TABLA. Se elimina esta verificación, porque no está realmente en la tabla RECURSO, y al recorrer la colección siempre lo agrego 
            'Y actualizo.
            Dim members() As PropertyInfo
            Dim slist() As String

            ' With no object there is nothing to match, so the controls are left exactly as they
            ' are.
            If oObj Is Nothing OrElse colControls Is Nothing Then Return 'Mas tarde intentará definir el oObj---

            Dim TypeObject As Type = oObj.GetType

            members = TypeObject.GetProperties(BindingFlags.Instance Or BindingFlags.Public)

            ' colControls is walked as a flat set, so controls nested inside a panel or group box
            ' are only seen if they are passed in themselves.
            For Each ctrl As Control In colControls
                If Not ctrl.Tag Is Nothing Then
                    ' The Tag must have text before its first dot; a Tag that starts with "." or
                    ' has no dot is skipped.
                    If ctrl.Tag.IndexOf(".") > 0 Then
                        ' Only the first two parts are used, so "Cliente.CLICOD.X" maps to CLICOD.
                        slist = Split(ctrl.Tag, ".")
                        Dim sIdMember As String = slist(0)
                        ' Example: Tag "Cliente.ESTADO:=A" gives property ESTADO and match value
                        ' "A".
                        Dim sProperty As String = slist(1)  'Tag = "MEMBER:=TABLECOLUMNNAME"
                        Dim sSourceTableField As String = ""
                        If sProperty.IndexOf(":=") > 0 Then
                            Dim sArr() As String
                            sArr = Split(sProperty, ":=")
                            sProperty = sArr(0)
                            sSourceTableField = sArr(1)
                        End If

                        ' Only the short type name is compared, ignoring case and namespace, so a
                        ' Cliente class in any namespace matches "cliente".
                        If TypeObject.Name.ToLower = sIdMember.ToLower Then
                            Dim index As Integer = 0
                            While index < members.Length
                                Dim member As PropertyInfo = members(index)
                                ' Case-insensitive name match; the first matching property wins
                                ' and the search stops.
                                If sProperty.ToLower = member.Name.ToLower Then
                                    If GetValuesMembers Then
                                        PropertyVal2Control(oObj, member, ctrl, sSourceTableField)
                                    Else
                                        ControlVal2Property(oObj, member, ctrl, sSourceTableField)
                                    End If
                                    Exit While
                                End If
                                index += 1
                            End While
                        End If
                    End If
                End If
            Next
        End Sub


        '*******************************************
        'loads the value in the Control reading the value in the Property
        '*******************************************
        Public Shared Sub PropertyVal2Control(ByVal oObj As Object, ByVal oPropInfo As PropertyInfo, ByVal oCtrl As Control, Optional ByVal sValue As String = "")
            Dim oTmp As Object
            Dim sCtlTypeName As String

            Dim obj As Object = oPropInfo.GetValue(oObj, Nothing)
            ' A property holding Nothing leaves the control unchanged, so it keeps whatever it
            ' showed before.
            If obj Is Nothing Then Exit Sub
            ' Only the exact class names CheckBox, RadioButton and DateTimePicker get special
            ' handling; derived control classes fall through to Text.
            sCtlTypeName = oCtrl.GetType.Name.ToUpper

            ' Late binding through Object lets Checked, Value and Text be set without casting to
            ' each control type.
            oTmp = oCtrl

            ' With a match value, a CheckBox or RadioButton is checked only when the property
            ' equals it; with Tag "Cliente.ESTADO:=A" and ESTADO "A" the box is checked.
            If sValue.Length > 0 Then   'Busco coincidencia SE CHECKBOX ó RADIOBUTTON
                If sCtlTypeName = "CHECKBOX" Or sCtlTypeName = "RADIOBUTTON" Then
                    If obj = sValue Then
                        obj = True
                    Else
                        obj = False
                    End If
                    oTmp.Checked = obj
                Else
                    oTmp.Text = obj
                End If
            Else
                Dim sPropTypeName As String
                sPropTypeName = obj.GetType.Name.ToUpper

                If sPropTypeName = "BOOLEAN" Then
                    If sCtlTypeName = "CHECKBOX" Or sCtlTypeName = "RADIOBUTTON" Then
                        oTmp.Checked = obj
                    Else
                        oTmp.Text = obj
                    End If

                ElseIf sPropTypeName = "DATE" OrElse sPropTypeName = "DATETIME" Then
                    If sCtlTypeName = "DATETIMEPICKER" Then
                        oTmp.Value = obj
                    Else
                        oTmp.Text = obj
                    End If

                Else ' Devuelve el valor formteado
                    oTmp.Text = obj
                End If
            End If
        End Sub

        '*******************************************
        'loads the value in the Property reading the value in the Control
        '*******************************************

        Public Shared Sub ControlVal2Property(ByVal oObj As Object, ByVal oPropInfo As PropertyInfo, ByVal oCtrl As Control, Optional ByVal sValue As String = "")
            Dim oTmp As Object
            Dim obj As Object
            Dim sCtlTypeName As String = oCtrl.GetType.Name.ToUpper

            oTmp = oCtrl
            ' For CheckBox and RadioButton the Checked state is read rather than Text.
            If sCtlTypeName = "CHECKBOX" OrElse sCtlTypeName = "RADIOBUTTON" Then
                obj = oTmp.Checked
                ' A checked box with a match value writes that value; unchecked it stays Boolean
                ' False.
                If sValue.Length > 0 And obj Then
                    obj = sValue
                End If
            ElseIf sCtlTypeName = "DATETIMEPICKER" Then
                obj = oTmp.Value
            Else
                obj = oTmp.Text
            End If
            If Not obj Is Nothing Then
                ' The property is only set when its type name equals the read value's, or when
                ' text goes to a numeric property, so Text reaches String and numeric properties,
                ' Checked Boolean ones and Value DateTime ones; anything else is silently left alone.
                If oPropInfo.PropertyType.Name = obj.GetType.Name OrElse (TypeOf obj Is String AndAlso Array.IndexOf(New String() {"BYTE", "INT16", "SINGLE", "INT32", "INT64", "DOUBLE", "DECIMAL"}, oPropInfo.PropertyType.Name.ToUpper) >= 0) Then
                    oPropInfo.SetValue(oObj, Convert.ChangeType(ConvertToRuntimeType(obj, oPropInfo), oPropInfo.PropertyType), Nothing)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Picks the conversion from the property's declared type name.
        ''' </summary>
        Private Shared Function ConvertToRuntimeType(ByVal Value As Object, ByVal oPropInfo As PropertyInfo) As Object
            Dim CtlTypeName As String
            CtlTypeName = oPropInfo.PropertyType.Name.ToUpper
            If CtlTypeName = "BYTE" Then
                ' Non-numeric input becomes 0 instead of failing; numbers outside the target
                ' range, e.g. 300 for Byte, throw OverflowException.
                If IsNumeric(Value) Then
                    Return Convert.ToByte(Value) 'Asigno Numero
                Else
                    Return 0
                End If
            ElseIf CtlTypeName = "SHORT" OrElse CtlTypeName = "INT16" Then
                If IsNumeric(Value) Then
                    Return Convert.ToInt16(Value) 'Asigno Numero
                Else
                    Return 0
                End If
            ElseIf CtlTypeName = "SINGLE" Then
                If IsNumeric(Value) Then
                    Return Convert.ToSingle(Value) 'Asigno Numero
                Else
                    Return 0
                End If
            ElseIf CtlTypeName = "INTEGER" OrElse CtlTypeName = "INT32" Then
                If IsNumeric(Value) Then
                    Return Convert.ToInt32(Value) 'Asigno Numero
                Else
                    Return 0
                End If
            ElseIf CtlTypeName = "LONG" OrElse CtlTypeName = "INT64" Then
                If IsNumeric(Value) Then
                    Return Convert.ToInt64(Value) 'Asigno Numero
                Else
                    Return 0
                End If
            ElseIf CtlTypeName = "DOUBLE" Then
                If IsNumeric(Value) Then
                    Return Convert.ToDouble(Value) 'Asigno Numero
                Else
                    Return 0
                End If
            ElseIf CtlTypeName = "DECIMAL" Then
                If IsNumeric(Value) Then
                    Return Convert.ToDecimal(Value) 'Asigno Numero
                Else
                    Return 0
                End If

            ElseIf CtlTypeName = "BOOLEAN" Then
                Return Convert.ToBoolean(Value)

            ElseIf CtlTypeName = "DATE" OrElse CtlTypeName = "DATETIME" Then
                Return Convert.ToDateTime(Value)

            Else ' (tType = "String"  o un objeto.
                ' Strings and any other type pass through unchanged.
                Return Value
            End If
        End Function

    End Class
End Namespace
