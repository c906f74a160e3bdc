Namespace Infrastructure.Interface.Constants

    ''' <summary>Names shared by the host and the modules; each module's own constants inherit these.</summary>
    Public Class CommandNames
        ''' <summary>
        ''' These are Const fields, so each value is copied into the compiled code of whatever reads
        ''' it; changing one means rebuilding the host and every module that uses it, or they will
        ''' disagree on the name.
        ''' </summary>
        Public Const ChangeClinic As String = "Change Clinic"
    End Class

    Public Class EventTopicNames
        ''' <summary>
        ''' A topic is matched by its exact string, so publisher and subscriber must use the same
        ''' constant; Presenter fires these through WorkItem.EventTopics.
        ''' </summary>
        Public Const ShowSystemMessage As String = "ShowSystemMessage"
        Public Const RemoveSystemMessage As String = "RemoveSystemMessage"
        Public Const ShowBusinessAreaMessage As String = "ShowBusinessAreaMessage"
    End Class

    Public Class UIExtensionSiteNames
        Public Const MainToolbar As String = "MainToolbar"
        Public Const FileDropDown As String = "File_DropDown"
        Public Const PrintoutDropDown As String = "Pout_DropDown"
    End Class

    Public Class WorkspaceNames
        Public Const LeftWorkspace As String = "LeftWorkspace"
        Public Const MainWorkspace As String = "MainWorkspace"
        Public Const ModalWindows As String = "ModalWindows"
    End Class

End Namespace
