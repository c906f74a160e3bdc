' Makes the shared workspace names available under this module's Constants namespace; adds nothing
' new.
Imports TALMEBEX.Infrastructure.Interface.Constants
Namespace Constants
    Public Class WorkspaceNames
        Inherits TALMEBEX.Infrastructure.Interface.Constants.WorkspaceNames
    End Class

End Namespace
