' Module-level command names, extending the shared set, for vendor search, the demographics
' summary, grid columns and status values; since the class inherits the base set, callers can
' reach the base constants through this type as well.
Imports TALMEBEX.Infrastructure.Interface.Constants
Namespace Constants
    Public Class CommandNames
        Inherits TALMEBEX.Infrastructure.Interface.Constants.CommandNames
        Public Const SearchVendor As String = "SearchVendor"
        Public Const DemographicsSummary As String = "VendorDemographicsSummary"
        Public Const Demo As String = "edf"
        Public Const SortOrder As String = "i"
        Public Const RSR As String = "RSR"
        Public Const Vendors As String = "Vendors"
        Public Const NoVendor As String = "Vendor does not exist"
        Public Const VendorIDColumn As String = "grdVendorID"
        Public Const Active As String = "Active"
        Public Const StatusCodeDc As String = "StatusCodeDc"
    End Class

End Namespace
