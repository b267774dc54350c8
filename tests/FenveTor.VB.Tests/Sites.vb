Imports System.IO
Imports FenveTor.InnoCielo.Meridian

''' <summary>
''' Collaborating sites for the tests: each site is a stand-in vault file in one folder (MERIDIAN_VAULT_DIR),
''' with the ALLALIO tables, the Custom properties and one shared document.
''' </summary>
Module Sites

    ''' <summary>
    ''' A random folder name under the temp path gives each test run its own set of site files,
    ''' shared by all sites of that run.
    ''' </summary>
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "FenveTor.VB.Tests", Path.GetRandomFileName())

    ''' <summary>
    ''' Every site's D1 carries this same global ID, which is how the sites recognise the document
    ''' as the same shared one.
    ''' </summary>
    Public Const DocGlobalID As String = "{6F1B2A4C-0000-4000-8000-000000000001}"

    ''' <summary>
    ''' The module constructor creates the folder and points MERIDIAN_VAULT_DIR at it before any
    ''' site is created or opened.
    ''' </summary>
    Sub New()
        Directory.CreateDirectory(Folder)
        Environment.SetEnvironmentVariable("MERIDIAN_VAULT_DIR", Folder)
    End Sub

    ''' <summary>
    ''' A site vault named <paramref name="name"/> that knows the other shares; the shared document D1 is in
    ''' \Plant\P-101.dwg with the given collaborating shares and lock.
    ''' </summary>
    Function Create(ByVal name As String, ByVal shares As String(), Optional ByVal collaborating As String = Nothing,
                    Optional ByVal lockId As String = Nothing, Optional ByVal fill As Action(Of Vault) = Nothing) As Vault
        Dim v As New Vault With {.Name = name}
        Dim admin As New VaultUser With {.Name = "admin", .FullName = "Site Administrator", .Email = "admin@" & name.ToLower() & ".example"}
        ' The admin user holds all eight privileges that RegisterTests expects registration to
        ' define.
        admin.Privileges.AddRange({"EnlistVault", "ClaimOwnership", "LockOwnership", "TransferOwnership", "GetLatestRevision", "Distribute", "ManageCollaboration", "EditLockedDocument"})
        v.Users.Add(admin)
        v.DocumentTypes.Add(New VaultType With {.Id = "Drawing", .Name = "Drawing"})
        v.DocumentTypes.Add(New VaultType With {.Id = "Report", .Name = "Report"})

        Dim custom As New VaultPropertySet With {.Name = "Custom"}
        ' Each entry is "Name:Type" split at the colon, and these eleven definitions match the
        ' Custom property count RegisterTests checks after registering.
        For Each p In {"ALLALIOCollaboratingShares:String", "ALLALIOLastPropertyUpdate:DateTime", "ALLALIOOwnershipLocked:Boolean",
                       "ALLALIOTempLock:String", "ALLALIOCreationDateDbl:Number", "ALLALIOLog:Text", "ALLALIOCriticalUpdateDT:DateTime",
                       "ALLALIOSpInfo:String", "ALLALIOReferenceSrc:String", "ALLALIOMasterCopyLock:String", "ALLALIODisableSync:Boolean"}
            custom.PropertyDefs.Add(New VaultPropertyDef With {.Name = p.Split(":"c)(0), .Type = p.Split(":"c)(1)})
        Next
        v.PropertySets.Add(custom)
        Dim folderSet As New VaultPropertySet With {.Name = "ALLALIOFolderPropertySet"}
        For Each p In {"ALLALIOCollaboratingShares:String", "AllowReleaseAsMasterRevision:Boolean", "SynchronizeRoleAssignments:Boolean",
                       "EnlistProjectSharesForProjectCopies:Boolean", "WebProject:String", "WebProjectSharename:String", "WebProjectSyncDate:DateTime"}
            folderSet.PropertyDefs.Add(New VaultPropertyDef With {.Name = p.Split(":"c)(0), .Type = p.Split(":"c)(1)})
        Next
        v.PropertySets.Add(folderSet)

        Dim shareTable As New VaultTable("ALLALIOShares", "ShareName", "RootURL", "VaultName", "TransferAddress", "TransferComponent",
                                          "UserName", "UserPassword", "IsHub:Boolean", "Type:Integer", "GroupName")
        For Each share In shares.Concat({name})
            Dim row = shareTable.AddRow()
            ' Columns are set by index: 0 share name, 1 root URL, 2 vault name, 5 user name, 6
            ' password, 7 IsHub, 8 Type; the others stay unset.
            shareTable.Set(row, 0, share)
            shareTable.Set(row, 1, "http://127.0.0.1/" & share)
            shareTable.Set(row, 2, share)
            shareTable.Set(row, 5, "admin")
            shareTable.Set(row, 6, "_secret")
            shareTable.Set(row, 7, False)
            shareTable.Set(row, 8, 1)
        Next
        v.Tables.Add(shareTable)
        ' A one-row table that holds the site's own share name.
        Dim thisShare As New VaultTable("ThisVaultShareName", "Name")
        thisShare.Set(thisShare.AddRow(), 0, name)
        v.Tables.Add(thisShare)
        ' Transfers is the table that the RequestOwner and InitiateTransfer tests read back
        ' through Rows.
        v.Tables.Add(New VaultTable("Transfers", "MainDocumentID", "WorkPackageID", "TargetShare", "Pending:Boolean", "OnSchedule:Boolean",
                                    "TransferOwnership:Boolean", "Enlist:Boolean", "DocName", "ActionDate:Date", "Success:Boolean", "Options",
                                    "BriefcasePath", "TransferDate:Date", "NotificationEMail", "NotificationMessage", "NextToDoPerson",
                                    "NextManager", "Comment"))
        v.Tables.Add(New VaultTable("ALLALIOLastTransferDate", "DocumentID", "WorkPackageID", "TargetShare", "ModifiedDate:Date",
                                    "TransferDate:Date", "DocName", "InTransit:Boolean", "TransitStamp:Double"))
        v.Tables.Add(New VaultTable("ALLALIOCommands", "GlobalID", "TargetShare", "Command", "Pending:Boolean", "ActionDate:Date", "DocName", "InTransit:Boolean"))
        v.Tables.Add(New VaultTable("WebProjects", "Project", "ProjectPath", "WorkspaceID", "FolderID", "Info", "Active:Integer", "ShareName", "SiteUrl"))
        v.Tables.Add(New VaultTable("GCFEMails", "EMail"))

        ' Server-to-server scripts not set up: the pages call the sites directly.
        For Each s In {"CollaborationStatusS2S", "DocumentWpIDS2S", "RequestOwnershipS2S", "RequestOwnershipS2SHub", "RequestToSendS2S",
                       "RequestToSendS2SHub", "StarTopologySettings", "WebPortalLocation", "DelistVault", "SyncWorkflowLog"}
            v.ScriptFunctions.Add(New VaultScriptFunction With {.Name = s})
        Next
        ' Each entry is "Name:Value"; the names before the colon become script functions that
        ' carry these values.
        For Each s In {"ALLALIOAvailableForCollaboration:True", "ALLALIOExport_SyncValidating:True", "ALLALIOExport_AfterSync:True",
                       "HideTransferOwnershipNotifyDialog:True", "AutoEnlistAllSites:False", "ALLALIOShowRemoteDeletionConfirmation:False",
                       "ALLALIOHideFolderWizard:True", "ALLALIOHideCollaborationStatus:False", "ALLALIODisableClaimForOfflineOwner:False"}
            v.ScriptFunctions.Add(New VaultScriptFunction With {.Name = s.Split(":"c)(0), .Value = s.Split(":"c)(1)})
        Next

        v.Folders.Add(New VaultObject With {.Id = "F1", .Name = "Plant"})
        ' D1 starts at version 3 in every site; tests change it through fill, as the status page
        ' test does to give S1b version 4.
        Dim doc As New VaultObject With {.Id = "D1", .Name = "P-101.dwg", .Parent = "F1", .Type = "Drawing", .Version = 3, .WorkflowState = 4}
        doc.SetProperty("AMDocumentPropertySet._GlobalID", DocGlobalID)
        doc.SetProperty("AMFSObjectPropertySet._CREATEDBY", "admin")
        ' When the caller omits collaborating shares or a lock, Nothing is stored for these
        ' properties.
        doc.SetProperty("Custom.ALLALIOCollaboratingShares", collaborating)
        doc.SetProperty("AMDocumentPropertySet._DOCLOCKID", lockId)
        v.Documents.Add(doc)
        ' The fill action runs after all the defaults and before saving, so it can change or
        ' remove anything above, for example clearing the documents.
        If fill IsNot Nothing Then fill(v)
        ' The file is named after the site, which is the name the tests use to find and reopen it.
        v.Save(Path.Combine(Folder, name & ".xml"))
        Return v
    End Function

    ''' <summary>The rows of a table as (column, row) values, read back from the site's file.</summary>
    Function Rows(ByVal site As String, ByVal table As String) As List(Of Dictionary(Of String, Object))
        ' The file is read again instead of reusing the vault built by Create, so the rows include
        ' what the code under test saved.
        Dim v = Vault.Load(Path.Combine(Folder, site & ".xml"))
        Dim t = v.Table(table)
        ' Each row becomes a dictionary from column name to the value read at that column's index.
        Return t.Rows.Select(Function(r) t.Columns.Select(Function(c, i) New KeyValuePair(Of String, Object)(c.Name, t.Get(r, i))) _
                                .ToDictionary(Function(p) p.Key, Function(p) p.Value)).ToList()
    End Function

End Module
