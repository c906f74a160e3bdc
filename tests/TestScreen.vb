Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.ObjectBuilder
Imports Microsoft.Practices.EnterpriseLibrary.Validation
Imports Microsoft.Practices.EnterpriseLibrary.Validation.Validators
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

''' <summary>
''' Stands in for a vendor-management screen of another module: a view shown in MainWorkspace
''' whose presenter inherits VMPresenter.
''' </summary>
Public Class TestScreen
    Inherits UserControl

    Private _presenter As TestScreenPresenter

    <CreateNew()>
    Public Property Presenter As TestScreenPresenter
        Get
            Return _presenter
        End Get
        Set(value As TestScreenPresenter)
            _presenter = value
            _presenter.View = Me
        End Set
    End Property

    Protected Overrides Sub OnLoad(e As EventArgs)
        _presenter.OnViewReady()
        MyBase.OnLoad(e)
    End Sub

    ''' <summary>Builds the screen in a work item of its own, as a screen module does, and shows it.</summary>
    Public Shared Function Open(shell As TestShell) As TestScreen
        Dim screen = shell.Root.WorkItems.AddNew(Of WorkItem)().SmartParts.AddNew(Of TestScreen)()
        shell.Root.Workspaces("MainWorkspace").Show(screen)
        Application.DoEvents()
        Return screen
    End Function
End Class

''' <summary>Opens to the tests the protected members that screens call.</summary>
Public Class TestScreenPresenter
    Inherits VMPresenter(Of TestScreen)

    Public Function Validate(results As ValidationResults, record As TestRecord, current As cWICBusinessObject, ByRef validSoFar As Boolean) As Boolean
        Return ValidateWicObject(Of TestRecord)(results, record, current, validSoFar)
    End Function

    Public Function ShowResults(results As ValidationResults) As Boolean
        Return ShowValidationResults(results)
    End Function
End Class

''' <summary>A business object with the self-validation rules of a screen.</summary>
<HasSelfValidation()>
Public Class TestRecord
    Inherits cWICBusinessObject

    Public Property Name As String
    Public Property Sales As Decimal

    <SelfValidation()>
    Public Sub Check(results As ValidationResults)
        If String.IsNullOrEmpty(Name) Then results.AddResult(New WICValidationResult("9100", "Name"))
        If Sales > 100000D Then results.AddResult(New WICValidationResult("9101", Sales))
    End Sub
End Class

''' <summary>
''' Answers the message boxes that open while it lives as a user would: reads each dialog, then
''' clicks the next button of the list.
''' </summary>
Public NotInheritable Class UserAnswers
    Implements IDisposable

    Private ReadOnly _timer As New Timer With {.Interval = 20}
    Private ReadOnly _answers As Queue(Of String)
    Private ReadOnly _answered As New HashSet(Of Form)
    ''' <summary>Each dialog as "caption: text [buttons]".</summary>
    Public ReadOnly Seen As New List(Of String)

    Public Sub New(ParamArray answers As String())
        _answers = New Queue(Of String)(answers)
        AddHandler _timer.Tick, AddressOf Answer
        _timer.Start()
    End Sub

    Private Sub Answer(sender As Object, e As EventArgs)
        For Each dialog In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal AndAlso Not _answered.Contains(f)).ToArray()
            _answered.Add(dialog)
            Dim buttons = dialog.Controls.OfType(Of Button)().ToList()
            Dim text = dialog.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(dialog)
            Seen.Add(String.Format("{0}: {1} [{2}]", dialog.Text, text, String.Join("/", buttons.Select(Function(b) b.Text))))
            Dim answer = _answers.Dequeue()
            buttons.Single(Function(b) b.Text = answer).PerformClick()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _timer.Dispose()
    End Sub
End Class

''' <summary>Opens VAPresenter's default area code to the tests.</summary>
Public Class TestAreaPresenter
    Inherits VAPresenter(Of Object)

    Public Function AreaCode() As String
        Return GetDefaultAreaCode()
    End Function
End Class

Public Class StatusItem
    Public Property Status As String
End Class
