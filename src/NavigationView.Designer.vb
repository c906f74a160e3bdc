<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NavigationView
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Date Alerts")
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Active Vendor List")
        Dim TreeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Search")
        Dim TreeNode4 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("New Vendor")
        Dim TreeNode5 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Demographics")
        Dim TreeNode6 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Operations")
        Dim TreeNode7 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Vendor's Wholesalers")
        Dim TreeNode8 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Sales")
        Dim TreeNode9 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Peer Group")
        Dim TreeNode10 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Status Details")
        Dim TreeNode11 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Appeal Log")
        Dim TreeNode12 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Status", New System.Windows.Forms.TreeNode() {TreeNode10, TreeNode11})
        Dim TreeNode13 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Events Summary")
        Dim TreeNode14 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Violation Summary")
        Dim TreeNode15 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Vendor Log")
        Dim TreeNode16 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Status/Summaries/Log", New System.Windows.Forms.TreeNode() {TreeNode12, TreeNode13, TreeNode14, TreeNode15})
        Dim TreeNode17 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Details", New System.Windows.Forms.TreeNode() {TreeNode5, TreeNode6, TreeNode7, TreeNode8, TreeNode9, TreeNode16})
        Dim TreeNode18 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Application Details")
        Dim TreeNode19 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Selection Criteria")
        Dim TreeNode20 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Limiting Criteria")
        Dim TreeNode21 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Milestones")
        Dim TreeNode22 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Application", New System.Windows.Forms.TreeNode() {TreeNode18, TreeNode19, TreeNode20, TreeNode21})
        Dim TreeNode23 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Feedback")
        Dim TreeNode24 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Educational Buy")
        Dim TreeNode25 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Routine Monitoring")
        Dim TreeNode26 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Investigation Details")
        Dim TreeNode27 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Compliance Activity")
        Dim TreeNode28 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Appeal Log")
        Dim TreeNode29 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Inventory Audit Activity")
        Dim TreeNode30 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Investigations", New System.Windows.Forms.TreeNode() {TreeNode26, TreeNode27, TreeNode28, TreeNode29})
        Dim TreeNode31 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Risks")
        Dim TreeNode32 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Collections")
        Dim TreeNode33 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Vendor Oversight", New System.Windows.Forms.TreeNode() {TreeNode23, TreeNode24, TreeNode25, TreeNode30, TreeNode31, TreeNode32})
        Dim TreeNode34 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Vendor Training")
        Dim TreeNode35 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Adjustments")
        Dim TreeNode36 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Daily Activity")
        Dim TreeNode37 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Daily Activity")
        Dim TreeNode38 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Claim Errors")
        Dim TreeNode39 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Notice of Changes")
        Dim TreeNode40 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("RSR", New System.Windows.Forms.TreeNode() {TreeNode35, TreeNode36, TreeNode37, TreeNode38, TreeNode39})
        Dim TreeNode41 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Vendor Group Training")
        Dim TreeNode42 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("FI Detail")
        Dim TreeNode43 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Reissue FI to Vendor")
        Dim TreeNode44 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Food Benefits", New System.Windows.Forms.TreeNode() {TreeNode42, TreeNode43})
        Dim TreeNode45 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Owner/ACH Information")
        Dim TreeNode46 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Address/Contacts")
        Dim TreeNode47 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Chain/Vendor Lists")
        Dim TreeNode48 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Owners", New System.Windows.Forms.TreeNode() {TreeNode45, TreeNode46, TreeNode47})
        Dim TreeNode49 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Chain Information")
        Dim TreeNode50 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Address/Contacts")
        Dim TreeNode51 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Vendor List")
        Dim TreeNode52 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Chains", New System.Windows.Forms.TreeNode() {TreeNode49, TreeNode50, TreeNode51})
        Dim TreeNode53 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Wholesaler Information")
        Dim TreeNode54 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Address/Contacts")
        Dim TreeNode55 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Vendor List")
        Dim TreeNode56 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Wholesalers", New System.Windows.Forms.TreeNode() {TreeNode53, TreeNode54, TreeNode55})
        Dim TreeNode57 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Vendor Associations", New System.Windows.Forms.TreeNode() {TreeNode48, TreeNode52, TreeNode56})
        Dim TreeNode58 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Survey List")
        Dim TreeNode59 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Setup Survey")
        Dim TreeNode60 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Record Survey")
        Dim TreeNode61 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Survey Results")
        Dim TreeNode62 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Process Survey", New System.Windows.Forms.TreeNode() {TreeNode60, TreeNode61})
        Dim TreeNode63 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Price Surveys", New System.Windows.Forms.TreeNode() {TreeNode58, TreeNode59, TreeNode62})
        Me.tvwVMMenu = New System.Windows.Forms.TreeView
        Me.SuspendLayout()
        '
        'tvwVMMenu
        '
        Me.tvwVMMenu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwVMMenu.Location = New System.Drawing.Point(0, 0)
        Me.tvwVMMenu.Name = "tvwVMMenu"
        TreeNode1.Name = "nodeVendorDateAlerts"
        TreeNode1.Tag = "Date Alert"
        TreeNode1.Text = "Date Alerts"
        TreeNode2.Name = "nodeVendorList"
        TreeNode2.Text = "Active Vendor List"
        TreeNode3.Name = "nodeVendorSearch"
        TreeNode3.Text = "Search"
        TreeNode4.Name = "nodeVendorNew"
        TreeNode4.Tag = "Demographics"
        TreeNode4.Text = "New Vendor"
        TreeNode5.Name = "nodeVendorDemographics"
        TreeNode5.Tag = "Demographics"
        TreeNode5.Text = "Demographics"
        TreeNode6.Name = "nodeOperations"
        TreeNode6.Tag = "Operations"
        TreeNode6.Text = "Operations"
        TreeNode7.Name = "nodeVendorsWholesalers"
        TreeNode7.Tag = "Vendor's Wholesalers"
        TreeNode7.Text = "Vendor's Wholesalers"
        TreeNode8.Name = "nodeSales"
        TreeNode8.Tag = "Sales"
        TreeNode8.Text = "Sales"
        TreeNode9.Name = "nodePeerGroup"
        TreeNode9.Tag = "Peer Group"
        TreeNode9.Text = "Peer Group"
        TreeNode10.Name = "nodeStatusDetails"
        TreeNode10.Tag = "Status Details"
        TreeNode10.Text = "Status Details"
        TreeNode11.Name = "nodeStatusAppealLog"
        TreeNode11.Tag = "Appeal Log"
        TreeNode11.Text = "Appeal Log"
        TreeNode12.Name = "nodeStatus"
        TreeNode12.Text = "Status"
        TreeNode13.Name = "nodeEventsSummary"
        TreeNode13.Tag = "Events Summary"
        TreeNode13.Text = "Events Summary"
        TreeNode14.Name = "nodeViolationSummary"
        TreeNode14.Tag = "Violation Summary"
        TreeNode14.Text = "Violation Summary"
        TreeNode15.Name = "nodeVendorLog"
        TreeNode15.Tag = "Vendor Log"
        TreeNode15.Text = "Vendor Log"
        TreeNode16.Name = "nodeSummaries"
        TreeNode16.Text = "Status/Summaries/Log"
        TreeNode17.Name = "nodeDetails"
        TreeNode17.Text = "Details"
        TreeNode18.Name = "nodeApplicationDetails"
        TreeNode18.Tag = "Application Details"
        TreeNode18.Text = "Application Details"
        TreeNode19.Name = "nodeApplicationSelectionCriteria"
        TreeNode19.Tag = "Selection Criteria"
        TreeNode19.Text = "Selection Criteria"
        TreeNode20.Name = "nodeApplicationLimitingCriteria"
        TreeNode20.Tag = "Limiting Criteria"
        TreeNode20.Text = "Limiting Criteria"
        TreeNode21.Name = "nodeApplicationMilestones"
        TreeNode21.Tag = "Milestones"
        TreeNode21.Text = "Milestones"
        TreeNode22.Name = "nodeApplication"
        TreeNode22.Text = "Application"
        TreeNode23.Name = "nodeFeedback"
        TreeNode23.Tag = "Feedback"
        TreeNode23.Text = "Feedback"
        TreeNode24.Name = "nodeEducationalBuy"
        TreeNode24.Tag = "Educational Buy"
        TreeNode24.Text = "Educational Buy"
        TreeNode25.Name = "nodeRoutineMonitoring"
        TreeNode25.Tag = "Routine Monitoring"
        TreeNode25.Text = "Routine Monitoring"
        TreeNode26.Name = "nodeInvestigationDetails"
        TreeNode26.Tag = "Investigation Details"
        TreeNode26.Text = "Investigation Details"
        TreeNode27.Name = "nodeComplianceActivity"
        TreeNode27.Tag = "Compliance Activity"
        TreeNode27.Text = "Compliance Activity"
        TreeNode28.Name = "nodeAppealLog"
        TreeNode28.Tag = "Appeal Log - Investigations"
        TreeNode28.Text = "Appeal Log"
        TreeNode29.Name = "nodeInventoryAudit"
        TreeNode29.Tag = "Inventory Audit Activity"
        TreeNode29.Text = "Inventory Audit Activity"
        TreeNode30.Name = "nodeInvestigations"
        TreeNode30.Text = "Investigations"
        TreeNode31.Name = "nodeRisks"
        TreeNode31.Tag = "Risks"
        TreeNode31.Text = "Risks"
        TreeNode32.Name = "nodeCollections"
        TreeNode32.Tag = "Collections"
        TreeNode32.Text = "Collections"
        TreeNode33.Name = "nodeVendorOversight"
        TreeNode33.Text = "Vendor Oversight"
        TreeNode34.Name = "nodeVendorTraining"
        TreeNode34.Tag = "Vendor Training"
        TreeNode34.Text = "Vendor Training"
        TreeNode35.Name = "NodeAdjustments"
        TreeNode35.Tag = "Adjustments"
        TreeNode35.Text = "Adjustments"
        TreeNode36.Name = "NodeAutoReconFiles"
        TreeNode36.Tag = "Daily Activity"
        TreeNode36.Text = "Daily Activity"
        TreeNode37.Name = "nodeDailyActivity"
        TreeNode37.Tag = "Daily Activity"
        TreeNode37.Text = "Daily Activity"
        TreeNode38.Name = "NodeClaimErrors"
        TreeNode38.Tag = "Claim Errors"
        TreeNode38.Text = "Claim Errors"
        TreeNode39.Name = "NodeNoticeOfChange"
        TreeNode39.Tag = "Vendor Notice of Change"
        TreeNode39.Text = "Notice of Changes"
        TreeNode40.Name = "nodeRSR"
        TreeNode40.Text = "RSR"
        TreeNode41.Name = "nodeVendorGroupTraining"
        TreeNode41.Tag = "Vendor Group Training"
        TreeNode41.Text = "Vendor Group Training"
        TreeNode42.Name = "nodeFIDetail"
        TreeNode42.Tag = "FI Detail"
        TreeNode42.Text = "FI Detail"
        TreeNode43.Name = "nodeReissueFItoVendor"
        TreeNode43.Tag = "Reissue FI to Vendor"
        TreeNode43.Text = "Reissue FI to Vendor"
        TreeNode44.Name = "nodeFoodBenefits"
        TreeNode44.Text = "Food Benefits"
        TreeNode45.Name = "nodeOwnerInformation"
        TreeNode45.Tag = "Owner/ACH Information"
        TreeNode45.Text = "Owner/ACH Information"
        TreeNode46.Name = "nodeOwnerContacts"
        TreeNode46.Tag = "Owner Address/Contacts"
        TreeNode46.Text = "Address/Contacts"
        TreeNode47.Name = "nodeOwnerLists"
        TreeNode47.Tag = "Chain/Vendor Lists"
        TreeNode47.Text = "Chain/Vendor Lists"
        TreeNode48.Name = "nodeOwners"
        TreeNode48.Tag = ""
        TreeNode48.Text = "Owners"
        TreeNode49.Name = "nodeChainInformation"
        TreeNode49.Tag = "Chain Information"
        TreeNode49.Text = "Chain Information"
        TreeNode50.Name = "nodeChainContacts"
        TreeNode50.Tag = "Chain Address/Contacts"
        TreeNode50.Text = "Address/Contacts"
        TreeNode51.Name = "nodeChainLists"
        TreeNode51.Tag = "Chains Vendor List"
        TreeNode51.Text = "Vendor List"
        TreeNode52.Name = "nodeChains"
        TreeNode52.Text = "Chains"
        TreeNode53.Name = "nodeWholesalerInformation"
        TreeNode53.Tag = "Wholesaler Information"
        TreeNode53.Text = "Wholesaler Information"
        TreeNode54.Name = "nodeWholesalerContacts"
        TreeNode54.Tag = "Wholesaler Address/Contacts"
        TreeNode54.Text = "Address/Contacts"
        TreeNode55.Name = "nodeWholesalerLists"
        TreeNode55.Tag = "Wholesaler Vendor List"
        TreeNode55.Text = "Vendor List"
        TreeNode56.Name = "nodeWholesalers"
        TreeNode56.Text = "Wholesalers"
        TreeNode57.Name = "nodeVendorAssociations"
        TreeNode57.Text = "Vendor Associations"
        TreeNode58.Name = "nodeSurveyList"
        TreeNode58.Tag = "Survey List"
        TreeNode58.Text = "Survey List"
        TreeNode59.Name = "nodeSetupSurvey"
        TreeNode59.Tag = "Setup Survey"
        TreeNode59.Text = "Setup Survey"
        TreeNode60.Name = "nodeRecordSurvey"
        TreeNode60.Tag = "Record Survey"
        TreeNode60.Text = "Record Survey"
        TreeNode61.Name = "nodeSurveyResults"
        TreeNode61.Tag = "Survey Results"
        TreeNode61.Text = "Survey Results"
        TreeNode62.Name = "nodeProcessSurvey"
        TreeNode62.Text = "Process Survey"
        TreeNode63.Name = "nodePriceSurveys"
        TreeNode63.Text = "Price Surveys"
        Me.tvwVMMenu.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode1, TreeNode2, TreeNode3, TreeNode4, TreeNode17, TreeNode22, TreeNode33, TreeNode34, TreeNode40, TreeNode41, TreeNode44, TreeNode57, TreeNode63})
        Me.tvwVMMenu.Size = New System.Drawing.Size(214, 272)
        Me.tvwVMMenu.TabIndex = 0
        '
        'NavigationView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tvwVMMenu)
        Me.Name = "NavigationView"
        Me.Size = New System.Drawing.Size(214, 272)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tvwVMMenu As System.Windows.Forms.TreeView

End Class
