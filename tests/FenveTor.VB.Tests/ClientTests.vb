Imports System.Windows.Forms
Imports MeridianClient

''' <summary>
''' The extensions in the host client (stubs/MeridianClient) as it starts (registering them): pages where
''' registration attached the extension, read-only until Edit; Status and Unregister of a plain extension.
''' </summary>
<Collection("UI")>
Public Class ClientTests

    ''' <summary>
    ''' For site "S8a" this creates S8ab partnered with S8a, then S8a partnered with S8ab and given
    ''' the share list "S8a;S8ab;". It then opens S8a.xml in Sites.Folder and registers the
    ''' extension, so every test starts from a registered session.
    ''' </summary>
    Private Shared Function Client(ByVal site As String, ByVal extension As String) As ExtensionSession
        Sites.Create(site & "b", {site})
        Sites.Create(site, {site & "b"}, site & ";" & site & "b;")
        Dim session As New ExtensionSession(IO.Path.Combine(Sites.Folder, site & ".xml"), extension)
        session.Register()
        Return session
    End Function

    <Fact>
    Public Sub StatusPageIsShownOnDocumentsNotOnFolders()
        ' Dialogs collects any message boxes raised in the block, so the final Empty check shows
        ' that opening either object raised no message.
        Using d As New Dialogs, session = Client("S8a", "CollaborationStatusExtension")
            session.Open(session.Repository.GetFSObject("F1"))
            Assert.Empty(session.Pages)
            Assert.Empty(session.Commands)
            session.Open(session.Repository.GetFSObject("D1"))
            Assert.Single(session.Pages.OfType(Of CollaborationStatusPage))
            Assert.Empty(d.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub StatusPageActsWhileViewedAndEditEndsWithOk()
        Using d As New Dialogs, session = Client("S8c", "CollaborationStatusExtension")
            session.Open(session.Repository.GetFSObject("D1"))
            Dim page = session.Pages.OfType(Of CollaborationStatusPage).Single()
            ' A function rather than an array, so each call rereads the three buttons' current
            ' Enabled state.
            Dim enabled = Function() {"btnEnlistSite", "btnDistributeNow", "btnLockOwnership"}.Select(Function(b) Dialogs.Find(Of Button)(page, b).Enabled).ToArray()
            Assert.Equal({True, True, True}, enabled())
            session.Edit()
            Assert.Equal({False, False, False}, enabled())
            ' Validating ends the edit with OK, which puts the page back in read-only mode and
            ' turns the buttons on again.
            Assert.True(session.Validate())
            Assert.True(page.ReadOnly)
            Assert.Equal({True, True, True}, enabled())
        End Using
    End Sub

    <Fact>
    Public Sub StatusAndUnregisterOfAPlainExtension()
        Using session = Client("S8e", "AllalioEvents")
            Assert.Equal(2, session.Status())
            ' Registering a second time must still leave exactly one UI extension entry, which
            ' Single checks along with its attachments.
            session.Register()
            Assert.NotEmpty(session.Repository.Vault.UIExtensions.Single().AttachedTo)
            session.Unregister()
            Assert.Equal(0, session.Status())
            Assert.Empty(session.Repository.Vault.UIExtensions)
        End Using
    End Sub

End Class
