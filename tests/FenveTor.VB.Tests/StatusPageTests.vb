Imports System.Windows.Forms
Imports FenveTor.InnoCielo.Meridian

''' <summary>
''' Job 1: the collaboration status page lists the document's sites and asks each for its state.
''' </summary>
<Collection("UI")>
Public Class StatusPageTests

    Private Shared Function ShowPage(ByVal site As String) As ListView
        ' The page is bound to document D1 of the given site, and its events are raised in this
        ' order before the list is looked up by control name.
        Dim page As New CollaborationStatusPage With {.ExtensionHost = Host.Open(site, "D1")}
        page.RaiseDataInitialize()
        page.ReadOnly = True
        page.RaiseShown()
        Return Dialogs.Find(Of ListView)(page, "LV_EnlistedVaults")
    End Function

    <Fact>
    Public Sub EachSiteReportsItsVersionStatusAndOwner()
        Sites.Create("S1a", {"S1b"}, "S1a;S1b;", "$ALLALIO\S1b")
        Sites.Create("S1b", {"S1a"}, "S1a;S1b;", fill:=Sub(v) v.Documents(0).Version = 4)
        Using d As New Dialogs
            Dim rows = ShowPage("S1a").Items.Cast(Of ListViewItem).ToList()
            ' Dialogs collects the messages shown while it is in use, and a page that reached both
            ' sites shows none.
            Assert.Empty(d.Messages)
            ' The part of each item's text before the first slash is the share name, with the
            ' local site listed first.
            Assert.Equal({"S1a", "S1b"}, rows.Select(Function(r) r.Text.Split("/"c)(0)))
            Dim remote = rows(1)
            ' The remote row shows S1b's own data: version 4 set through fill rather than the
            ' local version 3.
            Assert.Equal("4", remote.SubItems(1).Text)
            Assert.Equal("Released", remote.SubItems(2).Text)
            Assert.Equal("S1b", remote.SubItems(4).Text)
            Assert.True(remote.Font.Bold)
            ' Both rows name S1b in the owner column, because S1b holds the lock id.
            Assert.Equal("S1b", rows(0).SubItems(4).Text)
        End Using
    End Sub

    <Fact>
    Public Sub SiteWithoutTheDocumentIsWaitingForItsFirstSync()
        Sites.Create("S1c", {"S1d"}, "S1c;S1d;")
        ' S1d still lists the shares but has no documents, so asking it about D1 finds nothing.
        Sites.Create("S1d", {"S1c"}, fill:=Sub(v) v.Documents.Clear())
        Using d As New Dialogs
            Dim page As New CollaborationStatusPage With {.ExtensionHost = Host.Open("S1c", "D1")}
            page.RaiseDataInitialize()
            page.ReadOnly = True
            page.RaiseShown()
            Dim rows = Dialogs.Find(Of ListView)(page, "LV_EnlistedVaults").Items
            Assert.Equal("Document not found", rows(1).SubItems(2).Text)
            Assert.Contains("Waiting for the first synchronization with S1d", Dialogs.Find(Of Label)(page, "lblRemarks").Text)
        End Using
    End Sub

    <Fact>
    Public Sub SiteThatCannotBeReachedIsShownSo()
        Sites.Create("S1e", {"S1f"}, "S1e;S1f;", fill:=Sub(v)
                                                         Dim t = v.Table("ALLALIOShares")
                                                         ' Row 0 is S1f, because Create adds the other shares
                                                         ' before the site's own; the changed root URL makes
                                                         ' the call to S1f fail.
                                                         t.Set(t.Rows(0), t.ColumnIndex("RootURL"), "http://sites.example/S1f")
                                                     End Sub)
        Using d As New Dialogs
            Dim rows = ShowPage("S1e").Items
            ' An unreachable site is shown with the same text as a missing document or server.
            Assert.Equal("Document or server not found.", rows(1).SubItems(2).Text)
        End Using
    End Sub

End Class
