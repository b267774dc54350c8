<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<System.Runtime.InteropServices.ComVisible(False)> _
Partial Class BCAllalioFolderPage
    Inherits FenveTor.InnoCielo.Meridian.Design.BCExtensionPageControl

    'Control overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BCAllalioFolderPage))
        Me.LV_FolderShares = New System.Windows.Forms.ListView()
        Me.ALLALIOSite = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbSyncRoles = New System.Windows.Forms.CheckBox()
        Me.cbAllowReleaseAsMaster = New System.Windows.Forms.CheckBox()
        Me.cbEnlistProjectShares = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'LV_FolderShares
        '
        resources.ApplyResources(Me.LV_FolderShares, "LV_FolderShares")
        Me.LV_FolderShares.CheckBoxes = True
        Me.LV_FolderShares.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ALLALIOSite})
        Me.LV_FolderShares.Name = "LV_FolderShares"
        Me.LV_FolderShares.UseCompatibleStateImageBehavior = False
        Me.LV_FolderShares.View = System.Windows.Forms.View.Details
        '
        'ALLALIOSite
        '
        resources.ApplyResources(Me.ALLALIOSite, "ALLALIOSite")
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'cbSyncRoles
        '
        resources.ApplyResources(Me.cbSyncRoles, "cbSyncRoles")
        Me.cbSyncRoles.Name = "cbSyncRoles"
        Me.cbSyncRoles.UseVisualStyleBackColor = True
        '
        'cbAllowReleaseAsMaster
        '
        resources.ApplyResources(Me.cbAllowReleaseAsMaster, "cbAllowReleaseAsMaster")
        Me.cbAllowReleaseAsMaster.Name = "cbAllowReleaseAsMaster"
        Me.cbAllowReleaseAsMaster.UseVisualStyleBackColor = True
        '
        'cbEnlistProjectShares
        '
        resources.ApplyResources(Me.cbEnlistProjectShares, "cbEnlistProjectShares")
        Me.cbEnlistProjectShares.Name = "cbEnlistProjectShares"
        Me.cbEnlistProjectShares.UseVisualStyleBackColor = True
        '
        'BCAllalioFolderPage
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Caption = "Collaboration"
        Me.Controls.Add(Me.cbEnlistProjectShares)
        Me.Controls.Add(Me.cbAllowReleaseAsMaster)
        Me.Controls.Add(Me.cbSyncRoles)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LV_FolderShares)
        Me.Name = "BCAllalioFolderPage"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LV_FolderShares As System.Windows.Forms.ListView
    Friend WithEvents ALLALIOSite As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbSyncRoles As System.Windows.Forms.CheckBox
    Friend WithEvents cbAllowReleaseAsMaster As System.Windows.Forms.CheckBox
    Friend WithEvents cbEnlistProjectShares As System.Windows.Forms.CheckBox
End Class
