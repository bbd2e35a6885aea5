' Stand-in for Codejock's skin framework global settings (no COM here). The forms give it their
' licence text before they start the skin; skinning itself is not rebuilt (see AxXtremeSkinFramework).

Public Class SkinFrameworkGlobalSettings
    ''' <summary>
    ''' Kept as given; this stand-in makes no licence decision.
    ''' </summary>
    Public Property License As String = ""
End Class

''' <summary>
''' The creatable class behind SkinFrameworkGlobalSettings, as COM interop names it.
''' </summary>
Public Class SkinFrameworkGlobalSettingsClass
    Inherits SkinFrameworkGlobalSettings
End Class
