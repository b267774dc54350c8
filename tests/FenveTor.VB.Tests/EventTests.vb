Imports System.Windows.Forms
Imports FenveTor.InnoCielo.Meridian
Imports FenveTor.InnoCielo.Meridian.Design
Imports FenveTor.InnoCielo.Meridian.Scripting
Imports FenveTor.InnoCielo.Meridian.Server

''' <summary>
''' Job 4: the vault events — delete, revoke and type change are sent to the other sites as commands;
''' the export and import hooks of the briefcase; a document made in a shared folder (the client's wizard) is enlisted.
''' </summary>
<Collection("UI")>
Public Class EventTests

    ''' <summary>
    ''' Flattens the site's ALLALIOCommands rows into "TargetShare:Command" strings, so a test can
    ''' compare the whole queue with one array. For example, a row with TargetShare S7b and Command
    ''' DELETEDOC becomes "S7b:DELETEDOC". The strings keep the order Sites.Rows returns.
    ''' </summary>
    Private Shared Function Commands(ByVal site As String) As List(Of String)
        Return Sites.Rows(site, "ALLALIOCommands").Select(Function(r) CStr(r("TargetShare")) & ":" & CStr(r("Command"))).ToList()
    End Function

    ''' <summary>
    ''' Used as a fill callback to record that document D1 was already sent to the given share, by
    ''' adding one ALLALIOLastTransferDate row. The event handlers then read that table to decide
    ''' which sites get a command.
    ''' </summary>
    Private Shared Sub Sent(ByVal v As Vault, ByVal share As String)
        Dim t = v.Table("ALLALIOLastTransferDate")
        Dim row = t.AddRow()
        t.Set(row, t.ColumnIndex("DocumentID"), "D1")
        t.Set(row, t.ColumnIndex("WorkPackageID"), "")
        t.Set(row, t.ColumnIndex("TargetShare"), share)
        ' The transfer is dated one day after now, so it is later than any time taken while the
        ' test runs.
        t.Set(row, t.ColumnIndex("TransferDate"), DateTime.Now.AddDays(1))
    End Sub

    <Fact>
    Public Sub DeleteIsSentToTheSitesThatHaveTheDocument()
        ' S7a collaborates with S7b and S7c, but only S7b has a transfer row. The expected single
        ' command to S7b therefore shows the delete goes only to sites the document was sent to,
        ' not to every share in the list.
        Sites.Create("S7a", {"S7b", "S7c"}, "S7a;S7b;S7c;", fill:=Sub(v) Sent(v, "S7b"))
        Dim h = Host.Open("S7a", "D1")
        ' The event is raised on the composer directly, with the host's current object D1 as its
        ' argument, as the host would raise it after a delete.
        Host.Composer(New CollaborationStatusExtension, h).RaiseEvent("AfterDelete", New CurrentObjectEventArgs With {.CurrentObject = h.CurrentObject})
        Assert.Equal({"S7b:DELETEDOC"}, Commands("S7a"))
        ' Once the delete command is queued, the document's transfer rows are gone.
        Assert.Empty(Sites.Rows("S7a", "ALLALIOLastTransferDate"))
    End Sub

    <Fact>
    Public Sub RevokeIsSentToTheSitesTheRevisionWentTo()
        ' The fill records a send to S7e and sets the first document's version to 2 before the
        ' vault is saved.
        Sites.Create("S7d", {"S7e"}, "S7d;S7e;", fill:=Sub(v)
                                                          Sent(v, "S7e")
                                                          v.Documents(0).Version = 2
                                                      End Sub)
        Dim h = Host.Open("S7d", "D1")
        Dim composer = Host.Composer(New CollaborationStatusExtension, h)
        ' Before and After are raised in the order the host raises them around a revoke, and the
        ' queue is checked only after both.
        composer.RaiseEvent("BeforeRevokeWF", New CancelDocumentEventArgs With {.Document = h.CurrentObject})
        composer.RaiseEvent("AfterRevokeWF", New DocumentEventArgs With {.Document = h.CurrentObject})
        Assert.Equal({"S7e:REVOKEDOCUMENT"}, Commands("S7d"))
    End Sub

    <Fact>
    Public Sub TypeChangeIsSentWithTheOldTypeFirst()
        Sites.Create("S7f", {"S7g"}, "S7f;S7g;")
        Dim h = Host.Open("S7f", "D1")
        ' The new type is looked up by name in the repository's environment. The old type,
        ' "Drawing" in the expected command, comes from the document as created.
        Dim report = h.Repository.Environment.DocumentTypes("Report")
        Host.Composer(New CollaborationStatusExtension, h).RaiseEvent("AfterChangeDocumentType",
            New DocumentTypeChangeEventArgs With {.Document = h.CurrentObject, .DocumentType = report})
        ' The command carries both type names quoted, the old one first: CHANGEDOCUMENTTYPE
        ' "Drawing" "Report".
        Assert.Equal({"S7g:CHANGEDOCUMENTTYPE ""Drawing"" ""Report"""}, Commands("S7f"))
    End Sub

    ''' <summary>The briefcase of an export to the target share, with the events of its opening.</summary>
    Private Shared Function Export(ByVal h As Extensions.ExtensionHost, ByVal composer As BCExtension, ByVal target As String,
                                   ByVal enlist As Boolean, ByVal transfer As Boolean) As BCSBriefcase
        ' The briefcase tag argument is set on the vault before the briefcase is opened, so the
        ' handlers of the later events see the export tag.
        h.ScriptObjects.Vault.Arguments("ALLALIOBriefcaseTag") = "$ALLALIO::EXPORT"
        ' Adding DateTime.Now.Ticks to the file name gives each call its own briefcase path in the
        ' shared sites folder.
        Dim briefcase As New BCSBriefcase(IO.Path.Combine(Sites.Folder, "B" & DateTime.Now.Ticks & ".brc"))
        briefcase.Properties("ALLALIOTargetShare") = target
        briefcase.Properties("ALLALIOEnlistment") = enlist
        briefcase.Properties("ALLALIOTransferOwnership") = transfer
        ' The three properties are set before AfterOpenBriefcase is raised, so the handler can
        ' read the target and both flags.
        composer.RaiseEvent("AfterOpenBriefcase", New BriefcaseEventArgs With {.Briefcase = briefcase})
        Return briefcase
    End Function

    <Fact>
    Public Sub ExportIncludesTheDocumentAndRecordsTheTransfer()
        Sites.Create("S7h", {"S7i"}, "S7h;S7i;")
        Dim h = Host.Open("S7h", "D1")
        Dim composer = Host.Composer(New AllalioEvents, h)
        ' This exports with enlist set and without an ownership transfer.
        Dim briefcase = Export(h, composer, "S7i", True, False)
        Dim include As New CancelIncludeToBriefcaseEventArgs With {.Briefcase = briefcase}
        composer.RaiseEvent("BeforeIncludeToBriefcase", include)
        Assert.Empty(h.BatchOperation.Failures)
        ' With the transfer flag false, the include does not ask for a checkout.
        Assert.False(include.CheckOut)
        composer.RaiseEvent("AfterIncludeToBriefcase", New IncludeToBriefcaseEventArgs With {.Briefcase = briefcase})
        ' After the include, exactly one transfer row exists; it targets S7i and is marked
        ' InTransit.
        Dim row = Sites.Rows("S7h", "ALLALIOLastTransferDate").Single()
        Assert.Equal("S7i", row("TargetShare"))
        Assert.Equal(True, row("InTransit"))
    End Sub

    <Fact>
    Public Sub ExportSkipsADocumentAnotherSiteOwns()
        ' The fourth argument gives D1 a lock value naming S7l, while the export targets S7k.
        Sites.Create("S7j", {"S7k", "S7l"}, "S7j;S7k;S7l;", "$ALLALIO\S7l")
        Dim h = Host.Open("S7j", "D1")
        Dim composer = Host.Composer(New AllalioEvents, h)
        Dim briefcase = Export(h, composer, "S7k", False, False)
        composer.RaiseEvent("BeforeIncludeToBriefcase", New CancelIncludeToBriefcaseEventArgs With {.Briefcase = briefcase})
        ' Instead of failing the whole batch, the include records a single "SKIP::3" failure on
        ' the batch operation.
        Assert.Equal({"SKIP::3"}, h.BatchOperation.Failures)
    End Sub

    <Fact>
    Public Sub ImportOfADocumentNotLockedForTheTransferIsSkipped()
        ' The two sites differ only in their lock value: S7m has none, and S7o has one naming S7p.
        ' The loop runs the same import against both.
        Sites.Create("S7m", {"S7n", "S7x"}, "S7m;S7n;S7x;")
        Sites.Create("S7o", {"S7p", "S7y"}, "S7o;S7p;S7y;", "$ALLALIO\S7p")
        For Each site In {"S7m", "S7o"}
            Dim h = Host.Open(site, "D1")
            Dim composer = Host.Composer(New AllalioEvents, h)
            h.ScriptObjects.Vault.Arguments("ALLALIOBriefcaseTag") = "$ALLALIO::ICM"
            Dim briefcase As New BCSBriefcase("import.brc")
            ' An ownership transfer from the sender resets the last transfer date of the other sites.
            briefcase.Properties("ALLALIOTransferOwnership") = True
            ' The sender is S7n for S7m and S7p for S7o, so only at S7o does the sender match the
            ' share named in the lock.
            briefcase.Properties("ALLALIOSourceShare") = If(site = "S7m", "S7n", "S7p")
            composer.RaiseEvent("BeforeImportFromBriefcase", New CancelImportFromBriefcaseEventArgs With {.Briefcase = briefcase, .Mode = SBriefcaseImportMode.Auto})
            ' Select is lazy, so the target shares are read when the assertions enumerate them,
            ' after the event has run.
            Dim resets = Sites.Rows(site, "ALLALIOLastTransferDate").Select(Function(r) r("TargetShare"))
            If site = "S7m" Then
                ' At S7m the import fails once with the not-locked message, and no transfer date
                ' is reset.
                Assert.Contains("is not locked in ALLALIO", h.BatchOperation.Failures.Single())
                Assert.Empty(resets)
            Else
                Assert.Empty(h.BatchOperation.Failures)
                ' At S7o exactly one row is left, for S7y: neither the importing site nor the
                ' sender S7p.
                Assert.Equal({"S7y"}, resets)
            End If
        Next
    End Sub

    <Fact>
    Public Sub DocumentImportedIntoASharedFolderIsEnlisted()
        ' No collaborating shares are given for the document; instead the folder F1 gets the
        ' shares and the enlist flag for project copies.
        Sites.Create("S7q", {"S7r"}, fill:=Sub(v)
                                               v.Folders(0).SetProperty("ALLALIOFolderPropertySet.ALLALIOCollaboratingShares", "S7q;S7r;")
                                               v.Folders(0).SetProperty("ALLALIOFolderPropertySet.EnlistProjectSharesForProjectCopies", "True")
                                           End Sub)
        ' The host client's new-document wizard raises AfterWizard with the import details.
        Using d As New Dialogs, session As New MeridianClient.ExtensionSession(IO.Path.Combine(Sites.Folder, "S7q.xml"), "AllalioEvents")
            session.Register()
            ' Answer(Of Form) matches every visible form, so whatever the wizard shows is
            ' confirmed with its control named "OK".
            d.Answer(Of Form)(Sub(f) Dialogs.Find(Of Button)(f, "OK").PerformClick())
            ' A new Drawing named P-201.dwg is made in folder F1 through the client session.
            session.NewDocument(session.Repository.GetFSObject("F1"), "Drawing", "P-201.dwg")
        End Using
        ' The vault is reloaded from its file after the session has ended, so the assertions read
        ' what was saved.
        Dim doc = Vault.Load(IO.Path.Combine(Sites.Folder, "S7q.xml")).Documents.Single(Function(x) x.Name = "P-201.dwg")
        Assert.Equal("S7q;S7r;", doc.GetProperty("Custom.ALLALIOCollaboratingShares"))
        ' Exactly one transfer is queued, to S7r, the folder's only share besides S7q.
        Assert.Equal("S7r", Sites.Rows("S7q", "Transfers").Single()("TargetShare"))
    End Sub

End Class
