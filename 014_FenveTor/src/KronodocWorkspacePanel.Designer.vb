<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class KronodocWorkspacePanel
    Inherits System.Windows.Forms.UserControl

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(KronodocWorkspacePanel))
        Me.btnClean = New System.Windows.Forms.Button()
        Me.btnSelectWorkspaceFolder = New System.Windows.Forms.Button()
        Me.cbUseTicketAuth = New System.Windows.Forms.CheckBox()
        Me.lbWorkSpace = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lbShareName = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lbFolder = New System.Windows.Forms.Label()
        Me.btnDisableEnableSync = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lbEnableSyncFromPP = New System.Windows.Forms.Label()
        Me.lbSyncStatus = New System.Windows.Forms.Label()
        Me.cbAutoEnlist = New System.Windows.Forms.CheckBox()
        Me.btnSyncFolderStructureFromWorkspace = New System.Windows.Forms.Button()
        Me.lbWorkspaceSyncDate = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnClean
        '
        resources.ApplyResources(Me.btnClean, "btnClean")
        Me.btnClean.Name = "btnClean"
        Me.btnClean.UseVisualStyleBackColor = True
        '
        'btnSelectWorkspaceFolder
        '
        resources.ApplyResources(Me.btnSelectWorkspaceFolder, "btnSelectWorkspaceFolder")
        Me.btnSelectWorkspaceFolder.Name = "btnSelectWorkspaceFolder"
        Me.btnSelectWorkspaceFolder.UseVisualStyleBackColor = True
        '
        'cbUseTicketAuth
        '
        resources.ApplyResources(Me.cbUseTicketAuth, "cbUseTicketAuth")
        Me.cbUseTicketAuth.Name = "cbUseTicketAuth"
        Me.cbUseTicketAuth.UseVisualStyleBackColor = True
        '
        'lbWorkSpace
        '
        resources.ApplyResources(Me.lbWorkSpace, "lbWorkSpace")
        Me.lbWorkSpace.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lbWorkSpace.Name = "lbWorkSpace"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'lbShareName
        '
        resources.ApplyResources(Me.lbShareName, "lbShareName")
        Me.lbShareName.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lbShareName.Name = "lbShareName"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'GroupBox2
        '
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Controls.Add(Me.lbFolder)
        Me.GroupBox2.Controls.Add(Me.btnDisableEnableSync)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.lbEnableSyncFromPP)
        Me.GroupBox2.Controls.Add(Me.btnClean)
        Me.GroupBox2.Controls.Add(Me.lbSyncStatus)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.lbWorkSpace)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.lbShareName)
        Me.GroupBox2.Controls.Add(Me.btnSelectWorkspaceFolder)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'lbFolder
        '
        resources.ApplyResources(Me.lbFolder, "lbFolder")
        Me.lbFolder.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lbFolder.Name = "lbFolder"
        '
        'btnDisableEnableSync
        '
        resources.ApplyResources(Me.btnDisableEnableSync, "btnDisableEnableSync")
        Me.btnDisableEnableSync.Name = "btnDisableEnableSync"
        Me.btnDisableEnableSync.UseVisualStyleBackColor = True
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'lbEnableSyncFromPP
        '
        resources.ApplyResources(Me.lbEnableSyncFromPP, "lbEnableSyncFromPP")
        Me.lbEnableSyncFromPP.Name = "lbEnableSyncFromPP"
        '
        'lbSyncStatus
        '
        resources.ApplyResources(Me.lbSyncStatus, "lbSyncStatus")
        Me.lbSyncStatus.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lbSyncStatus.Name = "lbSyncStatus"
        '
        'cbAutoEnlist
        '
        resources.ApplyResources(Me.cbAutoEnlist, "cbAutoEnlist")
        Me.cbAutoEnlist.Name = "cbAutoEnlist"
        Me.cbAutoEnlist.UseVisualStyleBackColor = True
        '
        'btnSyncFolderStructureFromWorkspace
        '
        resources.ApplyResources(Me.btnSyncFolderStructureFromWorkspace, "btnSyncFolderStructureFromWorkspace")
        Me.btnSyncFolderStructureFromWorkspace.Name = "btnSyncFolderStructureFromWorkspace"
        Me.btnSyncFolderStructureFromWorkspace.UseVisualStyleBackColor = True
        '
        'lbWorkspaceSyncDate
        '
        resources.ApplyResources(Me.lbWorkspaceSyncDate, "lbWorkspaceSyncDate")
        Me.lbWorkspaceSyncDate.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lbWorkspaceSyncDate.Name = "lbWorkspaceSyncDate"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.lbWorkspaceSyncDate)
        Me.GroupBox1.Controls.Add(Me.btnSyncFolderStructureFromWorkspace)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'KronodocWorkspacePanel
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cbUseTicketAuth)
        Me.Controls.Add(Me.cbAutoEnlist)
        Me.Controls.Add(Me.GroupBox2)
        Me.Name = "KronodocWorkspacePanel"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnSelectWorkspaceFolder As System.Windows.Forms.Button
    Friend WithEvents btnClean As System.Windows.Forms.Button
    Friend WithEvents cbUseTicketAuth As System.Windows.Forms.CheckBox
    Friend WithEvents lbWorkSpace As System.Windows.Forms.Label
    Friend WithEvents lbShareName As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnDisableEnableSync As System.Windows.Forms.Button
    Friend WithEvents lbEnableSyncFromPP As System.Windows.Forms.Label
    Friend WithEvents lbSyncStatus As System.Windows.Forms.Label
    Friend WithEvents cbAutoEnlist As System.Windows.Forms.CheckBox
    Friend WithEvents btnSyncFolderStructureFromWorkspace As System.Windows.Forms.Button
    Friend WithEvents lbWorkspaceSyncDate As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lbFolder As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox

End Class
