<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class KronodocWorkspacePage
    Inherits FenveTor.InnoCielo.Meridian.Design.BCExtensionPageControl

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(KronodocWorkspacePage))
        Me.KronodocWorkspacePanel1 = New FenveTor.KronodocWorkspacePanel()
        Me.SuspendLayout()
        '
        'KronodocWorkspacePanel1
        '
        resources.ApplyResources(Me.KronodocWorkspacePanel1, "KronodocWorkspacePanel1")
        Me.KronodocWorkspacePanel1.BackColor = System.Drawing.Color.White
        Me.KronodocWorkspacePanel1.Name = "KronodocWorkspacePanel1"
        '
        'KronodocWorkspacePage
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Caption = "Collaboration"
        Me.Controls.Add(Me.KronodocWorkspacePanel1)
        Me.Name = "KronodocWorkspacePage"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents KronodocWorkspacePanel1 As FenveTor.KronodocWorkspacePanel

End Class
