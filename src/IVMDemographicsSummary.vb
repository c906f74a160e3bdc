' Gives a presenter the view's current vendor and a print-click handler.
Imports TALMEBEX.VendorManagement.DataModule.Interface.BusinessEntities

Public Interface IVMDemographicsSummary
    ReadOnly Property CurrentVendor() As cVendor
    Sub OnPrintClick()
End Interface
