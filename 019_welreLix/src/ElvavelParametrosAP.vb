Imports elvavelParamGeneralesCE

''' <summary>
''' Plain set of module option flags, all False until set. Each flag is stored independently: no
''' setter reads or changes another, so any combination is kept exactly as assigned.
''' </summary>
Public Class ElvavelParametrosAP
    Implements elvavelParamGeneralesCE.IParametrosAP, IDisposable
#Region "Properties"

    ''' <summary>
    ''' Code holding IParametrosAP reaches this property through the member named after Implements,
    ''' so a rename here must keep that target.
    ''' </summary>
    Public Property Anula As Boolean Implements IParametrosAP.Anula
        Get
            Return pAnula
        End Get
        Set(ByVal value As Boolean)
            pAnula = value
        End Set
    End Property
    Private pAnula As Boolean

    Public Property BDNT As Boolean Implements IParametrosAP.BDNT
        Get
            Return pBDNT
        End Get
        Set(ByVal value As Boolean)
            pBDNT = value
        End Set
    End Property
    Private pBDNT As Boolean

    Public Property BR As Boolean Implements IParametrosAP.BR
        Get
            Return pBR
        End Get
        Set(ByVal value As Boolean)
            pBR = value
        End Set
    End Property
    Private pBR As Boolean

    Public Property Descentraliza As Boolean Implements IParametrosAP.Descentraliza
        Get
            Return pDescentraliza
        End Get
        Set(ByVal value As Boolean)
            pDescentraliza = value
        End Set
    End Property
    Private pDescentraliza As Boolean

    Public Property I As Boolean Implements IParametrosAP.I
        Get
            Return pI
        End Get
        Set(ByVal value As Boolean)
            pI = value
        End Set
    End Property
    Private pI As Boolean


    Public Property Deshacer As Boolean Implements IParametrosAP.Deshacer
        Get
            Return pDeshacer
        End Get
        Set(ByVal value As Boolean)
            pDeshacer = value
        End Set
    End Property
    Private pDeshacer As Boolean

    Public Property Integra As Boolean Implements IParametrosAP.Integra
        Get
            Return pIntegra
        End Get
        Set(ByVal value As Boolean)
            pIntegra = value
        End Set
    End Property
    Private pIntegra As Boolean


    Public Property Reemitir As Boolean Implements IParametrosAP.Reemitir
        Get
            Return pReemitir
        End Get
        Set(ByVal value As Boolean)
            pReemitir = value
        End Set
    End Property
    Private pReemitir As Boolean

    Public Property S As Boolean Implements IParametrosAP.S
        Get
            Return pS
        End Get
        Set(ByVal value As Boolean)
            pS = value
        End Set
    End Property
    Private pS As Boolean

    Public Property V As Boolean Implements IParametrosAP.V
        Get
            Return pV
        End Get
        Set(ByVal value As Boolean)
            pV = value
        End Set
    End Property
    Private pV As Boolean

    ''' <summary>
    ''' Setting Super changes no other flag here; any broader meaning it carries must be applied by
    ''' the code that reads it.
    ''' </summary>
    Public Property Super As Boolean Implements IParametrosAP.Super
        Get
            Return pSuper
        End Get
        Set(ByVal value As Boolean)
            pSuper = value
        End Set
    End Property
    Private pSuper As Boolean

    Public Property Dsl As Boolean Implements IParametrosAP.Dsl
        Get
            Return pDsl
        End Get
        Set(ByVal value As Boolean)
            pDsl = value
        End Set
    End Property
    Private pDsl As Boolean

    Public Property Pme As Boolean Implements IParametrosAP.Pme
        Get
            Return ppMe
        End Get
        Set(ByVal value As Boolean)
            ppMe = value
        End Set
    End Property
    Private ppMe As Boolean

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
        ' Set even when already True, so repeated calls are harmless. No property checks this
        ' flag, so values stay readable and writable after Dispose, and nothing is released
        ' because the class holds no resources.
        Me.disposed = True

    End Sub

#End Region
End Class
