' Builds and maintains a row of bold labels on the work item's "MainToolbar" extension site that
' show the current vendor's ID and name, status, as-of date, peer group and high-risk flag. Add
' creates the labels once, switches their tool strip to Flow layout and calls Refresh, which
' copies values from the data service's Vendor and then its VendorRSR. Remove takes the labels off
' the site and restores the strip's layout, and Dispose calls Remove before releasing its
' references. The labels live in a Hashtable reached through Constants.Presenter and keyed by
' name, so Refresh and Remove find them by the keys Add used.
Imports TALMEBEX.VendorManagement.DataModule.Interface.BusinessEntities
Imports TALMEBEX.VendorManagement.DataModule.Interface.Services
Imports Microsoft.Practices.CompositeUI
Imports System.Collections
Imports TALMEBEX.Infrastructure.Controls

Public Class VMHeaderManager
    Implements IDisposable

    Private _dataService As IVendorManagementDataModuleServices
    Private _disposedValue As Boolean = False
    ''' <summary>
    ''' Bold 8.25-point Tahoma, applied to every header label by the last AddLabel overload.
    ''' </summary>
    Private _font As New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Private _owner As IUnitOfWork
    ''' <summary>
    ''' The strip that owns the labels: captured on the first AddLabel or taken from an existing
    ''' label in Add, and used by Remove to restore the layout.
    ''' </summary>
    Private _toolStrip As ToolStrip
    Private _workItem As WorkItem


    Friend Sub New(ByVal dataService As IVendorManagementDataModuleServices, ByVal workitem As WorkItem, ByVal owner As IUnitOfWork)
        _dataService = dataService
        _owner = owner
        _workItem = workitem
    End Sub


#Region " IDisposable Support "
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me._disposedValue Then
            If disposing Then
                ' Remove runs first because it still needs _workItem to reach the toolbar site;
                ' the references are cleared only afterwards.
                Remove()

                Me._dataService = Nothing

                _font = Nothing

                Me._workItem = Nothing
            End If

        End If
        Me._disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
    ''' <summary>
    ''' Value placeholder with empty text and Color.Empty, so the label is left-aligned and keeps
    ''' the default fore color until Refresh fills it.
    ''' </summary>
    Private Overloads Sub AddLabel(ByVal name As String, ByVal length As Int32)
        AddLabel(name, "", Color.Empty, length)
    End Sub
    ''' <summary>
    ''' Caption label with fixed text drawn in blue and, because the text is non-empty,
    ''' right-aligned against the value that follows it.
    ''' </summary>
    Private Overloads Sub AddLabel(ByVal name As String, ByVal length As Int32, ByVal text As String)
        AddLabel(name, text, Color.Blue, length)
    End Sub
    Private Overloads Sub AddLabel(ByVal name As String, ByVal text As String, ByVal forecolor As Color, ByVal length As Int32)

        ' Height is fixed at 22 and only the width varies; AutoSize is turned off below so these
        ' sizes hold.
        Dim labelSize As New Size(length, 22)
        Dim align As ContentAlignment = ContentAlignment.MiddleRight
        If text.Length = 0 Then align = ContentAlignment.MiddleLeft
        AddLabel(name, text, forecolor, labelSize, align)
    End Sub
    Private Overloads Sub AddLabel(ByVal name As String, ByVal text As String, ByVal forecolor As Color, ByVal size As Size, ByVal textAlign As ContentAlignment)
        Dim headerLabel As New ToolStripLabel()

        With headerLabel
            .Text = text
            .Font = _font
            .Size = size
            .AutoSize = False
            .TextAlign = textAlign

            ' Color.Empty means no colour was chosen, so placeholders keep the strip's default
            ' fore color.
            If Not forecolor.Equals(Color.Empty) Then .ForeColor = forecolor
        End With

        Me._workItem.UIExtensionSites("MainToolbar").Add(Of ToolStripLabel)(headerLabel)

        ' Hashtable.Add throws on a duplicate key, which is why Add creates labels only when the
        ' table is empty.
        Labels.Add(name, headerLabel)

        ' Owner is the strip the site placed the label on; only the first label's owner is kept.
        If Me._toolStrip Is Nothing Then Me._toolStrip = headerLabel.Owner

    End Sub


    Public Sub Add()

        ' Labels are created only when the table is empty; otherwise they already exist and only
        ' the strip reference is recovered.
        If Labels.Count = 0 Then

            Dim length As Int32 = 25
            Dim size As Int32 = 5

            ' Widths: 25 + 50 + 5 = 80 for the vendor caption, then 55, 45 and 30 for the other
            ' captions and 25 for the high-risk value.
            AddLabel("VendorLabelHeader", length + 50 + size, "Vendor:")
            AddLabel("VenderLabelValue", 400)
            AddLabel("StatusLabelHeader", 50 + size, "Status:")
            AddLabel("StatusLabelValue", 135)
            AddLabel("AsOfLabelHeader", 40 + size, "As of:")
            AddLabel("AsOfLabelValue", 75)
            AddLabel("PGLabelHeader", 25 + size, "PG:")
            AddLabel("PGLabelValue", 75)
            AddLabel("HRLabelValue", 20 + size)

            ' Flow layout marks the labels as present; Remove checks for
            ' HorizontalStackWithOverflow to tell whether it has already run.
            Me._toolStrip.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow

        Else
            ' Any one label will do, since they all sit on the same strip, so the loop exits after
            ' the first.
            For Each Label As Object In Labels.Values
                Me._toolStrip = CType(Label, ToolStripLabel).Owner
                Exit For
            Next
        End If

        Me.Refresh()

    End Sub


    ''' <summary>
    ''' Backed by Constants.Presenter rather than by this instance, so the table outlives this
    ''' manager and is what Add finds non-empty on a later call.
    ''' </summary>
    Private Property Labels() As Hashtable
        Get
            Return Constants.Presenter.StatusBarLabels
        End Get
        Set(ByVal value As Hashtable)
            Constants.Presenter.StatusBarLabels = value
        End Set
    End Property

    Friend Sub Refresh()
        ' Does nothing before Add has created the labels or after Remove has cleared them.
        If Not Labels Is Nothing AndAlso Labels.Count > 0 Then

            If Not Me._dataService.Vendor Is Nothing Then
                'If a vendor has a & in its name, then the ToolstripLabel displays it as a keyboard shortcut - thus doubling the & removes the keyboard shortcut behavior
                If Not Me._dataService.Vendor.StoreName Is Nothing AndAlso Me._dataService.Vendor.StoreName.Contains("&") Then
                    ' Example: DisplayID "123" and store "A & B" give "123  A && B", which the
                    ' label shows as "123  A & B".
                    CType(Labels("VenderLabelValue"), ToolStripLabel).Text = Me._dataService.Vendor.DisplayID & "  " & Me._dataService.Vendor.StoreName.Replace("&", "&&")
                Else
                    CType(Labels("VenderLabelValue"), ToolStripLabel).Text = Me._dataService.Vendor.DisplayID & "  " & Me._dataService.Vendor.StoreName
                End If
                CType(Labels("StatusLabelValue"), ToolStripLabel).Text = Me._dataService.Vendor.StatusLongDc
                CType(Labels("PGLabelValue"), ToolStripLabel).Text = Me._dataService.Vendor.CurrentPeerGroupNumber
                CType(Labels("AsOfLabelValue"), ToolStripLabel).Text = Me._dataService.Vendor.CurrentStatusDisplayDate


                ' Any value beginning with an upper-case Y shows "HR"; anything else blanks the
                ' flag.
                If Me._dataService.Vendor.IsCurrentlyHighRisk.StartsWith("Y") Then
                    CType(Labels("HRLabelValue"), ToolStripLabel).Text = "HR"
                Else
                    CType(Labels("HRLabelValue"), ToolStripLabel).Text = ""
                End If

            End If

            ' Checked after Vendor, so when both are set the VendorRSR values overwrite the ones
            ' just written.
            If Not Me._dataService.VendorRSR Is Nothing Then
                If Not Me._dataService.VendorRSR.StoreName Is Nothing AndAlso Me._dataService.VendorRSR.StoreName.Contains("&") Then
                    ' FFVendorID is zero-padded to five digits, so 42 becomes "00042".
                    CType(Labels("VenderLabelValue"), ToolStripLabel).Text = Me._dataService.VendorRSR.FFVendorID.ToString("00000") & "  " & Me._dataService.VendorRSR.StoreName.Replace("&", "&&")
                Else
                    CType(Labels("VenderLabelValue"), ToolStripLabel).Text = Me._dataService.VendorRSR.FFVendorID.ToString("00000") & "  " & Me._dataService.VendorRSR.StoreName
                End If
                CType(Labels("StatusLabelValue"), ToolStripLabel).Text = Me._dataService.VendorRSR.StatusCodeDc

                ' When the peer group or recorded date has no value, the label keeps whatever text
                ' it already had.
                If Me._dataService.VendorRSR.PeergroupNumber.HasValue Then CType(Labels("PGLabelValue"), ToolStripLabel).Text = Me._dataService.VendorRSR.PeergroupNumber.Value
                ' Dates show as a two-digit month and day and a four-digit year, separated by
                ' slashes.
                If Me._dataService.VendorRSR.RecordedDt.HasValue Then CType(Labels("AsOfLabelValue"), ToolStripLabel).Text = Me._dataService.VendorRSR.RecordedDt.Value.ToString("MM/dd/yyyy")

                CType(Labels("HRLabelValue"), ToolStripLabel).Text = Me._dataService.VendorRSR.HR


            End If
        End If
    End Sub

    Public Sub Remove()

        ' The labels stay in place while the owning unit of work reports that it is going to the
        ' same unit of work, and nothing is done if Add never set a strip.
        If Not Me._toolStrip Is Nothing AndAlso Not _owner.IsGoingToSameUnitOfWork Then ' Remove
            If Me._toolStrip.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow Then Exit Sub

            Me._toolStrip.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow

            For Each Label As Object In Labels.Values
                If TypeOf Label Is ToolStripLabel Then
                    ' Each label is taken off the site only if the work item still has a
                    ' "MainToolbar" site.
                    If Me._workItem.UIExtensionSites.Contains("MainToolbar") Then

                        Me._workItem.UIExtensionSites("MainToolbar").Remove(Label)

                    End If
                End If
            Next

            Labels.Clear()

            ' With the table cleared and set to Nothing, Refresh has nothing to update.
            Labels = Nothing
        End If
    End Sub

End Class
