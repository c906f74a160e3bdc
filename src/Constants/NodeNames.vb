' Tree node names for vendor screens, which EventTopicNames.Screens reuses so both keep the same
' strings.
Namespace Constants
    Public Class NodeNames
        'Vendor
        Public Const ApplicationDetails As String = "nodeApplicationDetails"
        Public Const ApplicationMilestones As String = "nodeApplicationMilestones"
        Public Const ChainInformation As String = "nodeChainInformation"
        Public Const ComplianceActivity As String = "nodeComplianceActivity"

        Public Const InventoryAuditActivity As String = "nodeInventoryAudit"
        Public Const Investigations As String = "nodeInvestigationDetails"
        Public Const DocumentScan As String = "nodeDocumentScan"
        Public Const NewVendor As String = "nodeVendorNew"
        ''' <summary>
        ''' OversightFeedback and VendorFeedback share the value "nodeFeedback", so a node name by
        ''' itself cannot tell them apart.
        ''' </summary>
        Public Const OversightFeedback As String = "nodeFeedback"
        Public Const RecordSurvey As String = "nodeRecordSurvey"
        Public Const RoutineMonitoring As String = "nodeRoutineMonitoring"
        Public Const SetupSurvey As String = "nodeSetupSurvey"
        Public Const SearchVendor As String = "nodeVendorSearch"
        Public Const VendorDemographics As String = "nodeVendorDemographics"
        Public Const VendorFeedback As String = "nodeFeedback"
        Public Const VendorTraining As String = "nodeVendorTraining"
        Public Const ViolationSummary As String = "nodeViolationSummary"
        ''' <summary>
        ''' Starts with a capital N, unlike most names here; NodeIsScreen still matches it whatever
        ''' the case because it ignores case.
        ''' </summary>
        Public Const Adjustments As String = "NodeAdjustments"
    End Class
End Namespace
