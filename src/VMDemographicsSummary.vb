Imports Microsoft.Practices.ObjectBuilder
Imports TALMEBEX.VendorManagement.DataModule.Interface.BusinessEntities

''' <summary>
''' Prints the Vendor Demographics Summary of the current vendor. It is a Form because the report
''' path, BasePresenter.GenerateReport, needs one; it is never shown. Built with New it has no
''' presenter and cannot print.
''' </summary>
Public Class VMDemographicsSummary
    Inherits Form
    Implements IVMDemographicsSummary

    ''' <summary>
    ''' Key of the Vendor Demographics Summary among the program's UI outputs.
    ''' </summary>
    Public Const ReportKey As Byte = 1

    Private _presenter As VMDemographicsSummaryPresenter

    <CreateNew()> Public WriteOnly Property Presenter() As VMDemographicsSummaryPresenter
        Set(ByVal value As VMDemographicsSummaryPresenter)
            _presenter = value
            _presenter.View = Me
        End Set
    End Property

    Public ReadOnly Property CurrentVendor() As cVendor Implements IVMDemographicsSummary.CurrentVendor
        Get
            Return _presenter.DataService.Vendor
        End Get
    End Property

    ''' <summary>
    ''' Fills the summary, then hands its values to the report; report errors are shown, not
    ''' thrown.
    ''' </summary>
    Public Sub OnPrintClick() Implements IVMDemographicsSummary.OnPrintClick
        _presenter.SetVendorSummary()
        Dim parameters As New Hashtable
        parameters.Add("VendorID", CurrentVendor.ID)
        parameters.Add("VendorName", CurrentVendor.StoreName)
        parameters.Add("PhysicalAddress", _presenter.GetPhysicalAddress())
        parameters.Add("MailingAddress", _presenter.GetMailingAddress())
        parameters.Add("Location", _presenter.GetLocation())
        parameters.Add("County", _presenter.GetCounty())
        parameters.Add("VendorContact", _presenter.GetVendorContact())
        parameters.Add("OperationInfo", _presenter.GetOperationInfo())
        parameters.Add("SalesInfo", _presenter.GetSalesInfo())
        parameters.Add("PGInfo", _presenter.GetPGInfo())
        parameters.Add("Status", _presenter.GetStatus())
        _presenter.GenerateReport(ReportKey, parameters)
    End Sub

End Class
