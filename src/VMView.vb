Imports TALMEBEX.Infrastructure.Library
Imports TALMEBEX.Infrastructure.Library.SmartParts
Imports TALMEBEX.Infrastructure.Library.ServiceAgent
Imports TALMEBEX.Infrastructure.Interface
Imports Microsoft.Practices.ObjectBuilder
Imports Microsoft.Practices.CompositeUI.SmartParts
Imports SCSFContrib.CompositeUI.WinForms.Workspaces

<SmartPart()> _
Partial Public Class VMView : Inherits UserControl
    Implements IVMView, ISmartPartInfoProvider

#Region "Business area presenter reference"

    ''' <summary>
    ''' Assigned by ObjectBuilder through the CreateNew property; GetSmartPartInfo and OnLoad use
    ''' it, so it must be set before either runs.
    ''' </summary>
    Dim _presenter As VMViewPresenter = Nothing
    Private _access As Boolean

    ''' <summary>
    ''' Gets or sets a reference to the presenter.
    ''' </summary>
    <CreateNew()> Public WriteOnly Property Presenter() As VMViewPresenter
        Set(ByVal value As VMViewPresenter)
            ' set a reference to the presenter
            _presenter = value

            '  set a reference to this view (ourself) in the presenter
            _presenter.View = Me

        End Set
    End Property

#End Region

#Region "Public Constructors"
    ''' <summary>
    ''' Create a new instance.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' this call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#End Region ' Public Constructors

#Region "Public Properties"

    Public Property Access() As Boolean Implements IVMView.Access
        Get
            Return Me._access
        End Get
        Set(ByVal value As Boolean)
            Me._access = value
        End Set
    End Property

#End Region


#Region "SmartPartInfo"

    ''' <summary>
    ''' Asks the presenter for access on every call, so the navigation entry's enabled state follows
    ''' the user's current rights. The result is also kept in _access.
    ''' </summary>
    Public Function GetSmartPartInfo(ByVal smartPartInfoType As System.Type) As ISmartPartInfo Implements ISmartPartInfoProvider.GetSmartPartInfo
        Me._access = _presenter.GetAccess()

        Dim info As New OutlookBarSmartPartInfo()

        info.PreRequestEventTopicName = "PreRequestVM"

        info.Title = "Vendor Management"
        info.EventTopicName = "RequestVM"
        info.Icon = My.Resources.Vendor
        info.Enabled = Me._access
        Return info
    End Function

#End Region


#Region "Overrides"
    ''' <summary>
    ''' The presenter is told the view is ready before the base Load handlers run.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' Tell the presenter we are ready to go.
        _presenter.OnViewReady()
        MyBase.OnLoad(e)
    End Sub


#End Region

End Class
