Imports FenveTor.InnoCielo.Meridian.Design
Imports System.ComponentModel
#Region "  Imports  "

Imports FenveTor.InnoCielo.Meridian.Scripting
Imports FenveTor.InnoCielo.Meridian

#End Region
''' <summary>
''' TPages to show Kronodoc workspace related settings and commands
''' </summary>
''' 
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class KronodocWorkspacePage
    Inherits BCExtensionPageControl

#Region "Fields"

    ''' <summary>
    ''' True only when the WorkspaceInfo folder property exists and the panel reports the workspace
    ''' as enlisted.
    ''' </summary>
    Private IsKronodocEnlisted As Boolean

#End Region

    ''' <summary>
    ''' Tpage register
    ''' </summary>
    ''' <remarks></remarks>
    ''' 

    Public Sub New()
        MyBase.New()

        Me.InitializeComponent()
    End Sub

#Region "Tpage Delegates"

    ''' <summary>
    ''' Tpage Caption and data to show
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub KronodocWorkspacePage_DataInitialize(ByVal sender As Object, ByVal e As FenveTor.InnoCielo.Meridian.Design.InitializeEventArgs) Handles Me.DataInitialize
        ' Replaces the designer caption with the resource string.
        Me.Caption = My.Resources.ALLALIOCollaborationStatusResources.Caption_Collaboration
        Me.ShowKronodocWorkspacePanel()

    End Sub
    ''' <summary>
    ''' The enlist property is written only when the checkbox differs from the value the panel
    ''' loaded, so an unchanged page does not rewrite it. The folder transfer starts on every
    ''' validation.
    ''' </summary>
    Private Sub KronodocWorkspacePage_DataValidated(ByVal sender As Object, _
                                        ByVal e As System.EventArgs) Handles Me.DataValidated
        'update elements in tpbar if folder changed name
        Using folder As BCSFolder = Me.ExtensionHost.ScriptObjects.Folder
            'check state of the check box - current state compares with the state before change

            If KronodocWorkspacePanel1.cbAutoEnlist.Checked.CompareTo(KronodocWorkspacePanel1.EnlistProjectSharesCheked) <> 0 Then
                ' set properties just if the project has been Enlisted/Unenlisted
                folder.Properties.Item("ALLALIOFolderPropertySet.EnlistProjectSharesForProjectCopies") = _
                    KronodocWorkspacePanel1.cbAutoEnlist.Checked
            End If
        End Using


        'Initiate folder transfer job
        InitiateFolderTransfer(Me.ExtensionHost)

    End Sub
    ''' <summary>
    ''' Order matters: the read-only state sets the checkbox first, and the privilege check
    ''' afterwards can only disable it. A user without EnlistVault never gets an enabled checkbox.
    ''' </summary>
    Private Sub KronodocWorkspacePage_ReadOnlyChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ReadOnlyChanged
        ' Make the EnlistProjects checkbox read-write only when the Page is in read-write mode 
        ' and the user logged in has EnlistVault privilege.
        Dim is_read_write As Boolean = Not Me.ReadOnly
        KronodocWorkspacePanel1.cbAutoEnlist.Enabled = is_read_write

        ' Disable the checkbox if the Privilege of the current user is without EnlistVault.
        If Not Me.ReadOnly AndAlso Not Me.ExtensionHost.ScriptObjects.User.HasPrivilege("EnlistVault") Then
            KronodocWorkspacePanel1.cbAutoEnlist.Enabled = False
        End If


    End Sub

#End Region

#Region "Private Methods"

    Private Sub ShowKronodocWorkspacePanel()

        ' The panel gets the host before it is queried for enlistment and before its controls are
        ' built.
        KronodocWorkspacePanel1.ExtensionHost = Me.ExtensionHost

        ' CheckKronodocEnlisted uses And, not AndAlso, so IsEnlistedToKronodoc runs even when
        ' WorkspaceInfo is absent.
        CheckKronodocEnlisted()

        KronodocWorkspacePanel1.Show()

        ' Errors while building the workspace controls are shown in a dialog and not rethrown, so
        ' the page still opens.
        Try
            KronodocWorkspacePanel1.ShowWorkspaceControls()


        Catch ex As Exception
            MessageBox.Show(String.Format(My.Resources.ALLALIOCollaborationStatusResources.An_error_occured_controls, ex.Message), KronodocWorkspacePanel.KdString.DialogCaption, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Check folder property value to difine if the workspace has been enlisted already
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CheckKronodocEnlisted()
        ' Folder property WorkspaceInfo exists and the workspace is enlisted
        IsKronodocEnlisted = IsFolderPropertyExist(Me.ExtensionHost, "WorkspaceInfo") And KronodocWorkspacePanel1.IsEnlistedToKronodoc()
    End Sub

#End Region

    Private Sub KronodocWorkspacePanel1_Load(sender As System.Object, e As System.EventArgs)

    End Sub

End Class
