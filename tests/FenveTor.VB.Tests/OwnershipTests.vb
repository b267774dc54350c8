Imports System.Windows.Forms
Imports FenveTor.InnoCielo.Meridian

''' <summary>
''' Job 2 on the document: enlist a site, lock / unlock the ownership, claim it from the owning site,
''' transfer it to another site — through the collaboration status page and its dialogs.
''' </summary>
<Collection("UI")>
Public Class OwnershipTests

    ''' <summary>
    ''' Opens the collaboration status page on D1, loads it, then makes it read-only; the buttons
    ''' used by the tests still act in that state.
    ''' </summary>
    Private Shared Function Page(ByVal site As String) As CollaborationStatusPage
        Dim p As New CollaborationStatusPage With {.ExtensionHost = Host.Open(site, "D1")}
        p.RaiseDataInitialize()
        p.ReadOnly = True
        Return p
    End Function

    ''' <summary>
    ''' The vault file is reloaded, so the assertions see what the page saved.
    ''' </summary>
    Private Shared Function Doc(ByVal site As String) As VaultObject
        Return Vault.Load(IO.Path.Combine(Sites.Folder, site & ".xml")).Documents.Single(Function(d) d.Id = "D1")
    End Function

    <Fact>
    Public Sub EnlistSiteAddsTheShareAndQueuesTheTransfer()
        ' No shares string is given; after enlisting, the list below holds the own site and the
        ' enlisted one.
        Sites.Create("S2a", {"S2b", "S2c"})
        Using d As New Dialogs
            d.Answer(Of frmEnlistVault)(Sub(f)
                                            Dialogs.Find(Of ComboBox)(f, "cmbVaultToEnlist").SelectedItem = "S2c"
                                            ' Choosing "immediately" is what makes the queued
                                            ' row's OnSchedule False.
                                            Dialogs.Find(Of RadioButton)(f, "radImmediately").Checked = True
                                            ' The address typed here is stored in the site's
                                            ' GCFEMails table.
                                            Dialogs.Find(Of TextBox)(f, "txtEMail").Text = "lead@s2.example"
                                            Dialogs.Find(Of Button)(f, "OK_Button").PerformClick()
                                        End Sub)
            ' The click opens frmEnlistVault modally; the Dialogs timer fills it in and confirms
            ' it.
            Dialogs.Find(Of Button)(Page("S2a"), "btnEnlistSite").PerformClick()
            Assert.Empty(d.Messages)
        End Using
        Assert.Equal("S2a;S2c;", Doc("S2a").GetProperty("Custom.ALLALIOCollaboratingShares"))
        Dim row = Sites.Rows("S2a", "Transfers").Single()
        Assert.Equal("S2c", row("TargetShare"))
        Assert.Equal(True, row("Enlist"))
        Assert.Equal(False, row("OnSchedule"))
        Assert.Equal("lead@s2.example", Sites.Rows("S2a", "GCFEMails").Single()("EMail"))
    End Sub

    <Fact>
    Public Sub LockAndUnlockOwnership()
        Sites.Create("S2d", {"S2e"}, "S2d;S2e;")
        Using d As New Dialogs
            Dim p = Page("S2d")
            Dim button = Dialogs.Find(Of Button)(p, "btnLockOwnership")
            ' Each click writes the lock flag to the vault and flips the button text to the
            ' opposite action.
            button.PerformClick()
            Assert.Equal("True", Doc("S2d").GetProperty("Custom.ALLALIOOwnershipLocked"))
            Assert.Equal("Unlock", button.Text)
            button.PerformClick()
            Assert.Equal("False", Doc("S2d").GetProperty("Custom.ALLALIOOwnershipLocked"))
            Assert.Equal("Lock", button.Text)
            Assert.Empty(d.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub ClaimOwnershipAsksTheOwningSiteToSendIt()
        ' Two vault files exist: at S2f, D1 has a lock value naming S2g; S2g keeps its own copy
        ' unlocked.
        Sites.Create("S2f", {"S2g"}, "S2f;S2g;", "$ALLALIO\S2g")
        Sites.Create("S2g", {"S2f"}, "S2f;S2g;")
        Using d As New Dialogs
            d.Answer(Of frmClaimOwnership)(Sub(f) Dialogs.Find(Of Button)(f, "btnOK").PerformClick())
            Dialogs.Find(Of Button)(Page("S2f"), "btnClaimOwnership").PerformClick()
            ' A single message box confirms the claim and is answered with OK.
            Assert.Contains("Transfer ownership has been initiated", d.Messages.Single())
        End Using
        ' The claim is queued in the owning site's table, S2g, as an ownership transfer to S2f.
        Dim row = Sites.Rows("S2g", "Transfers").Single()
        Assert.Equal("S2f", row("TargetShare"))
        Assert.Equal(True, row("TransferOwnership"))
        ' S2g's lock changes to name S2f with a ":Transfer Pending" suffix.
        Assert.Equal("$ALLALIO\S2f:Transfer Pending", Doc("S2g").GetProperty("AMDocumentPropertySet._DOCLOCKID"))
    End Sub

    <Fact>
    Public Sub ClaimOfADocumentOwnedHereIsRefused()
        ' With no lock value the document counts as owned at S2h, so the claim button is disabled
        ' and no dialog opens.
        Sites.Create("S2h", {"S2i"}, "S2h;S2i;")
        Using d As New Dialogs
            Dim p = Page("S2h")
            Dim claim = Dialogs.Find(Of Button)(p, "btnClaimOwnership")
            Assert.False(claim.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub TransferOwnershipQueuesItAndLocksTheDocumentForTheTarget()
        ' The fill sets the first document's WorkflowState to 1 before the vault is saved.
        Sites.Create("S2j", {"S2k"}, "S2j;S2k;", fill:=Sub(v) v.Documents(0).WorkflowState = 1)
        Using d As New Dialogs
            d.Answer(Of frmTransferOwnership)(Sub(f)
                                                  Dialogs.Find(Of ComboBox)(f, "cmbTargetShare").SelectedItem = "S2k"
                                                  ' The standalone option is the one that shows up as
                                                  ' "NOREFS" in the row's Options.
                                                  Dialogs.Find(Of RadioButton)(f, "rbtnStandaloneDoc").Checked = True
                                                  Dialogs.Find(Of Button)(f, "OK_Button").PerformClick()
                                              End Sub)
            Dialogs.Find(Of Button)(Page("S2j"), "btnTransferOwnership").PerformClick()
            Assert.Empty(d.Messages)
        End Using
        Dim row = Sites.Rows("S2j", "Transfers").Single()
        Assert.Equal("S2k", row("TargetShare"))
        Assert.Equal(True, row("TransferOwnership"))
        Assert.Equal("NOREFS", row("Options"))
        ' Unlike a claim, the transfer sets the lock to the bare target share name.
        Assert.Equal("S2k", Doc("S2j").GetProperty("AMDocumentPropertySet._DOCLOCKID"))
    End Sub

End Class
