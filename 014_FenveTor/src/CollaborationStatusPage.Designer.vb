<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<Global.System.Runtime.InteropServices.ComVisible(False)> _
Partial Class CollaborationStatusPage
    Inherits FenveTor.InnoCielo.Meridian.Design.BCExtensionPageControl

    'Необходимо для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Требуется конструктору форм Windows Forms
    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CollaborationStatusPage))
        Me.LV_EnlistedVaults = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader
        Me.btnEnlistSite = New System.Windows.Forms.Button
        Me.btnRefresh = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.btnTransferOwnership = New System.Windows.Forms.Button
        Me.btnLockOwnership = New System.Windows.Forms.Button
        Me.btnClaimOwnership = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.btnDistributeNow = New System.Windows.Forms.Button
        Me.btnGetLatestRevision = New System.Windows.Forms.Button
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.lblRemarks = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'LV_EnlistedVaults
        '
        resources.ApplyResources(Me.LV_EnlistedVaults, "LV_EnlistedVaults")
        Me.LV_EnlistedVaults.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6})
        Me.LV_EnlistedVaults.FullRowSelect = True
        Me.LV_EnlistedVaults.HideSelection = False
        Me.LV_EnlistedVaults.Name = "LV_EnlistedVaults"
        Me.LV_EnlistedVaults.UseCompatibleStateImageBehavior = False
        Me.LV_EnlistedVaults.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        resources.ApplyResources(Me.ColumnHeader1, "ColumnHeader1")
        '
        'ColumnHeader2
        '
        resources.ApplyResources(Me.ColumnHeader2, "ColumnHeader2")
        '
        'ColumnHeader3
        '
        resources.ApplyResources(Me.ColumnHeader3, "ColumnHeader3")
        '
        'ColumnHeader4
        '
        resources.ApplyResources(Me.ColumnHeader4, "ColumnHeader4")
        '
        'ColumnHeader5
        '
        resources.ApplyResources(Me.ColumnHeader5, "ColumnHeader5")
        '
        'ColumnHeader6
        '
        resources.ApplyResources(Me.ColumnHeader6, "ColumnHeader6")
        '
        'btnEnlistSite
        '
        resources.ApplyResources(Me.btnEnlistSite, "btnEnlistSite")
        Me.btnEnlistSite.Name = "btnEnlistSite"
        Me.btnEnlistSite.UseVisualStyleBackColor = True
        '
        'btnRefresh
        '
        resources.ApplyResources(Me.btnRefresh, "btnRefresh")
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.btnTransferOwnership)
        Me.GroupBox1.Controls.Add(Me.btnLockOwnership)
        Me.GroupBox1.Controls.Add(Me.btnClaimOwnership)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'btnTransferOwnership
        '
        resources.ApplyResources(Me.btnTransferOwnership, "btnTransferOwnership")
        Me.btnTransferOwnership.Name = "btnTransferOwnership"
        Me.btnTransferOwnership.UseVisualStyleBackColor = True
        '
        'btnLockOwnership
        '
        resources.ApplyResources(Me.btnLockOwnership, "btnLockOwnership")
        Me.btnLockOwnership.Name = "btnLockOwnership"
        Me.btnLockOwnership.UseVisualStyleBackColor = True
        '
        'btnClaimOwnership
        '
        resources.ApplyResources(Me.btnClaimOwnership, "btnClaimOwnership")
        Me.btnClaimOwnership.Name = "btnClaimOwnership"
        Me.btnClaimOwnership.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Controls.Add(Me.btnDistributeNow)
        Me.GroupBox2.Controls.Add(Me.btnGetLatestRevision)
        Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'btnDistributeNow
        '
        resources.ApplyResources(Me.btnDistributeNow, "btnDistributeNow")
        Me.btnDistributeNow.Name = "btnDistributeNow"
        Me.btnDistributeNow.UseVisualStyleBackColor = True
        '
        'btnGetLatestRevision
        '
        resources.ApplyResources(Me.btnGetLatestRevision, "btnGetLatestRevision")
        Me.btnGetLatestRevision.Name = "btnGetLatestRevision"
        Me.btnGetLatestRevision.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Controls.Add(Me.lblRemarks)
        Me.GroupBox3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'lblRemarks
        '
        resources.ApplyResources(Me.lblRemarks, "lblRemarks")
        Me.lblRemarks.Name = "lblRemarks"
        '
        'CollaborationStatusPage
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Caption = "Collaboration Status"
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.btnEnlistSite)
        Me.Controls.Add(Me.LV_EnlistedVaults)
        Me.Name = "CollaborationStatusPage"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LV_EnlistedVaults As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnEnlistSite As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnTransferOwnership As System.Windows.Forms.Button
    Friend WithEvents btnLockOwnership As System.Windows.Forms.Button
    Friend WithEvents btnClaimOwnership As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnDistributeNow As System.Windows.Forms.Button
    Friend WithEvents btnGetLatestRevision As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents lblRemarks As System.Windows.Forms.Label

End Class
