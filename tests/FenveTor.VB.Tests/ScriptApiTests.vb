Imports FenveTor.InnoCielo.Meridian
Imports FenveTor.InnoCielo.Meridian.Server

''' <summary>
''' Job 5: AllalioSupport as the vault scripts of another site call it (document status, request owner,
''' initiate transfer, copy a remote table).
''' </summary>
Public Class ScriptApiTests

    ''' <summary>
    ''' Each call opens the site's file again from the shared folder, so the returned support object
    ''' sees whatever earlier calls saved there.
    ''' </summary>
    Private Shared Function Support(ByVal site As String) As AllalioSupport
        Return New AllalioSupport With {.Repository = BCRepository.Open(IO.Path.Combine(Sites.Folder, site & ".xml"))}
    End Function

    <Fact>
    Public Sub DocumentStatusAsksTheOwningSite()
        ' Both sites list both shares as collaborating, and only S5b is given the document's lock.
        Sites.Create("S5a", {"S5b"}, "S5a;S5b;")
        Sites.Create("S5b", {"S5a"}, "S5a;S5b;", "$ALLALIO\S5b")
        Using local = BCRepository.Open(IO.Path.Combine(Sites.Folder, "S5a.xml"))
            ' Calls the ALLALIODocumentStatus script of site S5b through the remote vault client,
            ' passing the document's global ID and the asking share; the answer is an array read
            ' by position.
            Dim status = Client.RemoteVaults.Call("http://127.0.0.1/S5b", "admin", "secret", "S5b", Nothing, "ALLALIODocumentStatus", {Sites.DocGlobalID, "S5a"})
            Assert.Equal("D1", status(0))
            ' Position 1 is the version, and 3 is the version Sites.Create gives D1.
            Assert.Equal(3, status(1))
            Assert.Equal(True, status(4))
            ' Position 7 returns the lock id exactly as S5b stored it.
            Assert.Equal("$ALLALIO\S5b", status(7))
        End Using
    End Sub

    <Fact>
    Public Sub RequestOwnerQueuesTheTransferAndMarksThePendingLock()
        Sites.Create("S5c", {"S5d"}, "S5c;S5d;")
        ' The second argument is the target share and the user joined by a semicolon, here share
        ' S5d and user admin.
        Dim result = Support("S5c").RequestOwner("D1", "S5d;admin", "a@b.example", "please", True)
        Assert.StartsWith("Transfer ownership has been initiated", result)
        ' The request writes exactly one row into the Transfers table of the asking site S5c.
        Dim row = Sites.Rows("S5c", "Transfers").Single()
        Assert.Equal("S5d", row("TargetShare"))
        Assert.Equal(True, row("TransferOwnership"))
        Assert.Equal("NOREFS", row("Options"))
        Dim doc = Vault.Load(IO.Path.Combine(Sites.Folder, "S5c.xml")).Documents.Single()
        ' The document's lock id becomes the target's lock prefix followed by ":Transfer Pending",
        ' which marks the lock as waiting for the transfer.
        Assert.Equal("$ALLALIO\S5d:Transfer Pending", doc.GetProperty("AMDocumentPropertySet._DOCLOCKID"))
    End Sub

    <Fact>
    Public Sub RequestOwnerRefusesWhatItCannotGive()
        Sites.Create("S5e", {"S5f"}, "S5e;S5f;", "$ALLALIO\S5f")
        ' Three cases that must each return a message instead of queueing a transfer: a lock held
        ' by another site, the manual ownership lock set to True, and a share name missing from
        ' the shares table.
        Assert.Equal("Document is locked in 'S5f'", Support("S5e").RequestOwner("D1", "S5f;admin", "", "", False))
        Sites.Create("S5g", {"S5h"}, "S5g;S5h;", fill:=Sub(v) v.Documents(0).SetProperty("Custom.ALLALIOOwnershipLocked", "True"))
        Assert.Equal("Ownership locked manually", Support("S5g").RequestOwner("D1", "S5h;admin", "", "", False))
        Sites.Create("S5i", {"S5j"}, "S5i;S5j;")
        Assert.Equal("Unknown share name: 'Nowhere'", Support("S5i").RequestOwner("D1", "Nowhere;admin", "", "", False))
        ' None of the refusals may leave a transfer row behind.
        Assert.Empty(Sites.Rows("S5i", "Transfers"))
    End Sub

    <Fact>
    Public Sub InitiateTransferAddsOnePendingRow()
        Sites.Create("S5k", {"S5l", "XS5l"}, "S5k;XS5l;")
        Dim s = Support("S5k")
        ' The two calls name the same document and target, and only the first passes
        ' NextToDoPerson.
        s.InitiateTransfer("D1", "S5l", False, True, True, "", "", "P-101.dwg", NextToDoPerson:="admin")
        s.InitiateTransfer("D1", "S5l", False, True, True, "", "", "P-101.dwg")
        ' Single fails unless the second call left exactly one row, so repeating a transfer must
        ' not add a second pending row.
        Dim row = Sites.Rows("S5k", "Transfers").Single()
        Assert.Equal(True, row("Pending"))
        Assert.Equal(True, row("Enlist"))
        Assert.IsType(Of DateTime)(row("ActionDate"))
        ' The target becomes a collaborating site although a longer share name ends with its name.
        Dim doc = Vault.Load(IO.Path.Combine(Sites.Folder, "S5k.xml")).Documents.Single()
        ' The shares start as "S5k;XS5l;"; because "XS5l;" contains "S5l;", a plain substring test
        ' would wrongly treat S5l as present, and the expected value shows S5l inserted between
        ' the others.
        Assert.Equal("S5k;S5l;XS5l;", doc.GetProperty("Custom.ALLALIOCollaboratingShares"))
    End Sub

    <Fact>
    Public Sub UpdateTableCopiesTheRemoteRowsOfThatShare()
        Sites.Create("S5m", {"S5n"}, fill:=Sub(v)
                                               Dim t = v.Table("GCFEMails")
                                               t.Set(t.AddRow(), 0, "old@s5m.example")
                                           End Sub)
        Sites.Create("S5n", {"S5m"}, fill:=Sub(v)
                                               Dim t = v.Table("GCFEMails")
                                               t.Set(t.AddRow(), 0, "one@s5n.example")
                                               t.Set(t.AddRow(), 0, "two@s5n.example")
                                           End Sub)
        ' An empty string means the update succeeded.
        Assert.Equal("", Support("S5m").UpdateTable("GCFEMails", "S5n", {"EMail"}, ""))
        ' The local row stays and both rows of S5n are added; both sides are sorted, so the order
        ' in which rows are stored does not matter.
        Assert.Equal({"old@s5m.example", "one@s5n.example", "two@s5n.example"}.OrderBy(Function(x) x),
                     Sites.Rows("S5m", "GCFEMails").Select(Function(r) CStr(r("EMail"))).OrderBy(Function(x) x))
        ' A remote call without document or arguments gives the remote answer; a failed one is named.
        Assert.Equal(True, Support("S5m").CallRemote("S5n", "", "ALLALIOAvailableForCollaboration", Nothing))
        ' A failed update returns text that contains the error for the unknown share.
        Assert.Contains("Unknown share name: 'Nowhere'", Support("S5m").UpdateTable("GCFEMails", "Nowhere", {"EMail"}, ""))
    End Sub

End Class
