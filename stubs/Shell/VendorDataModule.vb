' Stand-in for the vendor-management data module, whose server is ServerData: it keeps the
' current vendor or RSR record and publishes VendorChanged when that record changes.
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports TALMEBEX.VendorManagement.DataModule.Interface.Services
Imports TALMEBEX.VendorManagement.DataModule.Interface.BusinessEntities

Public Class VendorDataModule
    Implements IVendorManagementDataModuleServices

    Private ReadOnly _server As ServerData

    Public Sub New(server As ServerData)
        _server = server
    End Sub

    <EventPublication("VendorChanged", PublicationScope.Global)>
    Public Event VendorChanged As EventHandler

    Public ReadOnly Property Vendor As cVendor Implements IVendorManagementDataModuleServices.Vendor
    Public ReadOnly Property VendorRSR As cVendorRSR Implements IVendorManagementDataModuleServices.VendorRSR
    Public ReadOnly Property Data As DataSet Implements IVendorManagementDataModuleServices.Data
    Public ReadOnly Property DataRSR As DataSet Implements IVendorManagementDataModuleServices.DataRSR
    Public Property UnitName As String Implements IVendorManagementDataModuleServices.UnitName

    Public ReadOnly Property ARFCutoffDate As Date? Implements IVendorManagementDataModuleServices.ARFCutoffDate
        Get
            Dim value = _server.Parameter("EBT.ARFCutoffDate")
            Return If(value Is Nothing, Nothing, CType(Date.Parse(value, CultureInfo.InvariantCulture), Date?))
        End Get
    End Property

    Private Function VendorRow(id As Guid) As XElement
        Return _server.Data.<cVendor>.FirstOrDefault(Function(v) v.@ID = id.ToString())
    End Function

    Private Function RSRRow(rsr As cVendorRSR) As XElement
        Return _server.Data.<cVendorRSR>.FirstOrDefault(Function(r) r.@ID = rsr.ID.ToString() AndAlso CDate(r.@RecordedDt) = rsr.RecordedDt.Value)
    End Function

    Private Shared Function ToDataSet(row As XElement) As DataSet
        Dim data As New DataSet()
        data.ReadXml(row.CreateReader())
        Return data
    End Function

    ''' <summary>Silent: no VendorChanged is published for a new vendor.</summary>
    Public Sub CreateNewVendor() Implements IVendorManagementDataModuleServices.CreateNewVendor
        _VendorRSR = Nothing
        _DataRSR = Nothing
        _Vendor = New cVendor With {.ID = Guid.NewGuid(), .LA_ID = New Guid(_server.Clinic.@LA_ID), .isNew = True, .IsCurrentlyHighRisk = "No"}
        _Data = New DataSet()
    End Sub

    Public Sub ClearVendorDataset() Implements IVendorManagementDataModuleServices.ClearVendorDataset
        _Vendor = Nothing
        _Data = Nothing
        _VendorRSR = Nothing
        _DataRSR = Nothing
        NotifyVendorChanged()
    End Sub

    Public Sub GetVendor(id As Guid) Implements IVendorManagementDataModuleServices.GetVendor
        Dim row = VendorRow(id)
        If row Is Nothing Then Return
        _Vendor = ServerData.Fill(Of cVendor)(row)
        _Data = ToDataSet(row)
        NotifyVendorChanged()
    End Sub

    ''' <summary>Loads the vendor's RSR record recorded between the two dates.</summary>
    Public Sub GetVendorRSR(id As Guid, startDate As Date, endDate As Date) Implements IVendorManagementDataModuleServices.GetVendorRSR
        Dim row = _server.Data.<cVendorRSR>.FirstOrDefault(Function(r) r.@ID = id.ToString() AndAlso CDate(r.@RecordedDt) >= startDate AndAlso CDate(r.@RecordedDt) <= endDate)
        If row Is Nothing Then Return
        _VendorRSR = ServerData.Fill(Of cVendorRSR)(row)
        _DataRSR = ToDataSet(row)
        NotifyVendorChanged()
    End Sub

    Public Function IsEbtFoodDelivery() As Boolean Implements IVendorManagementDataModuleServices.IsEbtFoodDelivery
        Return String.Equals(_server.Parameter("System.FoodBenefitDeliveryMethod")?.Trim(), "EBT", StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>Nothing when the EBT.Online parameter is not set.</summary>
    Public Function IsOnlineEBT() As Boolean? Implements IVendorManagementDataModuleServices.IsOnlineEBT
        Dim value = _server.Parameter("EBT.Online")
        Return If(value Is Nothing, Nothing, CType(value.Trim().Equals("YES", StringComparison.OrdinalIgnoreCase), Boolean?))
    End Function

    Public Function EBTDeliveryHost() As String Implements IVendorManagementDataModuleServices.EBTDeliveryHost
        Return _server.Parameter("EBT.DeliveryHost")
    End Function

    Public Sub NotifyVendorChanged() Implements IVendorManagementDataModuleServices.NotifyVendorChanged
        RaiseEvent VendorChanged(Me, EventArgs.Empty)
    End Sub

    ''' <summary>Reads the vendor's status description from the server again.</summary>
    Public Sub RefreshVendorStatusDc() Implements IVendorManagementDataModuleServices.RefreshVendorStatusDc
        If Vendor Is Nothing Then Return
        Dim row = VendorRow(Vendor.ID)
        If row IsNot Nothing Then Vendor.StatusLongDc = row.@StatusLongDc
    End Sub

    Public Sub SaveVendor() Implements IVendorManagementDataModuleServices.SaveVendor
        Vendor.isNew = False
        Vendor.CheckIfSaveNeeded = False
        _server.Save(Vendor, VendorRow(Vendor.ID))
    End Sub

    Public Sub SaveVendorRSR() Implements IVendorManagementDataModuleServices.SaveVendorRSR
        VendorRSR.CheckIfSaveNeeded = False
        _server.Save(VendorRSR, RSRRow(VendorRSR))
    End Sub
End Class
