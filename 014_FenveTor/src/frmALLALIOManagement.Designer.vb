<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmALLALIOManagement
    Inherits FenveTor.InnoCielo.Meridian.Design.BCExtensionPageControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmALLALIOManagement))
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmbLastKnownOwner = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.LV_EnlistedVaults = New System.Windows.Forms.ListView
        Me.ALLALIOVault = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.btnDelist = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtLockID = New System.Windows.Forms.TextBox
        Me.chkOwnershipLocked = New System.Windows.Forms.CheckBox
        Me.chkDisableSync = New System.Windows.Forms.CheckBox
        Me.lbFTUPDATED = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'cmbLastKnownOwner
        '
        resources.ApplyResources(Me.cmbLastKnownOwner, "cmbLastKnownOwner")
        Me.cmbLastKnownOwner.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLastKnownOwner.FormattingEnabled = True
        Me.cmbLastKnownOwner.Name = "cmbLastKnownOwner"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'LV_EnlistedVaults
        '
        resources.ApplyResources(Me.LV_EnlistedVaults, "LV_EnlistedVaults")
        Me.LV_EnlistedVaults.CheckBoxes = True
        Me.LV_EnlistedVaults.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ALLALIOVault})
        Me.LV_EnlistedVaults.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LV_EnlistedVaults.Name = "LV_EnlistedVaults"
        Me.LV_EnlistedVaults.UseCompatibleStateImageBehavior = False
        Me.LV_EnlistedVaults.View = System.Windows.Forms.View.Details
        '
        'ALLALIOVault
        '
        resources.ApplyResources(Me.ALLALIOVault, "ALLALIOVault")
        '
        'btnDelist
        '
        resources.ApplyResources(Me.btnDelist, "btnDelist")
        Me.btnDelist.Name = "btnDelist"
        Me.btnDelist.UseVisualStyleBackColor = True
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'txtLockID
        '
        resources.ApplyResources(Me.txtLockID, "txtLockID")
        Me.txtLockID.Name = "txtLockID"
        '
        'chkOwnershipLocked
        '
        resources.ApplyResources(Me.chkOwnershipLocked, "chkOwnershipLocked")
        Me.chkOwnershipLocked.Name = "chkOwnershipLocked"
        Me.chkOwnershipLocked.UseVisualStyleBackColor = True
        '
        'chkDisableSync
        '
        resources.ApplyResources(Me.chkDisableSync, "chkDisableSync")
        Me.chkDisableSync.Name = "chkDisableSync"
        Me.chkDisableSync.UseVisualStyleBackColor = True
        '
        'lbFTUPDATED
        '
        resources.ApplyResources(Me.lbFTUPDATED, "lbFTUPDATED")
        Me.lbFTUPDATED.Name = "lbFTUPDATED"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'frmALLALIOManagement
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Caption = "ALLALIO Management"
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lbFTUPDATED)
        Me.Controls.Add(Me.chkDisableSync)
        Me.Controls.Add(Me.chkOwnershipLocked)
        Me.Controls.Add(Me.txtLockID)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnDelist)
        Me.Controls.Add(Me.LV_EnlistedVaults)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmbLastKnownOwner)
        Me.Controls.Add(Me.Label1)
        Me.Name = "frmALLALIOManagement"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbLastKnownOwner As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LV_EnlistedVaults As System.Windows.Forms.ListView
    Friend WithEvents btnDelist As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtLockID As System.Windows.Forms.TextBox
    Friend WithEvents chkOwnershipLocked As System.Windows.Forms.CheckBox
    Friend WithEvents ALLALIOVault As System.Windows.Forms.ColumnHeader
    Friend WithEvents chkDisableSync As System.Windows.Forms.CheckBox
    Friend WithEvents lbFTUPDATED As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label

End Class
