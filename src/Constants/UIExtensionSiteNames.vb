' Makes the shared UI extension site names available under this module's Constants namespace; adds
' nothing new.
Imports TALMEBEX.Infrastructure.Interface.Constants
Namespace Constants
    Public Class UIExtensionSiteNames
        Inherits TALMEBEX.Infrastructure.Interface.Constants.UIExtensionSiteNames
    End Class

End Namespace
