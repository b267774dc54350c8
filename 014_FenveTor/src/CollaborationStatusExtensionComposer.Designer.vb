Partial Class CollaborationStatusExtensionComposer
    Inherits FenveTor.InnoCielo.Meridian.Design.BCExtension

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If

    End Sub

    'BCExtension overrides dispose to run component specific cleanup code.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents BcExtensionCommand1 As FenveTor.InnoCielo.Meridian.Design.BCExtensionCommand
    Friend WithEvents BcExtensionCommand2 As FenveTor.InnoCielo.Meridian.Design.BCExtensionCommand
    Friend WithEvents BcExtensionCommand3 As FenveTor.InnoCielo.Meridian.Design.BCExtensionCommand
    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.BcExtensionCommand1 = New FenveTor.InnoCielo.Meridian.Design.BCExtensionCommand()
        Me.BcExtensionCommand2 = New FenveTor.InnoCielo.Meridian.Design.BCExtensionCommand()
        Me.BcExtensionCommand3 = New FenveTor.InnoCielo.Meridian.Design.BCExtensionCommand()
        '
        'BcExtensionCommand1
        '
        Me.BcExtensionCommand1.Caption = "Remove from Collaboration"
        Me.BcExtensionCommand1.Checked = False
        Me.BcExtensionCommand1.Enabled = True
        Me.BcExtensionCommand1.Icon = Nothing
        CType(Me.BcExtensionCommand1, FenveTor.InnoCielo.Meridian.Design.BCExtensionCommandItem).Tag = "RemovefromCollaboration"
        CType(Me.BcExtensionCommand1, FenveTor.InnoCielo.Meridian.Design.BCExtensionCommandItem).Visible = True
        '
        'BcExtensionCommand2
        '
        Me.BcExtensionCommand2.Caption = "Retract from Project Portal"
        Me.BcExtensionCommand2.Checked = False
        Me.BcExtensionCommand2.Enabled = True
        Me.BcExtensionCommand2.Icon = Nothing
        CType(Me.BcExtensionCommand2, FenveTor.InnoCielo.Meridian.Design.BCExtensionCommandItem).Tag = "RetractfromSharePointSite"
        CType(Me.BcExtensionCommand2, FenveTor.InnoCielo.Meridian.Design.BCExtensionCommandItem).Visible = True
        '
        'BcExtensionCommand3
        '
        Me.BcExtensionCommand3.Caption = "Transfer Ownership"
        Me.BcExtensionCommand3.Checked = False
        Me.BcExtensionCommand3.Enabled = True
        Me.BcExtensionCommand3.Icon = Nothing
        CType(Me.BcExtensionCommand3, FenveTor.InnoCielo.Meridian.Design.BCExtensionCommandItem).Tag = "TransferOwnership"
        CType(Me.BcExtensionCommand3, FenveTor.InnoCielo.Meridian.Design.BCExtensionCommandItem).Visible = True
        '
        'BcExtension1
        '
        Me.Commands.Add(CType(Me.BcExtensionCommand1, FenveTor.InnoCielo.Meridian.Design.BCExtensionCommandItem))
        Me.Commands.Add(CType(Me.BcExtensionCommand2, FenveTor.InnoCielo.Meridian.Design.BCExtensionCommandItem))
        Me.Commands.Add(CType(Me.BcExtensionCommand3, FenveTor.InnoCielo.Meridian.Design.BCExtensionCommandItem))
        Me.DisplayName = "Collaboration Status Extension"

    End Sub

End Class
