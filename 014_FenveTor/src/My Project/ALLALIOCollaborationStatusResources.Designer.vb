Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' Strongly typed access to the ALLALIOCollaborationStatusResources strings (ALLALIOCollaborationStatusResources.resx).
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Class ALLALIOCollaborationStatusResources

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("FenveTor.ALLALIOCollaborationStatusResources", GetType(ALLALIOCollaborationStatusResources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property ALLALIO_Site_not_accessible() As String
            Get
                Return ResourceManager.GetString("ALLALIO_Site_not_accessible", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ALLALIO_exception() As String
            Get
                Return ResourceManager.GetString("ALLALIO_exception", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Already_owned_locally() As String
            Get
                Return ResourceManager.GetString("Already_owned_locally", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property An_error_occured_controls() As String
            Get
                Return ResourceManager.GetString("An_error_occured_controls", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property An_error_occured_format() As String
            Get
                Return ResourceManager.GetString("An_error_occured_format", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CAPTION_ALLALIO_MANAGEMENT() As String
            Get
                Return ResourceManager.GetString("CAPTION_ALLALIO_MANAGEMENT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CAPTION_ALLALIO_PP() As String
            Get
                Return ResourceManager.GetString("CAPTION_ALLALIO_PP", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CAPTION_COLLABORATION_STATUS() As String
            Get
                Return ResourceManager.GetString("CAPTION_COLLABORATION_STATUS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CAPTION_Claim_ownership() As String
            Get
                Return ResourceManager.GetString("CAPTION_Claim_ownership", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CAPTION_Confirm_Remote_Delete() As String
            Get
                Return ResourceManager.GetString("CAPTION_Confirm_Remote_Delete", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CAPTION_Distribute_Now() As String
            Get
                Return ResourceManager.GetString("CAPTION_Distribute_Now", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CAPTION_ERROR() As String
            Get
                Return ResourceManager.GetString("CAPTION_ERROR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CAPTION_Enlist_Share() As String
            Get
                Return ResourceManager.GetString("CAPTION_Enlist_Share", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CAPTION_Get_Latest_Revision() As String
            Get
                Return ResourceManager.GetString("CAPTION_Get_Latest_Revision", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CAPTION_TRANSFER_OWNERSHIP() As String
            Get
                Return ResourceManager.GetString("CAPTION_TRANSFER_OWNERSHIP", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CMD_CAPTION_RemoveFromCollaboratio() As String
            Get
                Return ResourceManager.GetString("CMD_CAPTION_RemoveFromCollaboratio", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CMD_CAPTION_Retract() As String
            Get
                Return ResourceManager.GetString("CMD_CAPTION_Retract", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CMD_CAPTION_TransferOwner() As String
            Get
                Return ResourceManager.GetString("CMD_CAPTION_TransferOwner", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Caption_Collaboration() As String
            Get
                Return ResourceManager.GetString("Caption_Collaboration", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Collaboration_extension_not_compatible() As String
            Get
                Return ResourceManager.GetString("Collaboration_extension_not_compatible", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Disable_Synchronization() As String
            Get
                Return ResourceManager.GetString("Disable_Synchronization", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Do_you_want_them_to_be_deleted() As String
            Get
                Return ResourceManager.GetString("Do_you_want_them_to_be_deleted", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Document_is_pending_transfer_ownership() As String
            Get
                Return ResourceManager.GetString("Document_is_pending_transfer_ownership", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Enable_Synchronization() As String
            Get
                Return ResourceManager.GetString("Enable_Synchronization", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Enlist_folder_for_new_documents() As String
            Get
                Return ResourceManager.GetString("Enlist_folder_for_new_documents", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Enlist_site_error() As String
            Get
                Return ResourceManager.GetString("Enlist_site_error", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Error_doing_remote_call() As String
            Get
                Return ResourceManager.GetString("Error_doing_remote_call", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Error_on_attempt_to_get_latest_revision() As String
            Get
                Return ResourceManager.GetString("Error_on_attempt_to_get_latest_revision", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Error_on_attempt_to_request_ownership() As String
            Get
                Return ResourceManager.GetString("Error_on_attempt_to_request_ownership", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Exception_operation_aborted() As String
            Get
                Return ResourceManager.GetString("Exception_operation_aborted", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FORMAT_DAYS() As String
            Get
                Return ResourceManager.GetString("FORMAT_DAYS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FORMAT_HOURS() As String
            Get
                Return ResourceManager.GetString("FORMAT_HOURS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FORMAT_minutes() As String
            Get
                Return ResourceManager.GetString("FORMAT_minutes", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Failed_to_get_credentials() As String
            Get
                Return ResourceManager.GetString("Failed_to_get_credentials", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property In_transit_from_to_for() As String
            Get
                Return ResourceManager.GetString("In_transit_from_to_for", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property In_transit_to_for() As String
            Get
                Return ResourceManager.GetString("In_transit_to_for", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Initiate_transfer_folder_error() As String
            Get
                Return ResourceManager.GetString("Initiate_transfer_folder_error", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Is_an_offline_share() As String
            Get
                Return ResourceManager.GetString("Is_an_offline_share", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Is_an_unknown_share() As String
            Get
                Return ResourceManager.GetString("Is_an_unknown_share", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Kronodoc_ALLALIO_share_not_defined() As String
            Get
                Return ResourceManager.GetString("Kronodoc_ALLALIO_share_not_defined", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Lock() As String
            Get
                Return ResourceManager.GetString("Lock", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NOT_FULLY_FUNCTIONAL() As String
            Get
                Return ResourceManager.GetString("NOT_FULLY_FUNCTIONAL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property No_remarks() As String
            Get
                Return ResourceManager.GetString("No_remarks", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OWNERSHIP_NOT_LOCKED() As String
            Get
                Return ResourceManager.GetString("OWNERSHIP_NOT_LOCKED", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Offline_share() As String
            Get
                Return ResourceManager.GetString("Offline_share", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Owner_is_unknown() As String
            Get
                Return ResourceManager.GetString("Owner_is_unknown", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Ownership_cannot_be_transferred() As String
            Get
                Return ResourceManager.GetString("Ownership_cannot_be_transferred", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Owning_vault_doesnot_have() As String
            Get
                Return ResourceManager.GetString("Owning_vault_doesnot_have", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PP_Cleanup_are_you_sure() As String
            Get
                Return ResourceManager.GetString("PP_Cleanup_are_you_sure", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PP_Cleanup_documents_included() As String
            Get
                Return ResourceManager.GetString("PP_Cleanup_documents_included", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PP_Structure_NotCreated() As String
            Get
                Return ResourceManager.GetString("PP_Structure_NotCreated", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PP_Sync_Disable() As String
            Get
                Return ResourceManager.GetString("PP_Sync_Disable", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PP_Sync_Disabled() As String
            Get
                Return ResourceManager.GetString("PP_Sync_Disabled", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PP_Sync_Enable() As String
            Get
                Return ResourceManager.GetString("PP_Sync_Enable", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PP_Sync_Enabled() As String
            Get
                Return ResourceManager.GetString("PP_Sync_Enabled", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PP_WS_NotSelected() As String
            Get
                Return ResourceManager.GetString("PP_WS_NotSelected", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Pending_ownership_transfer() As String
            Get
                Return ResourceManager.GetString("Pending_ownership_transfer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Please_inform_your_administrator() As String
            Get
                Return ResourceManager.GetString("Please_inform_your_administrator", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Proceeding_will_start() As String
            Get
                Return ResourceManager.GetString("Proceeding_will_start", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Proceeding_will_stop() As String
            Get
                Return ResourceManager.GetString("Proceeding_will_stop", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Remark_WaitingFirstTimeSync() As String
            Get
                Return ResourceManager.GetString("Remark_WaitingFirstTimeSync", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Retrieving() As String
            Get
                Return ResourceManager.GetString("Retrieving", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property STR_Owner_must_be() As String
            Get
                Return ResourceManager.GetString("STR_Owner_must_be", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property STR_Update_pending_from_to_for() As String
            Get
                Return ResourceManager.GetString("STR_Update_pending_from_to_for", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property STR_User_at_site_requested_ownership() As String
            Get
                Return ResourceManager.GetString("STR_User_at_site_requested_ownership", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property STR_Vault_is_already_enlisted() As String
            Get
                Return ResourceManager.GetString("STR_Vault_is_already_enlisted", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property STR_You_have_selected_PP() As String
            Get
                Return ResourceManager.GetString("STR_You_have_selected_PP", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Select_collaborating_shares() As String
            Get
                Return ResourceManager.GetString("Select_collaborating_shares", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Status_DocumentNotFound() As String
            Get
                Return ResourceManager.GetString("Status_DocumentNotFound", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Status_LockedByMeridianIntegration() As String
            Get
                Return ResourceManager.GetString("Status_LockedByMeridianIntegration", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Status_Unlocked() As String
            Get
                Return ResourceManager.GetString("Status_Unlocked", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property THE_OWNER_OF_THE_DOCUMENT() As String
            Get
                Return ResourceManager.GetString("THE_OWNER_OF_THE_DOCUMENT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property The_document_is_already_scheduled() As String
            Get
                Return ResourceManager.GetString("The_document_is_already_scheduled", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property The_document_is_being_worked_on_by() As String
            Get
                Return ResourceManager.GetString("The_document_is_being_worked_on_by", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property The_document_is_in_transit() As String
            Get
                Return ResourceManager.GetString("The_document_is_in_transit", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property The_document_is_locked() As String
            Get
                Return ResourceManager.GetString("The_document_is_locked", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property The_document_is_locked_in_a_briefcase() As String
            Get
                Return ResourceManager.GetString("The_document_is_locked_in_a_briefcase", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property The_document_is_not_owned_locally() As String
            Get
                Return ResourceManager.GetString("The_document_is_not_owned_locally", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property The_document_is_owned_by() As String
            Get
                Return ResourceManager.GetString("The_document_is_owned_by", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property The_document_is_owned_locally() As String
            Get
                Return ResourceManager.GetString("The_document_is_owned_locally", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property The_folder_is_not_in_collaboration() As String
            Get
                Return ResourceManager.GetString("The_folder_is_not_in_collaboration", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property The_project_might_exist() As String
            Get
                Return ResourceManager.GetString("The_project_might_exist", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property The_selected_folder_is_already_shared() As String
            Get
                Return ResourceManager.GetString("The_selected_folder_is_already_shared", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property This_document_is_editable() As String
            Get
                Return ResourceManager.GetString("This_document_is_editable", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property This_document_is_locked_on_all_sites() As String
            Get
                Return ResourceManager.GetString("This_document_is_locked_on_all_sites", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Transfer_initiated_for_all() As String
            Get
                Return ResourceManager.GetString("Transfer_initiated_for_all", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Transfer_ownership_is_pending() As String
            Get
                Return ResourceManager.GetString("Transfer_ownership_is_pending", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Unexpected_error_at_ALLALIO_ownership() As String
            Get
                Return ResourceManager.GetString("Unexpected_error_at_ALLALIO_ownership", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Unknown() As String
            Get
                Return ResourceManager.GetString("Unknown", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Unknown_share() As String
            Get
                Return ResourceManager.GetString("Unknown_share", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Unknown_share_name() As String
            Get
                Return ResourceManager.GetString("Unknown_share_name", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Unlock() As String
            Get
                Return ResourceManager.GetString("Unlock", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Update_pending_from_to() As String
            Get
                Return ResourceManager.GetString("Update_pending_from_to", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Username_not_in_correct_format() As String
            Get
                Return ResourceManager.GetString("Username_not_in_correct_format", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property You_have_selected_PP_2() As String
            Get
                Return ResourceManager.GetString("You_have_selected_PP_2", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
