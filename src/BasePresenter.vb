Imports System.Reflection
Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports TALMEBEX.EventAtrributes
Imports TALMEBEX.ErrorMessageController.Interface.Services
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities
Imports TALMEBEX.VendorManagement.DataModule.Interface.Services
Imports TALMEBEX.LoginController.Interface.Services
Imports TALMEBEX.Infrastructure.Library.UI
Imports TALMEBEX.Infrastructure.Control
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities


Imports TALMEBEX.SecurityController.Interface.Services
Imports TALMEBEX.SystemParameterController.Interface.Services
Imports TALMEBEX.UIOutPutController.Interface.Services
Imports Microsoft.Practices.EnterpriseLibrary.Validation
Imports System.Text

''' <summary>
''' This is the base for vendor-management presenters. It keeps the validation error text,
''' decides whether to prompt before closing, and tracks whether navigation stays in the same
''' unit of work.
''' </summary>
Public MustInherit Class BasePresenter(Of TView)
    Inherits Presenter(Of TView)
    Implements IUnitOfWork

#Region "Protected members"

    Protected _currentUnitOfWork As String
    Protected _strErrorMsg As StringBuilder
    Protected _systemParameterService As ISystemParameterService

#End Region

#Region "Private members"

    Private _dataService As IVendorManagementDataModuleServices
    Private _uiOutputService As IUIOutputService
    Private _viewAsForm As Form
    Private _viewIsForm As Nullable(Of Boolean)
    Private _wasGoingToSameUnitOfWork As Boolean
    Private _myWorkSpace As WindowWorkspace

#End Region


    Public Sub New()
        MyBase.New()
        _currentUnitOfWork = String.Empty
        _strErrorMsg = New StringBuilder()
    End Sub


#Region "Set UiOutputService and SystemParameterStrvice"
    <ServiceDependency()> _
    Public WriteOnly Property UiOutputService() As IUIOutputService
        Set(ByVal value As IUIOutputService)
            _uiOutputService = value
        End Set
    End Property

    <ServiceDependency()> _
    Public WriteOnly Property SystemParameterService() As ISystemParameterService
        Set(ByVal value As ISystemParameterService)
            _systemParameterService = value
        End Set
    End Property
#End Region


#Region "Event Publication and Subscription"

    'ShowuStautusMessage
    'this event notifies mainform to show the status message, when you need to show message, you call this function
    <EventPublication("StatusUpdate", PublicationScope.Global)> _
    Public Event ShowStatusMessage As EventHandler(Of EventArgs(Of String))

    'this event notifies errormanagement module to show error message, whenever you have error message, call this function
    <EventPublication("ShowMessages", PublicationScope.Global)> _
    Public Event SendMessages As EventHandler(Of EventArgs(Of ClientList(Of cErrorMessage)))

    Protected Sub OnSendMessages(ByVal sender As Object, ByVal e As EventArgs(Of ClientList(Of cErrorMessage)))
        RaiseEvent SendMessages(sender, e)
    End Sub

#End Region

#Region "Publish Events"

#Region "Add/Delete Edit Menu"
    Protected Overridable Sub AddCommands()
        AddSaveButton()
        AddEditMenu()
    End Sub

    <EventPublication("MainMenuEdit", PublicationScope.Global)> _
    Public Event AddMainMenuEdit As EventHandler(Of EventArgs(Of String))

    Protected Sub AddEditMenu()
        RaiseEvent AddMainMenuEdit(Me, New EventArgs(Of String)("Edit"))
    End Sub

    <EventPublication("EditMenuDelete", PublicationScope.Global)> _
    Public Event DeleteEditMenu As EventHandler(Of EventArgs)

    Protected Sub RemoveEditMenu()
        RaiseEvent DeleteEditMenu(Me, New EventArgs)
    End Sub

#End Region
    'The event used to navigate screens
    <EventPublication("simulateNodeClick", PublicationScope.Global)> _
    Public Event SimulateNavigationNodeClick As EventHandler(Of EventArgs)

    Protected Sub OnSimulateNodeClick(ByVal nodeName As String)
        OnSimulateNodeClick(nodeName, String.Empty, Nothing)
    End Sub

    Protected Sub OnSimulateNodeClick(ByVal nodeName As String, ByVal valueName As String, ByVal value As Object)
        Dim args As New NodeClickEventArgs(nodeName)
        args.NodeClickInfo.ValueName = valueName
        args.NodeClickInfo.Value = value
        RaiseEvent SimulateNavigationNodeClick(Me, args)
    End Sub

    'The following code is to let left navigation pane's selected node changed
    'Anytime the VendorClick fires, it changes the selected node of VendorManagement left navigation pane
    <EventPublication("VendorClick", PublicationScope.Global)> _
    Public Event OnVendorClickEvent As EventHandler(Of EventArgs)

    Protected Sub OnVendorClick(NodeName As String)
        'Now it fires the Vendor click event, it changes the selected node in 
        'VendorManagement Left navigation pane
        Dim args As New NodeClickEventArgs(NodeName)
        RaiseEvent OnVendorClickEvent(Me, args)
    End Sub
    Protected Sub OnVendorClick(NodeName As String, vendorData As Boolean)
        'Now it fires the Vendor click event, it changes the selected node in 
        'VendorManagement Left navigation pane
        Dim args As New NodeClickEventArgs(NodeName, Nothing, vendorData)
        RaiseEvent OnVendorClickEvent(Me, args)
    End Sub
#End Region

#Region "Overrides"

    Public Overrides Sub OnViewReady()

        ' CType throws if the "ModalWindows" workspace is not a WindowWorkspace.
        _myWorkSpace = CType((Me.WorkItem.Workspaces("ModalWindows")), WindowWorkspace)

        AddCommands()
        'add save button
        PrepareControls()
        ' HasValidContext is False unless overridden, so by default only the lookup data is
        ' bound.
        If HasValidContext() Then
            BindViewWithContext(False)
        Else
            BindView()
        End If

        ShowSystemMessage()
        'Clear messages
        'System messages and other module don't show UI controls
        Me.ClearAllMessages()

    End Sub


    ''' <summary>
    ''' The functional-area key is cleared before the unit of work is read. Both come from the
    ''' previous navigation and must not leak into the next one.
    ''' </summary>
    Protected Overrides Sub OnViewSet()
        ClearNextFunctionalArea()
        ' NextUnitOfWork is read once here and removed from the root state. After that,
        ' IsGoingToSameUnitOfWork only matches a key that a later navigation sets again.
        _currentUnitOfWork = GetNextUnitOfWorkInRootWorkItem()
        Me.WorkItem.RootWorkItem.State.Remove(
           "NextUnitOfWork")
    End Sub

#End Region

#Region "The default save button and edit button"

    Protected Overridable Sub AddSaveButton()
        MyBase.AddSaveTask("Save", "&Save")
        'Move save button to the first place in toolStrip
        Dim strip As ToolStrip = _saveButton.Owner
        strip.Items.Remove(_saveButton)
        strip.Items.Insert(0, _saveButton)
    End Sub

    Protected Overridable Sub RemoveCommands()
        MyBase.RemoveSaveTask()
        RemoveEditMenu()
    End Sub

#End Region

#Region "Defaul Dialog to ask if it should save the current changes"

    Public Function AskIfShouldSaveChanges() As DialogResult
        Dim errmsg As cErrorMessage = WorkItem.Services.Get(Of IErrorMessageService)().GetErrorMessage(9041)
        Dim dialogButton As MessageBoxButtons = MessageBoxButtons.YesNoCancel
        ' When staying in the same unit of work with errors, No is not offered. The user can
        ' only try to save or cancel.
        If Me.HasValidationErrors() AndAlso Me.IsGoingToSameUnitOfWork() Then
            dialogButton = MessageBoxButtons.OKCancel
        End If
        Return MessageBox.Show(errmsg.PublicErrorDc, "Save Confirmation", dialogButton, MessageBoxIcon.Question)


    End Function

#End Region

#Region "Bind view and Save function for all sub presenter to override"

    'Bind some basic lookup tables to the view
    Protected Overridable Sub BindView()

    End Sub

    'bind actual data to the view
    Protected Overridable Sub BindViewWithContext(ByVal makeReadOnly As Boolean)

    End Sub

    Protected Overrides Function Save() As Boolean
        ' The active control is only written back when no errors are pending, so a bad value
        ' is not pushed into the object again.
        If Not HasValidationErrors() Then
            WriteCurrentValueToSource()
        End If
        SetViewFocus()
        Dim saved As Boolean = False
        ' This is checked again because SetViewFocus and WriteCurrentValueToSource run
        ' subclass and binding code that may refill _strErrorMsg.
        If HasValidationErrors() Then
            MessageBox.Show(_strErrorMsg.ToString(), "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            SetViewContext()
            PrepareToSave()
            SaveData()
            ' After a successful save the view is rebound read-only. CheckAndSave then calls
            ' EndSave, which rebinds it again.
            BindViewWithContext(True)
            saved = True
        End If
        Return saved
    End Function

    Protected Overrides Sub EndSave(ByVal isdone As Boolean)
        If isdone Then
            BindViewWithContext(True)
        End If
        MyBase.EndSave(isdone)
    End Sub

    Protected Overridable Sub SaveData()

    End Sub

#End Region


    Protected Overridable Sub PrepareControls()

    End Sub


    Protected Overridable Function MustAskUserAboutSaving() As Boolean
        Me.SetViewFocus()
        Me.WriteCurrentValueToSource()
        ' The active control is written first so IsDataChanged sees the last typed value,
        ' which may not have reached the object yet.
        Return Me.IsDataChanged AndAlso (Not Me.IsGoingToSameUnitOfWork())
    End Function

#Region "Handle Close View request, Add override if sub view has more actions to do"

    Protected Overridable Sub CloseMyView(ByVal e As EventArgs(Of Boolean))
        ' e.Data tells the publisher whether the view agreed to close.
        e.Data = Me.CheckAndSave()
        If e.Data Then
            Me.OnCloseView()
        End If
    End Sub

    Protected Function CheckAndSave() As Boolean
        Dim canCloseView As Boolean = True
        If Me.MustAskUserAboutSaving Then
            Dim res As DialogResult = Me.AskIfShouldSaveChanges

            ' Returns whether the view may close. Cancel keeps it open, No closes without
            ' saving, and Yes or OK closes only if Save succeeds.
            Select Case res
                Case System.Windows.Forms.DialogResult.OK, Global.System.Windows.Forms.DialogResult.Yes
                    canCloseView = Me.Save()
                    Me.EndSave(canCloseView)

                Case System.Windows.Forms.DialogResult.No
                    canCloseView = True
                Case System.Windows.Forms.DialogResult.Cancel
                    canCloseView = False
            End Select
        ElseIf Me.IsGoingToSameUnitOfWork() AndAlso Me.HasValidationErrors() Then
            canCloseView = Me.Save()
            Me.EndSave(canCloseView)
        End If
        Return canCloseView
    End Function

#End Region

#Region "Handle validation errors for all sub classes"

    Public Overridable Sub ClearAllMessages()
        Dim errors As New ClientList(Of cErrorMessage)
        ' Setting Length to 0 empties the builder, so HasValidationErrors becomes False.
        _strErrorMsg.Length = 0
        ' An empty list is sent so the error module clears what it shows.
        OnSendMessages(Me, New EventArgs(Of ClientList(Of cErrorMessage))(errors))
    End Sub

    Protected Overridable Function ConvertValidationResults(ByVal valResults As ValidationResults) As ClientList(Of cErrorMessage)
        Dim errorManageService As IErrorMessageService = Me.WorkItem.Services.Get(Of IErrorMessageService)(True)
        Dim cErrorMsgs As New ClientList(Of cErrorMessage)

        Dim res As WICValidationResult
        Dim errMsg As cErrorMessage
        ' This is reset on each call, so HasValidationErrors reflects only the latest
        ' validation results.
        _strErrorMsg.Length = 0
        For Each res In valResults
            'According to the error code, let's find out the error message
            errMsg = errorManageService.GetErrorMessage(Convert.ToInt32(res.Message))
            'Error message fromat like this: This is {0}, {1}, {2}
            'Here we replace the placeholder with the concret values
            errMsg.PublicErrorDc = String.Format(errMsg.PublicErrorDc, res.Parameters)
            'Just found out all the errors happens on client side form validation, 
            'it's not the error message engine called
            If Not errMsg.MessageBoxType.HasValue OrElse errMsg.MessageBoxType.Value = MessageBoxIcon.Error Then
                _strErrorMsg.AppendLine(errMsg.PublicErrorDc)
            End If
            cErrorMsgs.Add(errMsg)
        Next
        Return cErrorMsgs
    End Function


#End Region

#Region "Get Current User Information and other System parameters value"

    ''' <summary>
    ''' This is empty until OnViewSet runs, and Nothing after Dispose.
    ''' </summary>
    Public ReadOnly Property CurrentUnitOfWork() As String
        Get
            Return _currentUnitOfWork
        End Get
    End Property

    Public Function CurrentUserGuid() As Guid
        Return LoginService.GetStfpID()
    End Function

    Public Function CurrentUserName() As String
        Return LoginService.GetUserName(CurrentUserGuid)
    End Function

#End Region

#Region "Get cached data reference"
    ''' <summary>
    ''' Get Reference to the data layer so he can put stuff in it
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <ServiceDependency()> _
    Public Property DataService() As IVendorManagementDataModuleServices
        Get
            Return _dataService
        End Get
        Set(ByVal value As IVendorManagementDataModuleServices)
            _dataService = value
        End Set
    End Property

#End Region

#Region "Delegate to view"

#Region "Clear members"
    ''' <summary>
    ''' The base is disposed first, then the fields are released. The presenter must not be used
    ''' after this.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)

        If disposing Then
            _currentUnitOfWork = Nothing
            _dataService = Nothing

            _strErrorMsg = Nothing

            _viewAsForm = Nothing
            _viewIsForm = Nothing
        End If
    End Sub

#End Region


#End Region


#Region "Report function"

    Public Overloads Sub GenerateReport(ByVal uiOutputKey As Byte, ByVal parameters As Hashtable)
        ' This needs the view to be a Form, because ViewAsForm is Nothing otherwise. Report
        ' errors are shown, not rethrown, and the cursor is reset afterwards.
        Me.ViewAsForm.Cursor = Cursors.WaitCursor
        Try
            Me._uiOutputService.PrintUIOutput(uiOutputKey, parameters)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Report error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Me.ViewAsForm.Cursor = Cursors.Default
    End Sub

    Public Overloads Sub GenerateReport(ByVal uiOutputKey As Byte, ByVal parameters As Dictionary(Of Object, Object), ByVal landscape As Boolean)
        Me.ViewAsForm.Cursor = Cursors.WaitCursor
        Try
            Me._uiOutputService.PrintUIOutput(uiOutputKey, parameters, landscape)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Report error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Me.ViewAsForm.Cursor = Cursors.Default
    End Sub

#End Region


#Region "Security check function"

    Private Function SecurityService() As ISecurityService
        Return WorkItem.Services.Get(Of ISecurityService)(True)
    End Function

    ''' <summary>
    ''' Get View Access for a unit
    ''' </summary>
    ''' <param name="unitName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetAccess(ByVal unitName As String) As IUnitAccess
        Return Me.SecurityService.GetUnitPermission(unitName)
    End Function

    Public Function GetAccess(ByVal unitName As String, ByVal localAgencyId As Guid) As IUnitAccess
        Return Me.SecurityService.GetUnitPermission(unitName, localAgencyId)
    End Function

    Public Function GetUpdatePermissionLevel(ByVal unitName As String) As Level

        Return Me.SecurityService.GetUpdatePermissionLevel(unitName)
    End Function

    Public Function GetViewPermissionLevel(ByVal unitName As String) As Level
        Return Me.SecurityService.GetViewPermissionLevel(unitName)
    End Function

    Public Function GetAccess(ByVal businessArea As String, ByVal unitName As String, ByVal localAgencyId As Guid) As IUnitAccess
        Return Me.SecurityService.GetUnitPermission(businessArea, unitName, localAgencyId)
    End Function

    Public Function GetAccessACH(ByVal unitName As String, ByVal localAgencyId As Guid) As IUnitAccess
        ' The business area is always "VM" here, whatever area the caller works in.
        Return Me.SecurityService.GetUnitPermission("VM", unitName, localAgencyId)

    End Function
    ''' <summary>
    ''' We need this function because the following scenario.
    ''' For Cache Configuration, we need to find out user's vendor management permission
    ''' for each unit no matter whether user access fraud cases through vendor management
    ''' </summary>
    ''' <param name="unitName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAccessForVM(ByVal unitName As String) As IUnitAccess
        Return Me.SecurityService.GetUnitPermission("VM", unitName)
    End Function

    Public Function GetExecutePermissionLevel(ByVal unitName As String) As Level
        Return Me.SecurityService.GetExecutePermissionLevel("VM", unitName)
    End Function


#End Region

#Region "Get Child to validate helper function"
    Public Function GetChildToValidate(Of ParentType, ChildType)(ByVal currentObject As ParentType, ByVal grid As WICDataGridView) As ChildType
        Return GetChildToValidate(Of ChildType)(currentObject, grid)
    End Function
    Public Function GetChildToValidate(Of ChildType)(ByVal currentObject As Object, ByVal grid As WICDataGridView) As ChildType
        ' When user initiates a delete action by clicking the grid's delete 
        'button then this function helps to get the object to validate.
        Dim currentChild As Object = Nothing
        If (grid.CurrentRow IsNot Nothing) Then
            currentChild = grid.CurrentRow.DataBoundItem
        End If
        ' If the current row already holds currentObject, it is returned as the child.
        ' Otherwise the editing row's item is used only when RowEditing points at an existing,
        ' not yet valid row.
        If currentObject IsNot currentChild Then
            '-- Case - when adding a new row.
            If grid.RowEditing = -1 OrElse grid.RowEditing >= grid.Rows.Count OrElse grid.RowValid Then
                currentChild = Nothing
            Else
                '-- Case When the user clicks on the editing row.
                currentChild = CType(grid.Rows(grid.RowEditing).DataBoundItem, ChildType)
            End If
        End If
        Return currentChild
    End Function

    Public Function GetParentToValidate(Of ParentType)(ByVal currentObject As Object, ByVal currentParent As ParentType) As ParentType
        'Code is based on Grid_selection changed event.
        Dim GetParent As ParentType
        ' The match is on the exact type, so a subclass of ParentType does not count and
        ' currentParent is returned.
        If currentObject IsNot Nothing AndAlso currentObject.GetType().AssemblyQualifiedName = GetType(ParentType).AssemblyQualifiedName Then
            GetParent = currentObject
        Else
            GetParent = currentParent
        End If
        Return GetParent
    End Function

#End Region


#Region "Delete Confirmation Checking for Selection Changed and bulk data deletion"
    Public Function GetDeleteConfirmation(ByVal typeDisplayName As String) As Boolean
        Dim errMsg As cErrorMessage = WorkItem.Services.Get(Of IErrorMessageService)().GetErrorMessage(9040)
        ' The message text takes typeDisplayName as its {0} placeholder.
        errMsg.PublicErrorDc = String.Format(errMsg.PublicErrorDc, typeDisplayName)
        Dim answer As DialogResult = MessageBox.Show(errMsg.PublicErrorDc, "Delete Confirmation", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

        ' Only Yes confirms the delete.
        Return answer.Equals(DialogResult.Yes)
    End Function


#End Region

#Region "Unit Of Work helper function"

    ''' <summary>
    ''' Find out who is the next visitor
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetNextFunctionalArea() As String
        Dim nextFunctionalArea As String = String.Empty
        ' Here a missing State is tolerated. GetNextUnitOfWorkInRootWorkItem does not check
        ' for it.
        If Not Me.WorkItem.RootWorkItem.State Is Nothing AndAlso Not Me.WorkItem.RootWorkItem.State([Constants].Presenter.NextFunctionalArea) Is Nothing Then
            nextFunctionalArea = Me.WorkItem.RootWorkItem.State([Constants].Presenter.NextFunctionalArea).ToString()
        End If
        Return nextFunctionalArea
    End Function

    Protected Function GetNextUnitOfWorkInRootWorkItem() As String
        Dim nextUOW As String = String.Empty
        If Not Me.WorkItem.RootWorkItem.State([Constants].Presenter.NextUnitOfWork) Is Nothing Then
            nextUOW = Me.WorkItem.RootWorkItem.State([Constants].Presenter.NextUnitOfWork).ToString()
        End If
        Return nextUOW
    End Function


    Private Sub ClearNextFunctionalArea()
        Me.WorkItem.RootWorkItem.State.Remove([Constants].Presenter.NextFunctionalArea)
    End Sub


#End Region


#Region "Check if has Validation Errors and if current screen has context"
    Public Function HasValidationErrors() As Boolean
        Return _strErrorMsg.Length > 0
    End Function

    Protected Overridable Function HasValidContext() As Boolean
        Return False
    End Function
#End Region


#Region "Check if a sub presenter has data changed and if the next visit is itself"

    Protected Overridable Function IsDataChanged() As Boolean
        Return False
    End Function

    Protected Overridable ReadOnly Property IsGoingToSameUnitOfWork() As Boolean Implements IUnitOfWork.IsGoingToSameUnitOfWork
        Get
            Dim goingToSameUnitOfWork As Boolean = False
            ' True only when the next functional area is "VM" and both unit-of-work names are
            ' non-empty and equal ignoring case. For example, area "vm", current "Vendor" and
            ' next "VENDOR" give True. The result is also stored in _wasGoingToSameUnitOfWork
            ' on every read.
            If GetNextFunctionalArea.Equals("VM", StringComparison.InvariantCultureIgnoreCase) AndAlso
               CurrentUnitOfWork IsNot Nothing AndAlso CurrentUnitOfWork.Length > 0 AndAlso
               GetNextUnitOfWorkInRootWorkItem.Length > 0 Then
                goingToSameUnitOfWork = CurrentUnitOfWork.Equals(GetNextUnitOfWorkInRootWorkItem, StringComparison.InvariantCultureIgnoreCase)
            End If
            _wasGoingToSameUnitOfWork = goingToSameUnitOfWork
            Return goingToSameUnitOfWork
        End Get
    End Property


#End Region

#Region "Get login object for many sub presenter to use"

    Private Function LoginService() As ILoginService
        Return WorkItem.Services.Get(Of ILoginService)(True)
    End Function

#End Region

#Region "Make an item current in a specific table(ListView, ComboBox, DataGrid)"
    Public Sub MakeCurrent(bs As System.Windows.Forms.BindingSource, id As Guid)
        MakeCurrent(bs, id, "ID")
    End Sub

    Public Sub MakeCurrent(bs As System.Windows.Forms.BindingSource, id As Guid, idName As String)
        Dim idInfo As PropertyInfo = Nothing
        Dim obj As Object = Nothing
        Dim currentId As Guid = Guid.Empty

        ' currentId starts as Guid.Empty, so an empty id never searches. When no item matches,
        ' the position is left unchanged.
        If Not currentId.Equals(id) Then
            For i As Int32 = 0 To bs.Count - 1
                obj = bs(i)
                ' The property is resolved from the first item's type only, so all items must
                ' share that type. The property must be a Guid, or DirectCast throws.
                If idInfo Is Nothing Then idInfo = obj.GetType().GetProperty(idName, BindingFlags.Instance Or BindingFlags.Public)
                currentId = DirectCast(idInfo.GetValue(obj, Nothing), Guid)
                If currentId = id Then
                    bs.Position = i
                    Exit For
                End If
            Next
        End If
    End Sub
#End Region


#Region "Subsciber form view to Close their view"
    <EventSubscription("Close", Thread:=ThreadOption.UserInterface)> _
    Public Sub OnClose(ByVal sender As Object, ByVal e As EventArgs(Of Boolean))
        CloseMyView(e)
    End Sub

    <EventSubscription("CloseYourView", Thread:=ThreadOption.UserInterface)> _
    Public Sub OnCloseMyView(ByVal sender As Object, ByVal e As EventArgs(Of Boolean))
        CloseMyView(e)
    End Sub


#End Region

#Region "Do some things before close the view"

    Protected Overridable Sub ResetContext()

    End Sub

    Public Overridable Sub OnCloseView()
        'Clear error messages
        ClearAllMessages()
        ' The context is kept when the next screen is the same unit of work, so that screen
        ' can reuse it.
        If Not IsGoingToSameUnitOfWork() Then
            ResetContext()
        End If

        'Remove view
        CloseView()
        'Remove commands
        RemoveCommands()
        'Remove system message
        RemoveSystemMessage()
        'If the view is a UserControl, user may call Dispose function to dispose it
        'Else the view frm is a form, CloseView function calls form's close function
        'and form releases resource in its close function in its code 
        If TypeOf Me.View Is IDisposable Then
            CType(View, IDisposable).Dispose()
        End If
        'Dispose presenter
        Me.Dispose()
    End Sub

#End Region

#Region "Manage vendor list"
    Public Sub OnShowGridCboColumn(Of ItemType)(ByVal columnControl As Control, ByVal list As ClientList(Of ItemType))
        Dim cbo As ComboBox = CType(columnControl, ComboBox)
        ' The selected item is read before DataSource is replaced, because rebinding changes
        ' the selection.
        Dim cbm As ItemType = CType(cbo.SelectedItem, ItemType)
        cbo.DataSource = list
        Dim statusProperty As PropertyInfo = Nothing
        Dim pi As PropertyInfo
        For Each pi In GetType(ItemType).GetProperties(BindingFlags.Instance Or BindingFlags.Public)
            ' The property name is matched ignoring case. An item whose status is "D", or no
            ' item, is not selected again.
            If (pi.Name.ToUpperInvariant().Equals("STATUS")) Then
                statusProperty = pi
                Exit For
            End If
        Next
        If (statusProperty IsNot Nothing AndAlso cbm IsNot Nothing AndAlso statusProperty.GetValue(cbm, Nothing) IsNot Nothing AndAlso statusProperty.GetValue(cbm, Nothing).ToString() <> "D") Then
            cbo.SelectedItem = cbm
        Else
            cbo.SelectedItem = 0
        End If
    End Sub

#End Region

#Region "Handle Child Presenter Initialize and set View Context"

    ''' <summary>
    ''' Assign the newly created presenter's View and other members to current presenter
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub SetViewFocus()

    End Sub

    Public Overridable Sub SetViewContext()
    End Sub

#End Region

#Region "To Handle Validation Related Error Message"

    Protected Function ShowValidationResults(ByVal valResults As ValidationResults) As Boolean
        Return ShowValidationResults(valResults, True)
    End Function

    Protected Function ShowValidationResults(ByVal valResults As ValidationResults, ByVal sendMessages As Boolean) As Boolean
        'Any error message on screen shows by this function
        Dim errors As ClientList(Of cErrorMessage) = ConvertValidationResults(valResults)
        'Sometimes we need not send message to show error message, such as OK.  See ValidateWicObject function
        'SendMessages is true by default, most of errors need to be sent to show
        If sendMessages Then
            OnSendMessages(Me, New EventArgs(Of ClientList(Of cErrorMessage))(errors))
        End If
        ' Returns True when no blocking message was found, even if non-blocking ones were
        ' sent.
        Return _strErrorMsg.Length = 0

    End Function

    Protected Function ValidateWicObject(Of ObjectType As cWICBusinessObject)(ByVal valResults As ValidationResults, ByVal wicObject As ObjectType, currentObject As cWICBusinessObject, ByRef isValidSoFar As Boolean) As Boolean

        If Not ValidateWicObject(Of ObjectType)(valResults, wicObject) Then
            ' isValidSoFar only turns False when the failing object is the current one. Once
            ' False, it stays False for the rest of the caller's sequence.
            If isValidSoFar AndAlso currentObject Is wicObject Then
                isValidSoFar = False
            End If
        End If
        Return isValidSoFar
    End Function


    'This function will return the Error Message corresponding to the Error code.
    Function GetErrorMessage(ByVal errorCode As Integer) As String
        Dim MessageString As String = String.Empty
        Dim ErrorService As IErrorMessageService = Me.WorkItem.Services.Get(Of IErrorMessageService)(True)
        Dim cErrorMessage As cErrorMessage = ErrorService.GetErrorMessage(errorCode)
        ' An empty string is returned when the service has no message for the code.
        If (cErrorMessage IsNot Nothing) Then
            MessageString = cErrorMessage.PublicErrorDc
        End If
        Return MessageString
    End Function
#End Region

#Region "To handle validate a wic object, specially for Non Grid control"
    'This function will call the WIC Validate function for each user actions when user changing the field is coming out.
    Private Function ValidateWicObject(Of ObjectType As cWICBusinessObject)(ByVal valResults As ValidationResults, ByVal wicObject As ObjectType) As Boolean
        Dim objectResults As ValidationResults = Nothing
        Dim isValid As Boolean = True

        If Not wicObject Is Nothing Then
            objectResults = Validation.Validate(Of ObjectType)(wicObject)
            valResults.AddAllResults(objectResults)
            isValid = objectResults.IsValid
            If Not isValid Then
                isValid = True
                Dim errorManageService As IErrorMessageService = Me.WorkItem.Services.Get(Of IErrorMessageService)(True)
                ' This scans every result in valResults, including ones added by earlier
                ' calls, not only this object's results. An earlier blocking error makes this
                ' return False even when this object only has non-blocking ones.
                For Each res As WICValidationResult In valResults
                    Dim errMsg As cErrorMessage = errorManageService.GetErrorMessage(Convert.ToInt32(res.Message))
                    ' Only a message with no MessageBoxType or with the Error type counts as
                    ' blocking. The same rule is used in ConvertValidationResults, so both
                    ' must change together.
                    If (Not errMsg.MessageBoxType.HasValue OrElse errMsg.MessageBoxType.Value = MessageBoxIcon.Error) Then
                        isValid = False
                        Exit For
                    End If
                Next
            End If
        End If
        Return isValid
    End Function
#End Region

#Region "Handle Form related logic"

    ''' <summary>
    ''' Cast current view to a form if current view is a form
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected ReadOnly Property ViewAsForm() As Form
        Get
            ' The form is cached on first use, so a view set later is not picked up. A view
            ' that is not a Form is looked up again on each call.
            If _viewAsForm Is Nothing AndAlso TypeOf View Is Form Then
                _viewAsForm = TryCast(View, Form)
            End If
            Return _viewAsForm
        End Get
    End Property

    ''' <summary>
    ''' Check if current view is a form in hashtable
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected ReadOnly Property ViewIsForm() As Boolean
        Get
            ' The answer is computed once and kept until Dispose.
            If _viewIsForm Is Nothing Then
                _viewIsForm = ViewAsForm IsNot Nothing
            End If
            Return CType(_viewIsForm, Boolean)
        End Get
    End Property

#Region "Write current value in the ActiveControl to its corresponding object"
    'Trigger action outside current control, like, go to a different screen, might happens before its value changed event fires.
    'So System can't catch the change and write the change back to data backend.
    'So we need to write value of current control to its backend object explicity.  This function does this work. Basically, this function
    'triggers two events manually, one is Leave event, another is DataSourceUpdating event.  After these two events fired, data is saved on
    'the business object corresponding to current control.  Before this, Value Changed event of this current control fired automatically.
    Public Sub WriteCurrentValueToSource()

        'Many screens use PopUpForm.  We don't want to do this for popup form
        'View of popup form is not form
        If ViewIsForm AndAlso ViewAsForm.ActiveControl IsNot Nothing AndAlso ViewAsForm.ActiveControl.DataBindings.Count > 0 Then

            Dim inumerator As System.Collections.IEnumerator
            ' With several bindings, each is written. Bindings whose update mode is Never are
            ' skipped in both branches.
            If ViewAsForm.ActiveControl.DataBindings.Count > 1 Then
                inumerator = ViewAsForm.ActiveControl.DataBindings.GetEnumerator()
                Try
                    While inumerator.MoveNext
                        Dim b As System.Windows.Forms.Binding = CType(inumerator.Current, System.Windows.Forms.Binding)
                        If b.DataSourceUpdateMode <> System.Windows.Forms.DataSourceUpdateMode.Never Then
                            b.WriteValue()
                        End If
                    End While
                Finally
                    If TypeOf (inumerator) Is System.IDisposable Then
                        TryCast(inumerator, System.IDisposable).Dispose()
                    End If
                End Try
            Else
                Dim b As System.Windows.Forms.Binding = ViewAsForm.ActiveControl.DataBindings(0)
                If b.DataSourceUpdateMode <> System.Windows.Forms.DataSourceUpdateMode.Never Then
                    b.WriteValue()
                End If
            End If
        End If
    End Sub

#End Region

#End Region

#Region "Prepare to save--set value, validate data client side"

    ''' <summary>
    ''' Write value on current screen to current object firstly
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub PrepareToSave()

    End Sub


#End Region

#Region "Status Message functions"
    Public Sub DisplayStatusMessage(ByVal message As String, ByVal cursor As System.Windows.Forms.Cursor)
        ' A wait cursor locks the mouse and any other cursor unlocks it, so callers pair
        ' WaitCursor with Default.
        If cursor.Equals(Cursors.WaitCursor) Then
            LockMouse()
        Else
            UnLockMouse()
        End If
        RaiseEvent ShowStatusMessage(Me, New EventArgs(Of String)(message))
        ' DoEvents lets the status bar repaint before long work continues, but it also runs
        ' any other queued UI events here.
        System.Windows.Forms.Application.DoEvents()
    End Sub

#End Region


#Region "Properties"

    Public ReadOnly Property MyWorkspace As WindowWorkspace
        Get
            Return _myWorkSpace
        End Get
    End Property

#End Region

End Class
