Imports FenveTor.InnoCielo.Meridian
Imports FenveTor.InnoCielo.Meridian.Design
Imports FenveTor.InnoCielo.Meridian.Extensions
Imports FenveTor.InnoCielo.Meridian.Server

''' <summary>
''' Job 7: registering the extensions in a vault creates the ALLALIO privileges and properties and
''' attaches the extensions to the document types.
''' </summary>
Public Class RegisterTests

    ''' <summary>Registers the extension in the vault as the host does, under the sink's class name.</summary>
    Private Shared Function Register(ByVal repository As BCRepository, ByVal sink As BCExtensionSink) As VaultUIExtension
        ' Id takes the sink's short class name and Name its full name, and the record is added to
        ' the vault's UI extensions before the register event is raised, so the event's extension
        ' reference points at a record the vault already holds.
        Dim data As New VaultUIExtension With {.Id = sink.GetType().Name, .Name = sink.GetType().FullName}
        repository.Vault.UIExtensions.Add(data)
        ' The extensions create their privileges, properties and document type attachments while
        ' handling this event; the arguments carry a reference to the new record and the
        ' repository's environment.
        sink.Extension.RaiseExtensionRegister(New ExtensionRegisterEventArgs With {.ExtensionRef = New BCComRef(repository, data), .Environment = repository.Environment})
        Return data
    End Function

    <Fact>
    Public Sub RegisteringCreatesPrivilegesPropertiesAndAttachments()
        Dim repository = New BCRepository(New Vault With {.Name = "R1"})
        repository.Vault.DocumentTypes.Add(New VaultType With {.Id = "Drawing", .Name = "Drawing"})
        ' A second document type whose name starts with an underscore; the final assertion lists
        ' only "Drawing" among the status extension's document type attachments, so this one must
        ' be left unattached.
        repository.Vault.DocumentTypes.Add(New VaultType With {.Id = "_Internal", .Name = "_Internal"})
        repository.Vault.PropertySets.Add(New VaultPropertySet With {.Name = "Custom"})
        Dim status = Register(repository, New CollaborationStatusExtension)
        Register(repository, New AllalioFolderExtension)
        Register(repository, New ProjectPortalExtension)

        ' All three extensions together must yield exactly these eight privilege names; sorting
        ' the actual names first makes the check independent of the order in which the extensions
        ' create them.
        Assert.Equal({"ClaimOwnership", "Distribute", "EditLockedDocument", "EnlistVault", "GetLatestRevision", "LockOwnership", "ManageCollaboration", "TransferOwnership"},
                     repository.Vault.PrivilegeDefs.Select(Function(p) p.Name).OrderBy(Function(n) n))
        Assert.All(repository.Vault.PrivilegeDefs, Sub(p) Assert.Equal("Global Collaboration", p.Category))
        Dim custom = repository.Environment.PropertySets("Custom")
        Assert.Equal(PropertyValueKind.Boolean, custom.PropertyDefs("ALLALIOOwnershipLocked").Type)
        Assert.Equal(PropertyValueKind.DateTime, custom.PropertyDefs("ALLALIOLastPropertyUpdate").Type)
        ' This property is only checked for presence, by IndexOf returning zero or more, not for
        ' its type.
        Assert.True(custom.PropertyDefs.IndexOf("GCFWEBSITEARG2") >= 0)
        Dim folderSet = repository.Environment.PropertySets("ALLALIOFolderPropertySet")
        Assert.Equal(PropertyValueKind.DateTime, folderSet.PropertyDefs("WebProjectSyncDate").Type)
        ' The folder property set did not exist before registration, and this name must be defined
        ' in it exactly once; a duplicate definition would fail this count.
        Assert.Equal(1, folderSet.PropertyDefs.Cast(Of BCPropertyDef).Count(Function(d) d.Name = "ALLALIOCollaboratingShares"))
        Assert.Equal({"Drawing"}, status.AttachedTo.Where(Function(a) a.Kind = "DocumentType").Select(Function(a) a.Target))
    End Sub

    <Fact>
    Public Sub RegisteringAgainKeepsWhatExists()
        Dim repository = New BCRepository(New Vault With {.Name = "R2"})
        repository.Vault.PropertySets.Add(New VaultPropertySet With {.Name = "Custom"})
        Register(repository, New CollaborationStatusExtension)
        ' Registering the same extension a second time must find the existing definitions instead
        ' of adding them again.
        Register(repository, New CollaborationStatusExtension)
        ' Both counts equal what a single registration leaves: eight privileges and eleven
        ' properties in the Custom set.
        Assert.Equal(8, repository.Vault.PrivilegeDefs.Count)
        Assert.Equal(11, repository.Vault.PropertySets.Single(Function(s) s.Name = "Custom").PropertyDefs.Count)
    End Sub

End Class
