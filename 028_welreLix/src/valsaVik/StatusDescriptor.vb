' Holds one status message at a time, labelled Info, Advertencia or Error, together with a context
' string, and can show it in a Windows Forms message box. A message is built by one of the two
' SetStatus overloads, and each first empties the buffer, so only the latest message is kept. Show
' displays it with an icon chosen from the status type and the stored context as caption, and by
' default empties it again. ErrorFound is set only by the exception overload and is cleared by
' Clear, Init and the text overload.
Imports System.Text
Imports System.Windows.Forms

Namespace valsaVik
    Public Class StatusDescriptor
        Public Enum enStatusType
            stInfo
            stWarning
            stError
            stFatalError
        End Enum

        Private bErrorFound As Boolean = False
        Private sbStatus As StringBuilder = New StringBuilder
        Private sContext As String = ""
        Private tsTypeStatus As enStatusType = enStatusType.stInfo

        ReadOnly Property Status() As String
            Get
                Return sbStatus.ToString
            End Get
        End Property
        ReadOnly Property ErrorFound() As Boolean
            Get
                Return bErrorFound
            End Get
        End Property
        ReadOnly Property Context() As String
            Get
                Return sContext
            End Get
        End Property

        ''' <summary>
        ''' The context defaults to the exception's Source. With bViewAll, the full exception text,
        ''' including the stack trace, replaces the plain message. The context goes into the message
        ''' text only; the stored sContext that Show uses as its caption is left unchanged.
        ''' </summary>
        Public Function SetStatus(ByVal e As System.Exception, _
                 Optional ByVal TypeStatus As enStatusType = enStatusType.stFatalError, _
                 Optional ByVal strContext As String = "", _
                 Optional ByVal bViewAll As Boolean = False) As Boolean

            If strContext.Trim.Length = 0 Then
                strContext = e.Source
            End If
            Dim sbAux As New StringBuilder
            Clear()
            tsTypeStatus = TypeStatus
            With sbStatus
                .Append(GetStatusLabel(tsTypeStatus) & Environment.NewLine)
                If bViewAll Then
                    .Append(e.ToString & Environment.NewLine)
                Else
                    .Append(e.Message & Environment.NewLine)
                End If
                ' The "Contexto:" heading appears only for a non-blank context, while the context
                ' line itself is appended whenever it is not Nothing.
                If strContext IsNot Nothing AndAlso strContext.Trim.Length <> 0 Then
                    .Append("Contexto: " & Environment.NewLine)
                End If
                If strContext IsNot Nothing Then
                    .Append(strContext & Environment.NewLine)
                Else
                    .Append(Environment.NewLine)
                End If
                If bViewAll Then
                    .Append(sbAux.ToString)
                End If
            End With
            bErrorFound = True
            SetStatus = True
        End Function
        ''' <summary>
        ''' Resets the error flag, clears the caller's flag and status variables through ByRef, and
        ''' stores the context. The message buffer and status type are left as they were.
        ''' </summary>
        Public Function Init(ByRef blnErrorFound As Boolean, ByRef strStatus As String, _
                 Optional ByVal strContext As String = "") As Boolean
            Const TagFunctionName As String = "Init"
            Init = True

            bErrorFound = False
            blnErrorFound = bErrorFound
            strStatus = ""
            sContext = strContext
        End Function

        Public Function SetContext(ByVal strContext As String) As Boolean
            sContext = strContext
        End Function
        ''' <summary>
        ''' A blank strContext keeps the stored context; otherwise it replaces it and so also
        ''' becomes the Show caption. Because Clear runs before the text is added, ErrorFound is
        ''' False after this overload whatever TypeStatus is given. A blank message stops early and
        ''' leaves the buffer empty, so Show then displays nothing.
        ''' </summary>
        Public Function SetStatus(ByVal strStatus As String, _
            Optional ByVal TypeStatus As enStatusType = enStatusType.stInfo, _
            Optional ByVal strContext As String = "", _
                Optional ByVal bViewAll As Boolean = True) As Boolean
            Const TagFunctionName As String = "SetStatus"
            SetStatus = True

            If strContext.Trim.Length = 0 Then
                strContext = sContext
            Else
                sContext = strContext
            End If
            Clear()
            tsTypeStatus = TypeStatus

            If strStatus.Trim.Length = 0 Then
                Exit Function
            End If
            With sbStatus
                .Append(GetStatusLabel(tsTypeStatus) & Environment.NewLine)
                .Append(strStatus & Environment.NewLine)
                ' With bViewAll and a non-blank context, the heading and the context are added
                ' without a trailing newline; with no context, only a blank line is added.
                If bViewAll Then
                    If sContext.Trim.Length <> 0 Then
                        .Append("Contexto: " & Environment.NewLine & sContext)
                    Else
                        .Append(Environment.NewLine)
                    End If
                End If
            End With
        End Function

        Sub Show(Optional ByVal bClear As Boolean = True)
            Dim strStatus As String
            Dim icon As MessageBoxIcon

            ' stFatalError shares the Error icon with stError, and Asterisk is the information
            ' icon.
            Select Case tsTypeStatus
                Case enStatusType.stInfo
                    icon = MessageBoxIcon.Asterisk
                Case enStatusType.stWarning
                    icon = MessageBoxIcon.Warning
                Case enStatusType.stError
                    icon = MessageBoxIcon.Error
                Case enStatusType.stFatalError
                    icon = MessageBoxIcon.Error
            End Select

            strStatus = ""
            strStatus = sbStatus.ToString
            ' An empty buffer shows no box, but the buffer is still cleared below when bClear is
            ' True.
            If strStatus.Trim.Length > 0 Then
                MessageBox.Show(strStatus, _
                                sContext, _
                                MessageBoxButtons.OK, icon)
            End If
            If bClear Then
                Clear()
            End If
        End Sub

        ''' <summary>
        ''' Empties the message and the error flag but keeps the context and the status type.
        ''' </summary>
        Function Clear() As String
            sbStatus.Length = 0
            bErrorFound = False
        End Function
        ''' <summary>
        ''' stError and stFatalError share the label "Error:", so the message text does not
        ''' distinguish the two levels.
        ''' </summary>
        Private Function GetStatusLabel(ByVal TypeStatus As enStatusType, _
                Optional ByVal strStatus As String = "") As String
            GetStatusLabel = ""
            Select Case TypeStatus
                Case enStatusType.stInfo
                    GetStatusLabel = "Info:"
                Case enStatusType.stWarning
                    GetStatusLabel = "Advertencia:"
                Case enStatusType.stError
                    GetStatusLabel = "Error:"
                Case enStatusType.stFatalError
                    GetStatusLabel = "Error:"
            End Select
        End Function

    End Class
End Namespace
