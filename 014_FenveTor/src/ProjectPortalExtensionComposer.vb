Imports FenveTor.InnoCielo.Meridian
Imports FenveTor.InnoCielo.Meridian.Server
Imports FenveTor.InnoCielo.Meridian.Design
Imports FenveTor.InnoCielo.Meridian.Scripting

<System.Runtime.InteropServices.ComVisible(False)> _
Public Class ProjectPortalExtensionComposer
    Inherits BCExtension

#Region " Component Designer generated code "

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        ' MyClass.New runs this class's parameterless constructor, so InitializeComponent has
        ' finished before the component is added to the container.
        MyClass.New()

        If container IsNot Nothing Then
            container.Add(Me)
        End If
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            ' In Finally so the base class is disposed even when components.Dispose throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Component Designer
    ' It can be modified using the Component Designer.  Do not modify it
    ' using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.DisplayName = "ProjectPortalExtension"

    End Sub

#End Region

    Public Sub New()
        MyBase.New()


        'This call is required by the Component Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Public Overrides ReadOnly Property Pages() As List(Of FenveTor.InnoCielo.Meridian.Design.BCExtensionPageControl)
        Get
            ' Each read of Pages builds a new list holding a new page instance.
            Return New List(Of BCExtensionPageControl)( _
                                {DirectCast(New KronodocWorkspacePage(), BCExtensionPageControl)}
                        )
        End Get
    End Property

    ''' <summary>
    ''' Returns an empty list rather than Nothing, so no wizard pages are added.
    ''' </summary>
    Public Overrides ReadOnly Property WizardPages() As List(Of FenveTor.InnoCielo.Meridian.Design.BCExtensionPageControl)
        Get
            ' Return empty page list
            Return New List(Of BCExtensionPageControl)()
        End Get
    End Property

    ''' <summary>
    ''' Each create step catches MeridianException, so registering again in a vault that already has
    ''' these definitions does not stop the remaining steps.
    ''' </summary>
    Private Sub ProjectPortalExtensionComposer_ExtensionRegister(ByVal sender As System.Object, ByVal e As FenveTor.InnoCielo.Meridian.Design.ExtensionRegisterEventArgs) Handles Me.ExtensionRegister

        ' Create propertyset
        Dim psetFolder As BCPropertySet = CreatePropertySet(e.Environment, _
                                                            "ALLALIOFolderPropertySet", _
                                                            "ALLALIO Folder")

        ' CreatePropertySet returns Nothing when the set can be neither found nor created. The
        ' folder properties are then skipped, but the Custom property below is still attempted.
        If psetFolder IsNot Nothing Then
            CreateALLALIOFolderProperty(psetFolder, "ALLALIOCollaboratingShares", "ALLALIO Collaborating Shares", PropertyValueKind.ListString)
            CreateALLALIOFolderProperty(psetFolder, "AllowReleaseAsMasterRevision", "Allow Release As Master Revision", PropertyValueKind.Boolean)
            CreateALLALIOFolderProperty(psetFolder, "EnlistProjectSharesForProjectCopies", "Enlist Project Shares for Project Copies", PropertyValueKind.Boolean)
            CreateALLALIOFolderProperty(psetFolder, "WebProject", "Web Project", PropertyValueKind.ListString)
            CreateALLALIOFolderProperty(psetFolder, "WebProjectSharename", "Web Project ALLALIO Sharename", PropertyValueKind.ListString)
            CreateALLALIOFolderProperty(psetFolder, "WebProjectSyncDate", "Web Project Sync Date", PropertyValueKind.Timestamp)
        End If


        ' This property goes into the "Custom" set, not the ALLALIO Folder set.
        CreateALLALIOProperty(e.Environment, _
                         "GCFWEBSITEARG2", _
                         "GCFWEBSITEARG2", _
                         PropertyValueKind.ListString)


    End Sub

    ''' <summary>
    ''' Create new propertyset in the vault environment if it does not exist
    ''' </summary>
    ''' <param name="env"></param>
    ''' <param name="name">Name of the propertyset</param>
    ''' <param name="displayname">Display name of the propertyset</param>
    ''' <returns>The propertyset or null if it failed to create one.</returns>
    ''' <remarks>Typically in the ExtensionRegister event</remarks>
    Private Function CreatePropertySet(ByVal env As BCEnvironment, _
                                    ByVal name As String, _
                                    ByVal displayname As String) As BCPropertySet
        Dim propset As BCPropertySet

        Try
            ' Item throws KeyNotFoundException for a missing set, and that exception is what
            ' starts creation.
            propset = env.PropertySets.Item(name)
        Catch ex As KeyNotFoundException
            ' Property set does not exist....create one...
            Try
                ' If this fails with MeridianException the function returns Nothing. Other
                ' exceptions reach the caller.
                propset = env.NewPropertySet(name)
                propset.DisplayName = displayname
            Catch ex2 As MeridianException
                ' already exist probably, just get it
                propset = Nothing
            End Try
        End Try

        Return propset

    End Function

    Private Sub CreateALLALIOFolderProperty(ByVal propertyset As BCPropertySet, _
                             ByVal name As String, _
                             ByVal displayname As String, _
                             ByVal type As PropertyValueKind)
        Try
            ' If Type or DisplayName fails after the definition is created, the exception is
            ' swallowed and the definition keeps whatever values it already had.
            Dim objPropDef As BCPropertyDef = propertyset.NewPropertyDef(name, PropertyEffectivityKind.pdfInclusive)

            objPropDef.Type = type
            objPropDef.DisplayName = displayname
        Catch ex As MeridianException
            'just ignore
        End Try
    End Sub

    ''' <summary>
    ''' Create new property in the Custom propertyset in the vault
    ''' </summary>
    ''' <param name="env"></param>
    ''' <param name="name">Name of the property</param>
    ''' <param name="displayname">Display name of the property</param>
    ''' <param name="type">TPropertyVauleKind</param>
    ''' <remarks>Typically in the ExtensionRegister event</remarks>
    Private Sub CreateALLALIOProperty(ByVal env As BCEnvironment, _
                                     ByVal name As String, _
                                     ByVal displayname As String, _
                                     ByVal type As PropertyValueKind)
        ' Create the property in the "Custom" propertyset
        Try
            ' Needs a property set named "Custom" in the vault. Only MeridianException is caught
            ' here.
            With env.PropertySets.Item("Custom").NewPropertyDef(name, PropertyEffectivityKind.pdfInclusive)
                .Type = type
                .DisplayName = displayname
            End With
        Catch ex As MeridianException
            'just ignore
        End Try
    End Sub

End Class
