' Turns the view's current vendor into display strings and arrays for a demographics summary.
' SetVendorSummary must run first: it scans the vendor's address and contact lists and caches the
' physical address, mailing address and primary contact in fields. The address, location, county
' and contact getters read only those cached fields, so before that call they return empty strings
' or an all-Nothing array. The operations, sales, PG-factor and status getters ignore the cache
' and read the first entry of the vendor's lists on each call.
Imports Microsoft.Practices.CompositeUI
Imports System.Drawing.Printing
Imports TALMEBEX.VendorManagement.DataModule.Interface
Imports TALMEBEX.VendorManagement.DataModule.Interface.BusinessEntities


Public Class VMDemographicsSummaryPresenter
Inherits VMPresenter(Of IVMDemographicsSummary)
    
Private _physicalAddress As cVendorAddress = Nothing
Private _mailingAddress As cVendorAddress = Nothing
Private _vendorContact As cVendorContact = Nothing
Private _vendorOperation As cVendorOperations = Nothing
Private _vendorSales As cVendorSales = Nothing
Private _pGFactors As cVendorPGFactors = Nothing
Private _vendorStatus As cVendorStatus = Nothing
Private _vendorTraining As cVendorTraining = Nothing
Private _routineMonitoring As cVendorRoutineMonitoring = Nothing
Public Const ContactTypePrimary As String = "P"
    Public Overrides Sub OnViewReady()
        MyBase.OnViewReady()
    End Sub
Public Overrides Sub OnCloseView()
        MyBase.OnCloseView()
    End Sub

Public Sub SetCurrentUnitOfWork()
_currentUnitOfWork = "Vendors"
End Sub

''' <summary>
''' Address codes are trimmed before comparing, so "P " matches "P". The address loop never exits
''' early, so the last matching address of each type wins. The contact loop stops at the first
''' primary contact. Fields are not reset here, so a vendor with no match keeps whatever an earlier
''' call cached.
''' </summary>
Public Sub SetVendorSummary()
Dim cVendor As cVendor = Me.View.CurrentVendor

If cVendor.cVendorAddressList IsNot Nothing Then
For Each oVendorAddress As cVendorAddress In cVendor.cVendorAddressList
	If oVendorAddress.AddressTypeCd.Trim.Equals("P") Then
		_physicalAddress = oVendorAddress
	End If

	If oVendorAddress.AddressTypeCd.Trim.Equals("M") Then
		_mailingAddress = oVendorAddress
	End If

Next
End If

If cVendor.cVendorContactList IsNot Nothing Then
For Each oVendorContact As cVendorContact In cVendor.cVendorContactList
	If oVendorContact.ContactTypeCd.Trim.Equals(ContactTypePrimary) Then
		_vendorContact = oVendorContact
		Exit For
	End If
Next
End If
End Sub

''' <summary>
''' Joins five display parts with ", ", so an empty second street line still leaves its separator,
''' as in "A, , C, D, E". Without a cached physical address it returns an empty string.
''' </summary>
Public Function GetPhysicalAddress() As String
Dim strPhysicalAddress As String = String.Empty

If _physicalAddress IsNot Nothing Then
strPhysicalAddress = _physicalAddress.StreetAddrLine1Display & ", " & _physicalAddress.StreetAddrLine2Display & ", " & _physicalAddress.CityDisplay & ", " & _physicalAddress.StateDisplay & ", " & _physicalAddress.ZipCodeDisplay
End If

Return strPhysicalAddress
End Function

''' <summary>
''' Location and county come from the same cached physical address and are empty when none was
''' found.
''' </summary>
Public Function GetLocation() As String
Dim strLocation As String = String.Empty

If _physicalAddress IsNot Nothing Then
strLocation = _physicalAddress.LocationDisplay
End If

Return strLocation
End Function

Public Function GetCounty() As String
Dim strCounty As String = String.Empty

If _physicalAddress IsNot Nothing Then
strCounty = _physicalAddress.CountyNmDisplay
End If

Return strCounty
End Function

Public Function GetMailingAddress() As String
Dim strMailingAddress As String = String.Empty

If _mailingAddress IsNot Nothing Then
strMailingAddress = _mailingAddress.StreetAddrLine1Display & ", " & _mailingAddress.StreetAddrLine2Display & ", " & _mailingAddress.CityDisplay & ", " & _mailingAddress.StateDisplay & ", " & _mailingAddress.ZipCodeDisplay
End If

Return strMailingAddress
End Function

''' <summary>
''' Five slots: full name, trimmed title, business phone, fax and email. Without a cached primary
''' contact every slot stays Nothing.
''' </summary>
Public Function GetVendorContact() As Array
Dim arrVendorContactInfo(4) As String

If _vendorContact IsNot Nothing Then
arrVendorContactInfo(0) = _vendorContact.FirstName & " " & _vendorContact.LastName
arrVendorContactInfo(1) = _vendorContact.ContactTitle.Trim
arrVendorContactInfo(2) = _vendorContact.BusinessPhoneNumber
arrVendorContactInfo(3) = _vendorContact.BusinessFaxNumber
arrVendorContactInfo(4) = _vendorContact.EmailAddress
End If

Return arrVendorContactInfo
End Function

''' <summary>
''' Only the first operations entry is read; both slots stay Nothing when the list is Nothing.
''' </summary>
Public Function GetOperationInfo() As Array
Dim arrOperationInfo(1) As String

If Me.View.CurrentVendor.cVendorOperationsList IsNot Nothing Then
arrOperationInfo(0) = Me.View.CurrentVendor.cVendorOperationsList(0).FoodStampID
arrOperationInfo(1) = Me.View.CurrentVendor.cVendorOperationsList(0).ScannersCd
End If

Return arrOperationInfo
End Function

''' <summary>
''' Formats the first sales entry's EligibleFoodSales as currency, e.g. 1234.5 becomes "$1,234.50".
''' When the list is Nothing, the empty string is returned unformatted, because CDec would fail on
''' it.
''' </summary>
Public Function GetSalesInfo() As String
Dim strSalesInfo As String = String.Empty
Dim cVendor As cVendor = Me.View.CurrentVendor

If cVendor.cVendorSalesList IsNot Nothing Then
strSalesInfo = cVendor.cVendorSalesList(0).EligibleFoodSales.ToString
End If

If String.IsNullOrEmpty(strSalesInfo) Then
Return strSalesInfo
End If

        Return Format(CDec(strSalesInfo), "$#,##0.00")
End Function

''' <summary>
''' Square footage and register count are read through .Value from the first PG-factor entry and
''' become strings on assignment.
''' </summary>
Public Function GetPGInfo() As Array
Dim arrPGInfo(1) As String
Dim cVendor As cVendor = Me.View.CurrentVendor

If cVendor.cVendorPGFactorsList IsNot Nothing Then
arrPGInfo(0) = cVendor.cVendorPGFactorsList(0).SqFootage.Value
arrPGInfo(1) = cVendor.cVendorPGFactorsList(0).NumOfRegisters.Value
        End If

Return arrPGInfo
End Function

''' <summary>
''' Returns the first status entry's code, or an empty string when the status list is Nothing.
''' </summary>
Public Function GetStatus() As String
Dim strStatus As String = String.Empty

If Me.View.CurrentVendor.cVendorStatusList IsNot Nothing Then
	strStatus = Me.View.CurrentVendor.cVendorStatusList(0).VendorStatusCd
End If

Return strStatus
End Function
End Class
