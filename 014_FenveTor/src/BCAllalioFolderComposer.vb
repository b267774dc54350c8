' Adds collaboration handling to folders and keeps the list of collaborating shares in the folder
' property ALLALIOFolderPropertySet.ALLALIOCollaboratingShares. After the wizard runs on a file
' import, FolderEnlist picks shares from a dialog or from a script value, saves the sorted list
' and queues transfers to shares that were newly added. Delete and role-assignment events come in
' pairs: the first event of each pair stores a snapshot in private fields, and the second reads it
' to decide whether to queue remote delete or role-replication commands. On registration, the
' component creates the property set and its property definitions.
Imports System.Runtime.InteropServices
Imports FenveTor.InnoCielo.Meridian
Imports FenveTor.InnoCielo.Meridian.Server
Imports FenveTor.InnoCielo.Meridian.Scripting
Imports FenveTor.InnoCielo.Meridian.Design
Imports System.Windows.Forms

<ComVisible(False)> _
Public Class BCAllalioFolderComposer
    Inherits BCExtension

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' BeforeDelete fills these three fields and AfterDelete reads them, so the two events must run
    ''' in that order on the same instance.
    ''' </summary>
    Private DeleteFolderPath As String
    Private DeleteFolderShares As String
    Private DoFolderDelete As Boolean

    ''' <summary>
    ''' OpenAssignRoles fills these fields and CloseAssignRoles consumes them; the roles string is
    ''' the snapshot taken before editing.
    ''' </summary>
    Private AssignRolesOpenRoles As String
    Private AssignRolesShares As String
    Private DoAssignRoles As Boolean

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        ' Chains to the parameterless constructor so the command exists before the component is
        ' added to the container.
        MyClass.New()

        'Requerido para la compatibilidad con el Diseñador de componentes.
        If (Not container Is Nothing) Then
            container.Add(Me)
        End If

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Child components are disposed only on explicit disposal; MyBase.Dispose is in
            ' Finally so it still runs if that throws.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'NOTA: el Diseñador de componentes requiere el siguiente procedimiento
    'Se puede modificar usando el Diseñador de componentes.
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim extensioncommand1 As FenveTor.InnoCielo.Meridian.Design.BCExtensionCommand = New FenveTor.InnoCielo.Meridian.Design.BCExtensionCommand
        '
        'extensioncommand1
        '
        extensioncommand1.Caption = "Set Collaborating Shares"
        extensioncommand1.Checked = false
        extensioncommand1.Enabled = true
        extensioncommand1.Icon = Nothing
        extensioncommand1.Tag = "EnlistSite"
        extensioncommand1.Visible = true
        Me.Commands.Add(extensioncommand1)
        '
        'BCAllalioFolderComposer
        '
        Me.DisplayName = "BCAllalioFolder"

    End Sub

    Public Sub New()

        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Each read builds a new list holding one new page instance.
    ''' </summary>
    Public Overrides ReadOnly Property Pages() As System.Collections.Generic.List(Of FenveTor.InnoCielo.Meridian.Design.BCExtensionPageControl)
        Get
            Return New List(Of BCExtensionPageControl) From {New BCAllalioFolderPage}
        End Get
    End Property

    ''' <summary>
    ''' An empty list means the extension adds no wizard pages.
    ''' </summary>
    Public Overrides ReadOnly Property WizardPages() As System.Collections.Generic.List(Of FenveTor.InnoCielo.Meridian.Design.BCExtensionPageControl)
        Get
            Return New List(Of BCExtensionPageControl)
        End Get
    End Property


    Private Sub BCAllalioFolderComposer_AfterWizard(ByVal sender As Object, ByVal e As FenveTor.InnoCielo.Meridian.Design.CurrentObjectEventArgs) Handles Me.AfterWizard

        ' Runs only for imports from file, and the next check limits it to projects.
        If ExtensionHost.ScriptObjects.Client.ImportType <> SImportFlags.FromFile Then
            Exit Sub
        End If
        If Not TypeOf (e.CurrentObject) Is BCProject Then
            Exit Sub
        End If

        ' Defaults show the dialog with no preset list; an empty script value leaves these
        ' unchanged, so the dialog is still shown.
        Dim listToEnlist As String = ""
        Dim hideWizard As Boolean = False
        ' ALLALIOHideFolderWizard is checked without regard to case. "TRUE" hides the dialog with no
        ' list, so nothing is enlisted. "ALL" enlists every known collaborating vault. Any other
        ' non-empty value is used as the share list.
        Dim propScriptValue = ExtensionHost.ScriptObjects.EvaluateScriptExpression("ALLALIOHideFolderWizard")
        If Not propScriptValue Is Nothing Then
            Dim scriptValue As String = CStr(propScriptValue)
            If UCase(scriptValue).Equals("TRUE") Then
                hideWizard = True
            ElseIf UCase(scriptValue).Equals("ALL") Then
                listToEnlist = tableALLALIOShares.GetAllKnownCollaboratingVaults(ExtensionHost)
                hideWizard = True
            ElseIf Not String.IsNullOrEmpty(scriptValue) Then
                ' For example, "SiteA;SiteB" becomes the share list as given, and the dialog is
                ' skipped.
                listToEnlist = scriptValue
                hideWizard = True
            End If
        End If

        ' Enlisting happens before the role flag is copied below.
        FolderEnlist(e.CurrentObject, hideWizard, listToEnlist)

        Using currentfolder As BCSFolder = ExtensionHost.ScriptObjects.Folder
            Using proj As BCSProject = currentfolder.ParentProject
                If proj IsNot Nothing Then
                    ' replicate the role synchronization setting from the parent project if needed
                    If Convert.ToBoolean(GetProjectProperty(proj, "ALLALIOFolderPropertySet.SynchronizeRoleAssignments")) Then
                        currentfolder.Properties("ALLALIOFolderPropertySet.SynchronizeRoleAssignments") = True
                    End If
                End If
            End Using
        End Using

    End Sub

    Private Sub BCAllalioFolderComposer_BeforeDelete(ByVal sender As Object, ByVal e As FenveTor.InnoCielo.Meridian.Design.CancelCurrentObjectEventArgs) Handles Me.BeforeDelete

        'Get the project properties and save them for deletion checks after the folder is deleted
        DoFolderDelete = False
        DeleteFolderPath = ""
        Using currentfolder As BCSFolder = ExtensionHost.ScriptObjects.Folder
            ' The path is kept only when shares exist, because after deletion the folder can no
            ' longer be read.
            DeleteFolderShares = CStr(currentfolder.Properties("ALLALIOFolderPropertySet.ALLALIOCollaboratingShares"))
            If Not String.IsNullOrEmpty(DeleteFolderShares) Then
                DoFolderDelete = True
                DeleteFolderPath = currentfolder.Path
            End If
        End Using

    End Sub


    Private Sub BCAllalioFolderComposer_AfterDelete(ByVal sender As Object, ByVal e As FenveTor.InnoCielo.Meridian.Design.CurrentObjectEventArgs) Handles Me.AfterDelete

        If DoFolderDelete Then
            Dim thisvaultshare As String = tableThisVaultShareName.GetThisVaultShareName(ExtensionHost)
            Dim deleteshares As String = RemoveFromTheListOfShares(DeleteFolderShares, thisvaultshare)
            ' Drops one trailing separator for display, e.g. "A;B;" is shown as "A;B".
            If Right(deleteshares, 1) = ";" Then
                deleteshares = Left(deleteshares, Len(deleteshares) - 1)
            End If

            'if all is deleted, Then ignore
            Dim response = MsgBox(String.Format(My.Resources.ALLALIOCollaborationStatusResources.The_project_might_exist & vbCrLf & vbCrLf & My.Resources.ALLALIOCollaborationStatusResources.Do_you_want_them_to_be_deleted, DeleteFolderPath, deleteshares), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, My.Resources.ALLALIOCollaborationStatusResources.CAPTION_Confirm_Remote_Delete)

            ' With a Yes/No box, anything but No means Yes; one remote delete command is queued
            ' for each non-empty share that differs, ignoring case, from this vault's share.
            If response <> MsgBoxResult.No Then
                Dim sharelist() As String = Split(DeleteFolderShares, ";")
                For Each share In sharelist
                    If Not String.IsNullOrEmpty(share) Then
                        If String.Compare(share, thisvaultshare, True) <> 0 Then
                            Dim cmd As String
                            ' Chr(34) wraps the path in double quotes, e.g. \Proj\F gives
                            ' DELETE$GCFFOLDER$ "\Proj\F".
                            cmd = "DELETE$GCFFOLDER$ " & Chr(34) & DeleteFolderPath & Chr(34)
                            tableAllalioCommands.InitializeRemoteCommand(ExtensionHost, cmd, DeleteFolderPath, "", share)
                            DoFolderDelete = False
                        End If
                    End If
                Next share
            End If
        End If


    End Sub

    Private Sub BCAllalioFolderComposer_OpenAssignRoles(ByVal sender As Object, ByVal e As FenveTor.InnoCielo.Meridian.Design.CancelAssignRolesOpenEventArgs) Handles Me.OpenAssignRoles

        ' Reset so a previous dialog's snapshot is never compared against this one.
        DoAssignRoles = False
        AssignRolesShares = ""
        AssignRolesOpenRoles = ""

        'Get the folder properties
        Using currentfolder As BCSFolder = ExtensionHost.ScriptObjects.Folder
            AssignRolesShares = CStr(currentfolder.Properties("ALLALIOFolderPropertySet.ALLALIOCollaboratingShares"))
            If Not String.IsNullOrEmpty(AssignRolesShares) Then
                DoAssignRoles = True
            End If
        End Using

        If DoAssignRoles Then
            ' Roles are tracked only when the folder has shares and its synchronize flag is set;
            ' otherwise the close handler does nothing.
            If Convert.ToBoolean(GetFolderProperty(ExtensionHost, "ALLALIOFolderPropertySet.SynchronizeRoleAssignments")) Then
                ' get roles and access to compare against on close
                Dim folder = CType(ExtensionHost.CurrentObject, BCFolder)
                AssignRolesOpenRoles = RolesToString(folder)
            Else
                DoAssignRoles = False
            End If
        End If

    End Sub

    Private Sub BCAllalioFolderComposer_CloseAssignRoles(ByVal sender As Object, ByVal e As FenveTor.InnoCielo.Meridian.Design.CancelAssignRolesCloseEventArgs) Handles Me.CloseAssignRoles

        ' A canceled dialog discards the snapshot, so no replication is queued.
        If e.Canceled Then
            DoAssignRoles = False
            Exit Sub
        End If

        If DoAssignRoles Then
            Dim folder = CType(ExtensionHost.CurrentObject, BCFolder)
            Dim closeRoles = RolesToString(folder)
            ' Both strings are sorted and compared ignoring case, so only a real change in roles,
            ' not a reordering, queues replication to the stored shares.
            If String.Compare(SortDelimitedString(AssignRolesOpenRoles), SortDelimitedString(closeRoles), True) <> 0 Then
                CreateReplicateRolesCommand(ExtensionHost, AssignRolesShares, folder, False)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Lets the user, or a script value, choose the collaborating shares for the current folder,
    ''' then stores the result and starts transfers to shares that were newly added; bHideWizard
    ''' skips the dialog.
    ''' </summary>
    Private Sub FolderEnlist(CurrentObject As Object, bHideWizard As Boolean, listFromScript As String)
        Try
            Dim knownlist As String = tableALLALIOShares.GetAllKnownCollaboratingVaults(ExtensionHost)

            ' With no known collaborating vaults there is nothing to offer, so no dialog appears.
            If String.IsNullOrEmpty(knownlist) Then
                'Nothing to do
                Exit Sub
            End If

            Dim thisvaultshare As String = tableThisVaultShareName.GetThisVaultShareName(ExtensionHost)

            Dim currentsharing As String = GetFolderCollaboratingSharesAsString()
            Using share As New frmFolderEnlist

            ' The dialog offers every known share except this vault's own and starts from the
            ' current selection; the project-shares box starts unchecked.
            share.FillShareNames(RemoveFromTheListOfShares(knownlist, thisvaultshare), currentsharing)
            share.cbEnlistProjectShares.Checked = False

            Dim bAccepted As Boolean = False
            Dim newvault As String = ""

            ' Shown dialog: OK accepts its selection. Hidden dialog: accepted only when the script
            ' supplied a non-empty list.
            If bHideWizard = False Then
                'Show the dialog for the user
                If share.ShowDialog = Windows.Forms.DialogResult.OK Then
                    newvault = share.SelectedShares
                    bAccepted = True
                Else
                    bAccepted = False
                End If
            Else
                If Not String.IsNullOrEmpty(listFromScript) Then
                    'Hide wizard set and a list is provided by the script
                    newvault = listFromScript
                    bAccepted = True
                Else
                    bAccepted = False
                End If
            End If

            If bAccepted Then
                'Get the selected sites
                If String.IsNullOrEmpty(newvault) Then
                    SetFolderCollaboratingSharesAsString(ExtensionHost, "")
                Else
                    'do nothing if the list of shares has not changed
                    Dim NewShares As String = SortDelimitedString(AppendToTheListOfShares(newvault, thisvaultshare))
                    If String.Compare(NewShares, currentsharing, True) <> 0 Then
                        Using folder As BCSFolder = ExtensionHost.ScriptObjects.Folder
                            folder.Properties("ALLALIOFolderPropertySet.ALLALIOCollaboratingShares") = NewShares
                            ' The project-copies flag is only ever set to True here, never
                            ' cleared.
                            If share.cbEnlistProjectShares.Checked Then
                                folder.Properties("ALLALIOFolderPropertySet.EnlistProjectSharesForProjectCopies") = True
                            End If

                        End Using
                        Dim NewVaults As String = ""
                        ' Keeps only shares that were not already listed, e.g. current "A;Here"
                        ' and new "A;C" yields "C".
                        For Each item In Split(newvault, ";")
                            If Not ThereIsInTheListOfShares(currentsharing, item) Then
                                NewVaults = AppendToTheListOfShares(NewVaults, item)
                            End If
                        Next

                        If Not String.IsNullOrEmpty(NewVaults) Then
                            Dim folderobject As BCFolder = CType(ExtensionHost.CurrentObject, BCFolder)

                            Dim foldertypes As String = GetFolderTypesForPath(ExtensionHost.Repository, folderobject.Path)

                            'Pass the new shares to the vault procedure
                            ExtensionHost.ScriptObjects.Vault.Arguments("ALLALIONewProjectShares") = NewVaults

                            For Each item In Split(NewVaults, ";")
                                If Len(item) > 0 Then
                                    ' Transfers are queued only for non-portal shares; empty items
                                    ' from separators are skipped.
                                    If Not tableALLALIOShares.IsPortalShare(ExtensionHost, item) Then
                                        AddTransfer(ExtensionHost, folderobject.ID, folderobject.Path, item, "")
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
            End If
            End Using

        Catch ex As Exception
            ' Any failure is reported in a message box and not rethrown, so the calling event
            ' continues.
            MessageBox.Show(String.Format("Exception in FolderEnlist '{0}'", ex.Message))
        End Try
    End Sub


    ''' <summary>
    ''' Returns the stored share list sorted, the same form FolderEnlist builds before comparing.
    ''' </summary>
    Private Function GetFolderCollaboratingSharesAsString() As String

        Return SortDelimitedString(WithNull(GetFolderProperty(ExtensionHost, "ALLALIOFolderPropertySet.ALLALIOCollaboratingShares")))
    End Function

    Private Sub BCAllalioFolderComposer_CommandExecute(ByVal sender As Object, ByVal e As FenveTor.InnoCielo.Meridian.Design.CommandItemEventArgs) Handles Me.CommandExecute

        ' Only the EnlistSite tag runs code; it always shows the dialog with no script list.
        Select Case e.Command.Tag.ToString()

            Case "EnlistSite"
                FolderEnlist(e.CurrentObject, False, "")

            Case ""

        End Select

    End Sub

    Private Sub BCAllalioFolderComposer_CommandLoad(ByVal sender As Object, ByVal e As FenveTor.InnoCielo.Meridian.Design.CommandItemEventArgs) Handles Me.CommandLoad
        ' Sets EnlistSite to hidden when loaded, overriding the Visible = true given at
        ' construction.
        Select Case e.Command.Tag.ToString()
            Case "EnlistSite"
                ' Hide the site enlist command button
                e.Command.Visible = False

            Case ""

        End Select

    End Sub

    ''' <summary>
    ''' Makes sure the folder property set and its four definitions exist whenever the extension is
    ''' registered.
    ''' </summary>
    Private Sub BCAllalioFolderComposer_ExtensionRegister(ByVal sender As Object, ByVal e As ExtensionRegisterEventArgs) Handles Me.ExtensionRegister

        Dim psetFolder As BCPropertySet = CreatePropertySet(e.Environment, "ALLALIOFolderPropertySet", "ALLALIO Folder")
        ' A Nothing set means creation failed, so no definitions are attempted.
        If psetFolder IsNot Nothing Then
            CreateALLALIOFolderProperty(psetFolder, "ALLALIOCollaboratingShares", "ALLALIO Collaborating Shares", PropertyValueKind.String)
            CreateALLALIOFolderProperty(psetFolder, "SynchronizeRoleAssignments", "Synchronize Role Assignments", PropertyValueKind.Boolean)
            CreateALLALIOFolderProperty(psetFolder, "AllowReleaseAsMasterRevision", "Allow Release As Master Revision", PropertyValueKind.Boolean)
            'Only for project copies, it enables the enlist wizard that will assign the folder project copy shares
            CreateALLALIOFolderProperty(psetFolder, "EnlistProjectSharesForProjectCopies", "Enlist Project Shares for Project Copies", PropertyValueKind.Boolean)
        End If

    End Sub


    ''' <summary>
    ''' Returns the existing set when the name is found; otherwise creates it with its display name,
    ''' and returns Nothing if creating it raises a MeridianException.
    ''' </summary>
    Private Function CreatePropertySet(env As BCEnvironment, name As String, displayname As String) As BCPropertySet
        Try
            Return env.PropertySets.Item(name)
        Catch ex As System.Collections.Generic.KeyNotFoundException
            Try
                Dim prop As BCPropertySet = env.NewPropertySet(name)
                prop.DisplayName = displayname
                Return prop
            Catch ex1 As MeridianException
                Return Nothing
            End Try
        End Try
    End Function

    ''' <summary>
    ''' Creates one single-valued property definition; a MeridianException is swallowed so one
    ''' failed definition does not stop the others.
    ''' </summary>
    Private Sub CreateALLALIOFolderProperty(propertyset As BCPropertySet, name As String, displayname As String, type As PropertyValueKind)

        Try
            Dim propdef As BCPropertyDef = propertyset.NewPropertyDef(name, PropertyEffectivityKind.SingleValued)
            propdef.Type = type
            propdef.DisplayName = displayname
        Catch ex As MeridianException
        End Try

    End Sub

End Class
