Imports System.Windows.Forms
Imports FenveTor.InnoCielo.Meridian
Imports FenveTor.InnoCielo.Meridian.Design
Imports RemoteAccessService

''' <summary>
''' Job 3: get the latest revision from the owning site, distribute now, remove a document from the
''' collaboration and retract it from a portal site.
''' </summary>
<Collection("UI")>
Public Class ContentTests

    ''' <summary>
    ''' Opens document D1 of the site as the page's host and raises DataInitialize so the page loads
    ''' its data. It then sets ReadOnly, so the buttons are in their viewing state.
    ''' </summary>
    Private Shared Function Page(ByVal site As String) As CollaborationStatusPage
        Dim p As New CollaborationStatusPage With {.ExtensionHost = Host.Open(site, "D1")}
        p.RaiseDataInitialize()
        p.ReadOnly = True
        Return p
    End Function

    Private Shared Function Command(ByVal composer As BCExtension, ByVal tag As String) As BCExtensionCommandItem
        ' Single throws when no command, or more than one, carries the tag, so a renamed or
        ' duplicated tag fails here.
        Return composer.Commands.Single(Function(c) CStr(c.Tag) = tag)
    End Function

    <Fact>
    Public Sub GetLatestRevisionAsksTheOwnerToSendIt()
        ' The fourth argument makes S4b the owner of D1 at S4a, so a request for the latest
        ' revision is queued at S4b towards S4a, not at S4a.
        Sites.Create("S4a", {"S4b"}, "S4a;S4b;", "$ALLALIO\S4b")
        Sites.Create("S4b", {"S4a"}, "S4a;S4b;")
        Using d As New Dialogs
            Dialogs.Find(Of Button)(Page("S4a"), "btnGetLatestRevision").PerformClick()
            Assert.Single(d.Messages)
        End Using
        ' Only the owner's Transfers table is read; the request is a plain send, because
        ' TransferOwnership stays False.
        Dim row = Sites.Rows("S4b", "Transfers").Single()
        Assert.Equal("S4a", row("TargetShare"))
        Assert.Equal(False, row("TransferOwnership"))
        Assert.Equal(True, row("Pending"))
    End Sub

    <Fact>
    Public Sub DistributeNowQueuesEveryPartnerSite()
        ' S4c is given no owner argument and two partners, so distributing queues one transfer per
        ' partner, two rows in all.
        Sites.Create("S4c", {"S4d", "S4e"}, "S4c;S4d;S4e;")
        Using d As New Dialogs
            Dialogs.Find(Of Button)(Page("S4c"), "btnDistributeNow").PerformClick()
            Assert.Contains("Transfer initiated", d.Messages.Single())
        End Using
        ' The rows are ordered before comparing, so the order in which rows land in Transfers does
        ' not affect the check.
        Assert.Equal({"S4d", "S4e"}, Sites.Rows("S4c", "Transfers").Select(Function(r) CStr(r("TargetShare"))).OrderBy(Function(s) s))
    End Sub

    <Fact>
    Public Sub DistributeNowIsRefusedForADocumentOwnedElsewhere()
        Sites.Create("S4f", {"S4g"}, "S4f;S4g;", "$ALLALIO\S4g")
        Using d As New Dialogs
            Dim p = Page("S4f")
            ' Forces the button on so the click reaches the handler, which must itself refuse a
            ' document owned by S4g and queue nothing.
            Dialogs.Find(Of Button)(p, "btnDistributeNow").Enabled = True
            Dialogs.Find(Of Button)(p, "btnDistributeNow").PerformClick()
            Assert.Contains("owned by S4g", d.Messages.Single())
        End Using
        Assert.Empty(Sites.Rows("S4f", "Transfers"))
    End Sub

    <Fact>
    Public Sub RemoveFromCollaborationClearsTheDocument()
        ' Seeds a Transfers row for D1 targeting S4i (columns 0 and 2), so the test can see that
        ' removal also clears pending transfers.
        Sites.Create("S4h", {"S4i"}, "S4h;S4i;", "$ALLALIO\S4i", Sub(v)
                                                                   Dim t = v.Table("Transfers")
                                                                   Dim row = t.AddRow()
                                                                   t.Set(row, 0, "D1")
                                                                   t.Set(row, 2, "S4i")
                                                               End Sub)
        Dim composer = Host.Composer(New CollaborationStatusExtension, Host.Open("S4h", "D1"))
        composer.RaiseCommandExecute(Command(composer, "RemovefromCollaboration"))
        ' Reloads the vault file from disk, so the assertions see what the command saved rather
        ' than in-memory state.
        Dim doc = Vault.Load(IO.Path.Combine(Sites.Folder, "S4h.xml")).Documents.Single()
        Assert.Null(doc.GetProperty("AMDocumentPropertySet._DOCLOCKID"))
        Assert.Null(doc.GetProperty("Custom.ALLALIOCollaboratingShares"))
        Assert.Empty(Sites.Rows("S4h", "Transfers"))
    End Sub

    <Fact>
    Public Sub RetractRemovesTheDocumentFromThePortalSite()
        Dim port = Host.FreePort()
        Sites.Create("S4p", {"S4j"})
        ' The RemoteAccessServer listens on a free local port and is backed by S4p.xml, so a
        ' retract sent from S4j deletes documents in that file.
        Using remote As New RemoteAccessServer(String.Format("http://127.0.0.1:{0}/ALLALIORemoteAccess/", port), IO.Path.Combine(Sites.Folder, "S4p.xml"))
            Sites.Create("S4j", {"S4p"}, "S4j;S4p;", fill:=Sub(v)
                                                              Dim t = v.Table("ALLALIOShares")
                                                              t.Set(t.Rows(0), t.ColumnIndex("RootURL"), String.Format("http://127.0.0.1:{0}/ALLALIORemoteAccess/ALLALIORemoteAccess.asmx", port))
                                                              ' Share Type 2 with RootURL set to the local server
                                                              ' makes the retract command visible and aims it at
                                                              ' S4p; the confirmation form is then answered with
                                                              ' OK.
                                                              t.Set(t.Rows(0), t.ColumnIndex("Type"), 2)
                                                          End Sub)
            Dim composer = Host.Composer(New CollaborationStatusExtension, Host.Open("S4j", "D1"))
            Dim retract = Command(composer, "RetractfromSharePointSite")
            composer.RaiseCommandLoad(retract)
            Assert.True(retract.Visible)
            Using d As New Dialogs
                d.Answer(Of frmDelistVault)(Sub(f) Dialogs.Find(Of Button)(f, "OK_Button").PerformClick())
                composer.RaiseCommandExecute(retract)
                Assert.Contains("retracted from 'S4p'", d.Messages.Single())
            End Using
        End Using
        ' Once the server has handled the retract, S4p's vault file holds no document.
        Assert.Empty(Vault.Load(IO.Path.Combine(Sites.Folder, "S4p.xml")).Documents)
    End Sub

    <Fact>
    Public Sub RetractFromTheProjectPortalKeepsTheSitesDocument()
        Dim port = Host.FreePort()
        Sites.Create("S4k", {"S4q"}, "S4k;S4q;", fill:=Sub(v)
                                                          Dim t = v.Table("ALLALIOShares")
                                                          t.Set(t.Rows(0), t.ColumnIndex("RootURL"), String.Format("http://127.0.0.1:{0}/ALLALIORemoteAccess/ALLALIORemoteAccess.asmx", port))
                                                          ' Type 4 sends the retract to the project portal.
                                                          ' Although the server is backed by S4k.xml itself,
                                                          ' the site's own D1 must stay there, and no
                                                          ' confirmation form is answered on this path.
                                                          t.Set(t.Rows(0), t.ColumnIndex("Type"), 4)
                                                      End Sub)
        Using remote As New RemoteAccessServer(String.Format("http://127.0.0.1:{0}/ALLALIORemoteAccess/", port), IO.Path.Combine(Sites.Folder, "S4k.xml"))
            Dim composer = Host.Composer(New CollaborationStatusExtension, Host.Open("S4k", "D1"))
            Dim retract = Command(composer, "RetractfromSharePointSite")
            composer.RaiseCommandLoad(retract)
            Using d As New Dialogs
                composer.RaiseCommandExecute(retract)
                Assert.Contains("retracted from the project portal", d.Messages.Single())
            End Using
        End Using
        Assert.Single(Vault.Load(IO.Path.Combine(Sites.Folder, "S4k.xml")).Documents)
    End Sub

End Class
