Imports elvavelParamGeneralesCE

''' <summary>
''' Holds one user's read, write, execute and delete rights on a module plus its option flags. Every
''' right starts False, so a fresh instance grants nothing until set.
''' </summary>
Public Class ElvavelPermisosAP
    Implements elvavelParamGeneralesCE.IPermisosAP, IDisposable

#Region "Propiedades"

    Private pLeer As Boolean
    Private pGrabar As Boolean
    Private pEjecutar As Boolean
    Private pBorrar As Boolean
    ''' <summary>
    ''' Created up front so Parametros is never Nothing on a new instance; it becomes Nothing only
    ''' after Dispose or an explicit Nothing assignment.
    ''' </summary>
    Private pParametros As New ElvavelParametrosAP


    Public Property Leer As Boolean Implements elvavelParamGeneralesCE.IPermisosAP.Leer
        Get
            Return pLeer
        End Get
        Set(ByVal value As Boolean)
            pLeer = value
        End Set
    End Property

    Public Property Grabar As Boolean Implements elvavelParamGeneralesCE.IPermisosAP.Grabar
        Get
            Return pGrabar
        End Get
        Set(ByVal value As Boolean)
            pGrabar = value
        End Set
    End Property

    Public Property Ejecutar As Boolean Implements elvavelParamGeneralesCE.IPermisosAP.Ejecutar
        Get
            Return pEjecutar
        End Get
        Set(ByVal value As Boolean)
            pEjecutar = value
        End Set
    End Property

    Public Property Borrar As Boolean Implements elvavelParamGeneralesCE.IPermisosAP.Borrar
        Get
            Return pBorrar
        End Get
        Set(ByVal value As Boolean)
            pBorrar = value
        End Set
    End Property

    Public Property Parametros As elvavelParamGeneralesCE.IParametrosAP Implements elvavelParamGeneralesCE.IPermisosAP.Parametros
        Get
            Return pParametros
        End Get
        Set(ByVal value As IParametrosAP)
            ' DirectCast throws InvalidCastException when the value is any other IParametrosAP
            ' class; Nothing is accepted and stored as is.
            pParametros = DirectCast(value, ElvavelParametrosAP)
        End Set
    End Property


#End Region

#Region "   IDisposable  "

    Private disposed As Boolean = False

    ' Implement IDisposable.
    ' Do not make this method virtual.
    ' A derived class should not be able to override this method.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' This object will be cleaned up by the Dispose method.
        ' Therefore, you should call GC.SupressFinalize to
        ' take this object off the finalization queue 
        ' and prevent finalization code for this object
        ' from executing a second time.
        GC.SuppressFinalize(Me)
    End Sub

    ' Dispose(disposing As Boolean) executes in two distinct scenarios.
    ' If disposing equals true, the method has been called directly
    ' or indirectly by a user's code. Managed and unmanaged resources
    ' can be disposed.
    ' If disposing equals false, the method has been called by the 
    ' runtime from inside the finalizer and you should not reference 
    ' other objects. Only unmanaged resources can be disposed.
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Check to see if Dispose has already been called.
        If Not Me.disposed Then
            ' If disposing equals true, dispose all managed
            ' and unmanaged resources.
            If disposing Then
                ' Dispose managed resources.
            End If
            ' Call the appropriate methods to clean up 
            ' unmanaged resources here.
            ' If disposing is false, 
            ' only the following code is executed.	

            ' Note that this is not thread safe.
        End If
        ' Runs outside the disposed check, so every Dispose call clears it. The flags object
        ' itself is only released here, not disposed, and afterwards Parametros returns Nothing.
        Me.pParametros = Nothing
        Me.disposed = True

    End Sub

#End Region
End Class
