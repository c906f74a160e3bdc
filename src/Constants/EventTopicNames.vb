' Event-topic names for the module, extending the shared set, with a nested class holding one
' constant per navigable screen node. Some screen values are taken from NodeNames so the two
' classes keep the same strings; the rest are literals. On first use, Screens builds an array of
' all its constant values by reflection and caches it, and NodeIsScreen searches that array to
' decide whether a node name belongs to a screen. Topic names declared outside Screens are not
' part of that array.
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.VMViewModule.Constants

Namespace Constants
    Public Class EventTopicNames
        Inherits TALMEBEX.Infrastructure.Interface.Constants.EventTopicNames
        ''' <summary>
        ''' Every Const added here becomes a screen for NodeIsScreen, because the array is built
        ''' from all public constant fields of this class rather than from a hand-kept list.
        ''' </summary>
        Public Class Screens
            ''' <summary>
            ''' Referencing NodeNames keeps the tree node and the screen name the same string, so a
            ''' rename in NodeNames carries over here.
            ''' </summary>
            Public Const ApplicationDetails As String = NodeNames.ApplicationDetails
            Public Const ApplicationLimitingCriteria As String = "nodeApplicationLimitingCriteria"
            Public Const ApplicationMilestones As String = NodeNames.ApplicationMilestones
            Public Const ApplicationSelectionCriteria As String = "nodeApplicationSelectionCriteria"
            Public Const ChainContacts As String = "nodeChainContacts"
            Public Const ChainInformation As String = NodeNames.ChainInformation
            Public Const ChainVendorList As String = "nodeChainLists"
            Public Const ComplianceActivity As String = NodeNames.ComplianceActivity
            Public Const EducationalBuy As String = "nodeEducationalBuy"
            Public Const EventsSummary As String = "nodeEventsSummary"
            Public Const FoodBenefits As String = "nodeFoodBenefits"
            Public Const FIDetail As String = "nodeFIDetail"
            Public Const InvestigationAppealLog As String = "nodeAppealLog"
            Public Const InvestigationDetails As String = NodeNames.Investigations
            Public Const InventoryAudit As String = NodeNames.InventoryAuditActivity
            Public Const OwnerContacts As String = "nodeOwnerContacts"
            Public Const OwnerInformation As String = "nodeOwnerInformation"
            Public Const OwnerChildLists As String = "nodeOwnerLists"
            Public Const OversightFeedback As String = NodeNames.OversightFeedback
            Public Const PeerGroup As String = "nodePeerGroup"
            Public Const RecordSurvey As String = NodeNames.RecordSurvey
            Public Const ReissueFItoVendor As String = "nodeReissueFItoVendor"
            Public Const Risks As String = "nodeRisks"
            Public Const RoutineMonitoring As String = NodeNames.RoutineMonitoring
            Public Const SetupSurvey As String = NodeNames.SetupSurvey
            Public Const SurveyList As String = "nodeSurveyList"
            Public Const SurveyResults As String = "nodeSurveyResults"
            Public Const VendorCollections As String = "nodeCollections"
            Public Const VendorDemographics As String = NodeNames.VendorDemographics
            Public Const VendorLog As String = "nodeVendorLog"
            Public Const VendorOperations = "nodeOperations"
            Public Const VendorSales As String = "nodeSales"
            Public Const VendorStatus As String = "nodeStatusDetails"
            Public Const VendorStatusAppealLog As String = "nodeStatusAppealLog"
            Public Const VendorDateAlerts As String = "nodeVendorDateAlerts"
            Public Const VendorGroupTraining As String = "nodeVendorGroupTraining"
            Public Const VendorNew As String = NodeNames.NewVendor
            Public Const VendorSearch As String = NodeNames.SearchVendor
            Public Const VendorList As String = "nodeVendorList"
            Public Const VendorTraining As String = NodeNames.VendorTraining
            Public Const VendorWholesalers As String = "nodeVendorsWholesalers"
            Public Const ViolationSummary As String = NodeNames.ViolationSummary
            Public Const WholesalerContacts As String = "nodeWholesalerContacts"
            Public Const WholesalerInformation As String = "nodeWholesalerInformation"
            Public Const WholesalerVendorList As String = "nodeWholesalerLists"
            ''' <summary>
            ''' Popup names without the "node" prefix are still constants of this class, so
            ''' NodeIsScreen returns True for them as well.
            ''' </summary>
            Public Const FoodWaiverPopUp As String = "FoodWaiver"

            ''' <summary>
            ''' Holds the same text as NodeNames.Adjustments but is written as its own literal, so
            ''' changing one does not change the other.
            ''' </summary>
            Public Const Adjustments As String = "NodeAdjustments"

            Public Const RSR As String = "nodeRSR"
            Public Const AutoReconFiles As String = "NodeAutoReconFiles"
            Public Const DailyActivity As String = "nodeDailyActivity"
            Public Const ClaimErrors As String = "NodeClaimErrors"
            Public Const NoticeOfChange As String = "NodeNoticeOfChange"
            Public Const ARFE2PopupRO As String = "ARFE2PopupRO"
            Public Const ARFD4SearchPopUp As String = "ARFD4SearchPopUp"
            Public Const ARFD4SearchPopUpReturn As String = "ARFD4SearchPopUpReturn"
            Public Const ARFE2Popup As String = "ARFE2Popup"
            Public Const VendorARFAdj As String = "ARFVendorAdjPopup"

            ''' <summary>
            ''' Cache for GetNodeArray; it stays Nothing until the first call and is then reused for
            ''' the life of the process.
            ''' </summary>
            Private Shared _nodeArray As String()
            ''' <summary>
            ''' Collects the values of this class's public shared constants and caches them, so
            ''' reflection only runs on the first call.
            ''' </summary>
            Private Shared Function GetNodeArray() As String()
                If _nodeArray Is Nothing Then
                    Dim buffer As ArrayList = New ArrayList()
                    For Each field As System.Reflection.FieldInfo In GetType(Screens).GetFields(
                       System.Reflection.BindingFlags.Public Or
                       System.Reflection.BindingFlags.Static)
                        ' IsLiteral keeps only Const fields, so any shared field that is not a
                        ' constant is left out of the lookup.
                        If field.IsLiteral Then
                            ' GetRawConstantValue reads the compile-time value straight from
                            ' metadata, with no instance needed.
                            buffer.Add(field.GetRawConstantValue())
                        End If
                    Next
                    ' Passing the String type makes the ArrayList produce a typed string array
                    ' instead of an Object array.
                    _nodeArray = buffer.ToArray(GetType(String))
                End If
                Return _nodeArray
            End Function

            ''' <summary>
            ''' Case-insensitive, culture-invariant search of the cached values, stopping at the
            ''' first hit. For example, "NODEVENDORLOG" matches "nodeVendorLog" and returns True.
            ''' Nothing or an unknown name matches no entry and returns False.
            ''' </summary>
            Public Shared Function NodeIsScreen(nodeName As String) As Boolean
                Dim result As Boolean = False
                For Each item As String In GetNodeArray()
                    If item.Equals(nodeName, StringComparison.InvariantCultureIgnoreCase) Then
                        result = True
                        Exit For
                    End If
                Next
                Return result
            End Function

        End Class
        Public Const SimulateNavigationNodeClick As String = "simulateNodeClick"
        Public Const VendorClick As String = "VendorClick"
        ''' <summary>
        ''' Same string as Screens.VendorGroupTraining, so NodeIsScreen returns True when this topic
        ''' name is passed to it.
        ''' </summary>
        Public Const LoadVendorGroupTraining As String = "nodeVendorGroupTraining"
        Public Const VendorDemographicsSummaryPrint As String = "VendorDemographicsSummaryPrint"
        Public Const RSRPermissionRequested As String = "RequestRSRPermission"
        Public Const ShowDocumentScan As String = "ShowVMDocumentScan"
        Public Const DocumentScanUpdate As String = "MN Document Scan"

    End Class

End Namespace
