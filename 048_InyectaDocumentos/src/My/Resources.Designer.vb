' The project's own resources: the image of the Procesar button (a blank placeholder in Resources.resx).
Namespace My.Resources

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("InyectaDocumentos.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Integrar() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Integrar", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
