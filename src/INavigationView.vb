' Declares what a navigation view must support: vendor changes, simulated and vendor-or-RSR node
' clicks, navigation setup, security reset, search-node unselect, a process on/off flag and RSR
' permission lookup by Guid.
Imports TALMEBEX.VendorManagement.DataModule.Interface.BusinessEntities

Public Interface INavigationView
	Sub OnVendorChanged()
	Sub OnSimulateNodeClick(ByVal nodeName As String)
	Sub SetNavigation()
	Sub ResetSecurity()
	Sub UnSelectSearchNode()
	Sub ProcessIsOn(ByVal yes As Boolean)
       Sub VendorOrRSRClick(ByVal nodeName As String, ByVal vendorData As Boolean)
       Function GetRSRPermission(ByVal laId As System.Guid) As String

End Interface
