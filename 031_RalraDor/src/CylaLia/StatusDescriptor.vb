Imports System.Windows.Forms
Imports System.Environment

Namespace CylaLia

Public Class StatusDescriptor


#Region "Variables privadas y propiedades"
    Public ReadOnly Property Status() As String
        Get
            Return sbStatus.ToString()
        End Get
    End Property

    Private sbStatus As New System.Text.StringBuilder

    Private sContext As String = ""
    Public ReadOnly Property Context() As String
        Get
            Return sContext
        End Get
    End Property

    Private tsTypeStatus As enStatusType = enStatusType.stInfo

    Public Enum enStatusType
        stInfo
        stWarning
        stError
        stFatalError
    End Enum

#End Region

#Region "Metodos Set,Add y Clear del estado"
    ''' <summary>
    ''' The exception overload leaves the stored Context untouched, so Show keeps using the caption
    ''' from the last Init, SetContext or string SetStatus call.
    ''' </summary>
    Public Function SetStatus(ByVal e As Exception, Optional ByVal TypeStatus As enStatusType = enStatusType.stFatalError, Optional ByVal strContext As String = "", Optional ByVal bViewAll As Boolean = True) As Boolean
        'Fija el estado del objeto 
        '            e = Excepcion generada en la aplicación o cliente 
        '                TypeStatus = modificar la variable TypeStatus para mostrar iconos distintos en el MessageBox 
        '                    stFatalError (por defecto y sino se envia parámetro) 
        '                    stError 
        '                    stWarning 
        '                    stInfo 
        '            strContext = Nombre del método o procedimiento que envia el error 
        '            bViewAll = True para pasar todos los mensajes de la pila de errores 

        If strContext.Trim.Length = 0 Then strContext = e.Source()

        ' Collects the text of every outer exception. After the loop, e is the innermost
        ' exception, and its text becomes the main message.
        Dim sStackError As New System.Text.StringBuilder

        'Le paso los mensajes de las clases anidadas 
        While Not e.InnerException Is Nothing
            sStackError.Append(e.ToString & NewLine)
            e = e.InnerException
        End While

        'Limpio cualquier estado anterior
        Clear()

        'Definir el tipo de error 
        tsTypeStatus = TypeStatus

        With sbStatus
            .Append(Me.GetStatusLabel(Me.tsTypeStatus) & NewLine)    'Defino el estado interno 
            .Append(e.ToString & NewLine)
            .Append("Contexto: " & NewLine & strContext & NewLine)   'Defino el estado interno, contexto del estado 
            ' With bViewAll False, only the innermost exception is shown and the outer wrappers
            ' are dropped.
            If bViewAll Then .Append(sStackError.ToString)           'Agrego la pila de errores 
        End With

        Return True
    End Function

    ''' <summary>
    ''' Resets the caller's error flag and message and stores the context that Show uses as the
    ''' caption.
    ''' </summary>
    Public Function Init(ByRef bErrorFound As Boolean, ByRef strStatus As String, Optional ByVal strContext As String = "")
        'Set ref parameters
        bErrorFound = False

        'Clear internal state 
        strStatus = ""

        sContext = strContext
    End Function

    Public Function SetContext(ByVal strContext As String) As Boolean
        sContext = strContext
    End Function

    ''' <summary>
    ''' A blank strContext keeps the stored context, and a non-blank one replaces it for later
    ''' calls. The return value is always True.
    ''' </summary>
    Public Function SetStatus(ByVal strStatus As String, Optional ByVal TypeStatus As enStatusType = enStatusType.stInfo, Optional ByVal strContext As String = "", Optional ByVal bViewAll As Boolean = True) As Boolean
        ' -------------------------- 
        'Return value is always True 
        ' -------------------------- 
        Dim bErrorFound As Boolean = True

        'Define context 
        If strContext.Trim.Length = 0 Then
            strContext = sContext
        Else
            sContext = strContext
        End If

        'Clear current internal state
        Clear()

        'Definir el tipo de error 
        tsTypeStatus = TypeStatus

        ' A blank message still updates the type but leaves the text empty, so a later Show
        ' displays nothing.
        If strStatus.Trim.Length = 0 Then Return bErrorFound

        With sbStatus
            .Append(Me.GetStatusLabel(Me.tsTypeStatus) & NewLine)    'Defino el estado interno 
            .Append(strStatus & NewLine)
            ' When bViewAll is False, the context text is left out of the message, but it is still
            ' used as the caption.
            If bViewAll Then .Append("Contexto: " & NewLine & sContext) 'Defino el estado interno, contexto del estado 
        End With

        Return bErrorFound
    End Function

    Public Sub Show(Optional ByVal bClear As Boolean = True)
        Dim typeIcon As System.Windows.Forms.MessageBoxIcon
        'Mostrar el mensaje usando el tipo de icono correspondiente 
        Select Case tsTypeStatus
            Case enStatusType.stInfo
                typeIcon = MessageBoxIcon.Information
            Case enStatusType.stWarning
                typeIcon = MessageBoxIcon.Warning
            Case enStatusType.stError
                typeIcon = MessageBoxIcon.Error
            Case enStatusType.stFatalError
                typeIcon = MessageBoxIcon.Error
        End Select

        Dim strMsg As String = ""
        strMsg = sbStatus.ToString
        ' An empty status shows no dialog. The caption is Context.
        If strMsg.Trim.Length > 0 Then MessageBox.Show(strMsg, Context, MessageBoxButtons.OK, typeIcon)
        If bClear Then Clear()
    End Sub

    Public Function Clear() As String
        sbStatus.Length = 0
    End Function
#End Region

#Region "Metodos privados"

    ''' <summary>
    ''' Returns an empty label for any value outside the four enum members.
    ''' </summary>
    Private Function GetStatusLabel(ByVal TypeStatus As enStatusType, Optional ByVal strStatus As String = "") As String
        Dim strLabel As String = ""

        Select Case TypeStatus
            Case enStatusType.stInfo
                strLabel = "Info:"
            Case enStatusType.stWarning
                strLabel = "Advertencia:"
            Case enStatusType.stError
                strLabel = "Error:"
            Case enStatusType.stFatalError
                strLabel = "Error fatal:"
        End Select

        Return strLabel
    End Function

#End Region
End Class
End Namespace
